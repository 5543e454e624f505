' Lets the user pick ledger names from an ODBC data source inside Excel. On load and on each
' button click, LoadLedgerName queries the ledgers whose name contains the filter text and lands
' the recordset on a temporary worksheet through a QueryTable. It then copies the name column
' through the clipboard, fills the checked list with unique non-empty names and deletes the sheet.
' OK copies the checked names into ArySelectLedgerName and records the Select All state in
' LedgerSelectAll. Screen updating and alerts are switched off while loading and restored on each
' exit path.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms

Public Class Frm_SelectLedgerName

    Private Sub Frm_SelectLedgerName_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reset on every load so an earlier select-all choice does not carry over, since Btn_Ok
        ' only ever sets it to "True".
        LedgerSelectAll = "False"
        ' A default filter lets the list fill immediately with names containing GST.
        Txt_Containing.Text = "GST"
        LoadLedgerName()
    End Sub

    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        Else
            UnSelectAll(Chk_Containing)
        End If
    End Sub

    ''' <summary>
    ''' Holds the upper-cased, trimmed filter text used by the most recent query.
    ''' </summary>
    Dim ContainsLedger As String = vbNullString
    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        LoadLedgerName()
    End Sub

    Private Sub LoadLedgerName()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' A blank filter stops before any connection is made, and Excel's display settings are
        ' restored because they were switched off just above.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End If

        STartProgressBar()
        Chk_Containing.Items.Clear()

        Try

            Dim strQuery As String = vbNullString
            Dim strObject As String = vbNullString
            Dim strTable As String = vbNullString
            strObject = "$Name as [Name]"
            strTable = "ListofAllLedgers"
            ContainsLedger = UCase(Trim(Txt_Containing.Text))
            Dim cConn As Object = Nothing
            Dim rs As Object = Nothing
            Dim rr As Integer = Nothing
            Dim qt As QueryTable
            Dim wsTemp As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running Excel.
                If IntPtr.Size = 4 Then
                    cConn = CreateObject("ADODB.Connection")
                    cConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cConn = CreateObject("ADODB.Connection")
                    cConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            ' rr is passed as the ADO CursorType (1, keyset) and 3 as the LockType (optimistic);
            ' CursorLocation 3 above means a client-side cursor.
            rr = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                ' Single quotes in the filter are doubled, so O'NEIL is sent as 'O''NEIL', keeping
                ' the literal intact.
                rs.Open("Select " & strObject & " from  " & strTable & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'", cConn, rr, 3)
            Catch ex As Exception
                If cConn IsNot Nothing Then cConn.Close()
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
            Try
                ' The new sheet becomes the active sheet, and the later Cells and Selection calls
                ' act on the active sheet. A rename failure, such as an existing sheet with that
                ' name, is ignored.
                wsTemp = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception
                End Try
                qt = wsTemp.QueryTables.Add(Connection:=rs, Destination:=wsTemp.Range("A1"))
                cDs = New System.Data.DataSet
                qt.Refresh()
            Catch ex As Exception
                ' On failure both ADO objects are closed and the temporary sheet is removed before
                ' rethrowing to the outer handler, which shows the message.
                rs.Close()
                cConn.Close()
                If wsTemp IsNot Nothing Then wsTemp.Delete()
                Throw
            End Try
            rs.Close()
            rs = Nothing
            cConn.Close()
            cConn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The returned header row carries $ prefixes, which are stripped, and A1 is then
                ' set to "Name".
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace("$", "")
                strObject = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last contiguous filled cell, so that copying places
                ' one name per line on the clipboard.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim temp As String = Clipboard.GetText()
                Try
                    ' Quotation marks are removed and the text is trimmed, so the split below
                    ' yields bare names.
                    temp = temp.Replace("""", "").Trim()
                Catch ex As Exception
                End Try
                Dim lines As String() = temp.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                Try
                    If temp = vbNullString Then
                        EndProgressBar()
                        MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' Duplicates and empty lines are skipped, so each name appears in the list
                        ' once.
                        For Each line As String In lines
                            If Chk_Containing.Items.Contains(line) Then
                                Continue For
                            Else
                                If line = vbNullString Then Continue For
                                Chk_Containing.Items.Add(line)
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
                ' Alerts are switched off again so that deleting the temporary sheet does not
                ' raise Excel's confirmation prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                wsTemp.Select()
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
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This final restore runs after both a successful load and the outer catch.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' OK requires at least one checked name and otherwise leaves the form open.
        If Chk_Containing.CheckedItems.Count = 0 Then
            MessageBox.Show("Please select at least one ledger", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Cleared first so names from an earlier use of the form do not build up.
        ArySelectLedgerName.Clear()

        If Chk_Con_SelectAll.Checked = True Then
            LedgerSelectAll = "True"
        End If
        Try
            ' Checked names are copied as text, in the order they appear in the list.
            For i As Integer = 0 To (Chk_Containing.CheckedItems.Count - 1) Step 1
                ArySelectLedgerName.Add(Chk_Containing.CheckedItems(i).ToString)
            Next
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub
End Class
