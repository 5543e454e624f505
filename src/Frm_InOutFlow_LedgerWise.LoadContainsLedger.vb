' Fills the Chk_Containing checklist with ledger names that contain the text typed in
' Txt_Containing and whose parent contains Bank or Cash. It queries an ODBC data source through
' ADO, loads the result into a temporary Excel worksheet, then reads column A back through the
' clipboard. The steps run in a fixed order: check the input, connect, open the recordset, refresh
' a query table on a new sheet, copy the names, fill the list, and delete the sheet. Excel screen
' updating and alerts stay off during the work and are set back to True on each exit path.
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports T_CAAT.GlobalVariable1
Imports WINCER_PF

Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    Private Sub LoadContainsLedger()
        ' Both Excel settings stay off until one of the exits below sets them back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Trim makes text of only spaces count as empty, so nothing is cleared or queried for it.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End If

        STartProgressBar()
        ' Clearing first makes each run replace the earlier results instead of adding to them.
        Chk_Containing.Items.Clear()

        ' The lookup runs only for the all-ledgers option; any other choice leaves the list empty
        ' after the clear above.
        If Rb_All_Ledgers.Checked Then

            Dim pamu_Cn As Object = Nothing
            Dim TmpSheet As Object = Nothing
            Try
                Dim strParam, strParam2, objVoucher As String
                Dim objQuery As QueryTable

                strParam = Nothing
                strParam2 = Nothing
                objVoucher = Nothing

                strParam = "$Name as [Name]"
                objVoucher = "ListofAllLedgers"

                ContainsLedger = Trim(Txt_Containing.Text)

                Dim paam_Rs As Object = Nothing
                Dim PamI As Integer = 1
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and it selects the
                ' DSN that matches the process.
                If System.IntPtr.Size = 4 Then
                    Try
                        pamu_Cn = CreateObject("ADODB.Connection")
                        pamu_Cn.Open("DSN=TallyODBC_9000;")
                    Catch ex As Exception
                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try
                ElseIf IntPtr.Size = 8 Then
                    Try
                        pamu_Cn = CreateObject("ADODB.Connection")
                        pamu_Cn.Open("DSN=TallyODBC64_9000;")
                    Catch ex As Exception
                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try
                End If
                Try
                    paam_Rs = CreateObject("ADODB.Recordset")
                    ' In ADO, 3 here means a client-side cursor, and the Open arguments 1 and 3
                    ' are a keyset cursor and optimistic locking.
                    paam_Rs.CursorLocation = 3
                    ' Single quotes are doubled so that a name such as O'Neil becomes O''Neil
                    ' inside the quoted literal. A failure here closes the connection and shows
                    ' the same not-opened message.
                    paam_Rs.Open("Select " & strParam & " from " & objVoucher & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And ($Parent Contains 'Bank' Or $Parent Contains 'Cash')", pamu_Cn, PamI, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    pamu_Cn.Close()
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

                ' The new sheet becomes the active sheet, and the lines that follow work on
                ' ActiveSheet. If a sheet named ContainsLedger already exists, Excel rejects the
                ' rename and the sheet keeps its default name.
                TmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()  'Add SHEET
                Try
                    ' The cleanup below deletes this temporary sheet through its reference.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger" 'Sheet Name
                Catch ex As Exception
                End Try

                ' The query table is bound to the open recordset at A1. Refresh pulls the rows in,
                ' so it has to run before the connection is closed.
                objQuery = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=paam_Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()

                objQuery.Refresh()

                pamu_Cn.Close()
                pamu_Cn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    ' The header is stripped of "$" and then overwritten with Name, so row 1 never
                    ' reaches the list.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    strParam = "$Name as [Name]"

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' If A2 holds a name and A3 is empty, End(xlDown) jumps to the next filled
                    ' cell or to the last row, so the copied text can end in many blank lines.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()

                    Dim clipBoardValue As String = System.Windows.Forms.Clipboard.GetText()
                    Dim values() As String
                    Try
                        ' Trim removes those trailing line breaks, and the quote removal strips
                        ' the quotes Excel adds around cells that contain quotes or line breaks.
                        clipBoardValue = clipBoardValue.Replace(Chr(34), "").Trim()
                    Catch ex As Exception
                    End Try
                    values = clipBoardValue.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Try
                        ' In VB, a String equals Nothing when it is empty, so a result with no
                        ' names, copied as blank lines and trimmed to "", shows this message.
                        If clipBoardValue = Nothing Then
                            EndProgressBar()
                            MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            For Each val As String In values
                                ' Contains drops duplicate names, and the val = Nothing test drops
                                ' the empty lines that the split leaves.
                                If Chk_Containing.Items.Contains(val) Then
                                Else
                                    If val = Nothing Then
                                    Else
                                        Chk_Containing.Items.Add(val)
                                    End If

                                End If
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet is selected so that SelectedSheets.Delete removes only
                    ' that sheet, and alerts are off so Excel asks for no confirmation.
                    TmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    ' A failure in this block resets the progress bar and the Excel settings
                    ' without a message.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()

            Catch ex As Exception
                ' State 0 is the ADO closed state, so only a connection that is still open gets
                ' closed. The temporary sheet is deleted if it was created, and the error text is
                ' shown.
                If pamu_Cn IsNot Nothing AndAlso pamu_Cn.State <> 0 Then pamu_Cn.Close()
                EndProgressBar()
                If TmpSheet IsNot Nothing Then TmpSheet.Delete()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Else
            EndProgressBar()
        End If
        ' Every path that reaches the end, the non-all-ledgers branch included, restores the Excel
        ' settings here.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
