' Fills the ledger checklist from an ODBC data source and reshapes one row of the active Excel
' sheet. LoadValidLedger picks a DSN by process bitness, queries ledgers with any nonzero balance
' or cash-flow figure, and adds each usable name to Chk_SelectLedger. UpdateOBAndCB works on the
' row whose number equals the used-range row count, moving column E into D and marking it "CB".
' Checking Chk_Ledgerwise checks Chk_OBCB too, and unchecking it unchecks Chk_OBCB.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Data.Odbc
Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_OBCB As System.Windows.Forms.CheckBox

    Private Sub Chk_Ledgerwise_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Ledgerwise.CheckedChanged
        If Chk_Ledgerwise.Checked = True Then
            Chk_OBCB.Checked = True
        ElseIf Chk_Ledgerwise.Checked = False Then
            Chk_OBCB.Checked = False
        End If
    End Sub

    Public Sub LoadValidLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Clearing first means the list shows only this query's results, so repeated calls add no
        ' duplicates.
        Chk_SelectLedger.Items.Clear()
        Try
            Dim MyConn As OdbcConnection = New OdbcConnection
            Dim dTable As New System.Data.DataTable
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches the
            ' process bitness.
            If System.IntPtr.Size = 4 Then
                Try
                    MyConn = New  _
                           OdbcConnection("DSN=TallyODBC_9000;" & _
                                          "PORT=9000;" & _
                                          "DRIVER=Tally ODBC Driver;" & _
                                          "SERVER={(local)}")
                Catch ex As Exception
                End Try
            ElseIf System.IntPtr.Size = 8 Then
                Try
                    MyConn = New  _
                       OdbcConnection("DSN=TallyODBC64_9000;" & _
                                      "PORT=9000;" & _
                                      "DRIVER=Tally ODBC Driver;" & _
                                      "SERVER={(local)}")
                Catch ex As Exception
                End Try
            End If
            Dim Str As String = ""
            ' A ledger passes if any one of the four fields is nonzero. For example, zero opening
            ' balance with an inflow of 500 is still listed.
            Str = "Select $Name as [Name] From  ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
            ' If Open or Fill throws, the outer Catch shows the message, and the list holds only
            ' the names added before the failure.
            MyConn.Open()
            Try
                Dim da As New OdbcDataAdapter(Str, MyConn)
                da.Fill(dTable)
            Finally
                ' Finally closes the connection even when Fill fails, and the error still reaches
                ' the outer Catch.
                MyConn.Close()
            End Try
            For Each row As DataRow In dTable.Rows
                ' Empty names and any name containing the profit and loss account text are
                ' skipped.
                If row.Item(0) = Nothing Then
                ElseIf row.Item(0).ToString.Contains("Profit & Loss A/c") Then
                Else
                    Chk_SelectLedger.Items.Add(row.Item(0))
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Runs on success and on failure alike, because the Catch handles every error.
        EndProgressBar()
    End Sub

    Private Sub UpdateOBAndCB()
        Try
            Dim RowCnt As Integer = 0
            ' With a used range starting at row 1 and spanning 20 rows, the steps below act on row
            ' 20.
            RowCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & RowCnt & "").Select()
            ' Cut then Paste moves the value and its formatting from E to D.
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Range("D" & RowCnt & "").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            ' This formatting covers all of column D, not just the target row.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("D" & RowCnt & "").Select()
            ' The pasted value is overwritten, so D keeps E's formatting but shows the text CB.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CB"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & RowCnt & "").Select()
            Globals.ThisAddIn.Application.Selection.ClearContents()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & 1).Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

End Class
