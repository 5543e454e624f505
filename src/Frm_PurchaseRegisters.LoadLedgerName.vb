' Fills the Chk_Containing checked list with ledger names whose name contains the ContainsLedger
' text, read from an ODBC data source through ADO. The recordset is pulled into a temporary
' worksheet by an Excel QueryTable. The name column is then copied to the clipboard, and that text
' is split into lines and added to the list with duplicates and blanks skipped. Excel screen
' updating and alerts are switched off for the run and restored on success and in the outer Catch.
' Connection failures instead end the progress bar, show a message and return early.
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_Containing As System.Windows.Forms.CheckedListBox

    Private Sub LoadLedgerName()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        ' Clearing first makes each call replace the list rather than append to it.
        Chk_Containing.Items.Clear()
        Dim tmpSheet As Object = Nothing
        Try
            Dim query As String = Nothing
            Dim tbl As String = Nothing
            Dim FetchedFrom As String = Nothing
            query = "$Name as [Name]"
            tbl = "ListofAllLedgers"
            ' The filter text is kept in the ContainsLedger field and spliced into the Contains
            ' condition of the SQL built below.
            ContainsLedger = "GST"

            Dim Excel_QT As Excel.QueryTable
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the bitness of the host Excel process is opened.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection is reported as the source not being open, and
                ' the method returns before a worksheet is created.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Dim bOpen As Integer
            bOpen = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' In ADO, CursorLocation 3 is a client-side cursor, and the Open arguments 1 and 3
                ' are a keyset cursor and optimistic locking.
                rs.CursorLocation = 3
                rs.Open("Select " & query & " from  " & tbl & " where $Name Contains '" & ContainsLedger & "'", cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                If cn IsNot Nothing Then cn.Close() : cn = Nothing
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active, which is why the lines below address it
            ' through ActiveSheet. The reference is kept so both the success path and the outer
            ' Catch can delete it.
            tmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet with this name already exists; the error is ignored
                ' and the default name is kept.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
            Catch ex As Exception

            End Try
            Excel_QT = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            ' Refresh writes the field names to row 1 and the records from row 2 down. The
            ' recordset and connection are closed only after that.
            Excel_QT.Refresh()
            rs.Close() : rs = Nothing
            cn.Close() : cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips the $ prefix from the header row cells before A1 is set to Name.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                query = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' Copying puts the column on the clipboard as one name per line. Quotes are
                ' removed and the trailing newline trimmed before the split.
                Dim entireClipboard As String = Clipboard.GetText()
                Try
                    entireClipboard = entireClipboard.Replace("""", "").Trim()
                Catch ex As Exception

                End Try

                Dim lines As String() = entireClipboard.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                Try
                    If entireClipboard = Nothing Then
                        EndProgressBar()
                        MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Try
                    End If
                    ' Example: lines A, B, A and an empty line give the items A and B.
                    For Each line As String In lines
                        ' Check if the item is already in the CheckedListBox
                        If Chk_Containing.Items.Contains(line) Then
                            Continue For ' Skip adding if it already exists
                        End If
                        ' Add the item only if it has a valid value
                        If line = Nothing Then
                            Continue For
                        End If
                        Chk_Containing.Items.Add(line)
                    Next
                Catch ex As Exception

                End Try

                'Close
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With alerts off, deleting the selected temporary sheet does not prompt for
                ' confirmation.
                tmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                tmpSheet = Nothing
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' The outer Catch deletes the temporary sheet, restores Excel and shows the error.
                Throw
            End Try
        Catch ex As Exception
            ' tmpSheet is set here only when the failure came after the sheet was added. A failed
            ' delete is ignored so that the restore and the message still run.
            If tmpSheet IsNot Nothing Then
                Try
                    tmpSheet.Delete()
                Catch
                End Try
            End If
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
