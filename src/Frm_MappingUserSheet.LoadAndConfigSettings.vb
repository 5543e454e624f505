' Form load and close handlers for the voucher-mapping form. Loading hides two tab pages, loads
' column details, then fills the settings combo box with company names read from an Access
' database under pfFolderPath. Closing turns the host application's alerts and screen updating
' back on.
Imports System.IO.Path
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports WINCER_GRD
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    Private Sub Frm_MappingUserSheet_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, so alerts and redraw come back however the form was dismissed.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    Private Sub Frm_MappingUserSheet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        QuickTip = "Map Vouchers"
        TabControl1.TabPages.Remove(TabPage3)
        TabControl1.TabPages.Remove(TabPage1)

        loadcolumndetails()
        loadconfigSettings()
        Me.Focus()

    End Sub
    Protected Sub loadconfigSettings()
        Try
            Dim cnonss As New OleDbConnection
            Try
                ' The ACE OLE DB 12.0 provider must be installed, or Open throws and the outer
                ' Catch reports the error.
                Dim ConStr As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
                cnonss = New OleDbConnection(ConStr)
                cnonss.Open()
                Dim SQLSELECT As String = ""
                Try
                    SQLSELECT = "Select CompanyName from MapDataConfiguration"
                    Dim cmdPy As New OleDbCommand(SQLSELECT)
                    cmdPy.Connection = cnonss
                    Dim DREDPY As OleDbDataReader
                    DREDPY = cmdPy.ExecuteReader
                    ' Items are appended without clearing, so duplicate company names repeat, and
                    ' a second call would double the list.
                    Do While DREDPY.Read
                        cb_SelectConfigSettings.Items.Add(DREDPY.Item(0))
                    Loop
                    cnonss.Close()
                Catch ex As Exception
                    cnonss.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                cnonss.Close()
                EndPrb()
            Catch OblEX As Exception
                cnonss.Close()
                EndPrb()
                MessageBox.Show(OblEX.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch OblEX As Exception
        End Try
    End Sub

End Class
