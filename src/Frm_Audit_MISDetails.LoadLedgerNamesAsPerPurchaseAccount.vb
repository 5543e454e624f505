' Fills the ledger checklist with the distinct, non-empty names of ledgers in the Purchase
' Accounts primary group, read over a local ODBC data source. The progress bar starts before
' loading and stops after it, and any error is shown in a message box.
Imports System.Data.Odbc
Imports System.IO.Path
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports DGV2Printer

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedgerNamesAsPerPurchaseAccount()
        Me.Chk_SelectLedger.Items.Clear()
        GlobalVariable1.STartProgressBar()
        Try
            Dim Con As New OdbcConnection : Dim DT As New DataTable
            Try
                ' A pointer size of 4 means a 32-bit process and 8 means 64-bit, so the data
                ' source name matches the process bitness; if neither matches, Con keeps no
                ' connection string and Open throws into the outer Catch.
                If IntPtr.Size = 4 Then
                    Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch EX As Exception : End Try
            Dim commandstring As String = ""
            commandstring = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""Purchase Accounts"""
            Con.Open()
            Try
                Dim DA As New OdbcDataAdapter(commandstring, Con)
                DA.Fill(DT)
            Finally
                ' Closing in Finally releases the connection even when Fill throws.
                Con.Close()
            End Try
            For Each ROW As DataRow In DT.Rows
                ' Names already in the list are skipped, so each name appears once.
                If (Me.Chk_SelectLedger.Items.Contains(ROW(0))) Then Continue For
                ' Null or empty names are skipped.
                If IsDBNull(ROW(0)) OrElse ROW(0) = Nothing Then Continue For
                Me.Chk_SelectLedger.Items.Add(ROW(0))
            Next
        Catch EX As Exception
            MessageBox.Show(EX.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Runs whether or not loading succeeded, because the outer Catch handles every error.
        GlobalVariable1.EndProgressBar()
    End Sub

End Class
