' Prepares the sales and returns form when it loads and turns the host Office application's alerts
' and screen updating back on when it closes. On load it resets shared flags in GlobalVariable1,
' removes four tab pages, hides some buttons and labels and sets default radio buttons. It then
' fills the configuration combo box with company names read from an Access database under
' GlobalVariable1.pfFolderPath. Most errors during load are swallowed, so a failure partway
' silently skips the remaining steps.
Imports System.Data.OleDb

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    Private Sub Frm_SalesData_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, however the form was dismissed, so the host never stays with alerts
        ' or screen updating switched off.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub Frm_SalesData_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        GlobalVariable1.ConnectTally_Status = "No"
        Try
            GlobalVariable1.QuickTip = "Sales / Returns"
            ProgressBar1.Visible = False
            TabControl1.TabPages.Remove(TabPage1)
            TabControl1.TabPages.Remove(TabPage2)
            TabControl1.TabPages.Remove(TabPage3)
            TabControl1.TabPages.Remove(tab_Statistics)
            TabControl1.Enabled = True
            btn_DeleteUnwantedRows.Visible = False
            btn_FillData.Visible = False
            ' Nested Try means a failure setting these defaults does not skip loading the
            ' configuration list below.
            Try
                RB_Date_ColumnName.Checked = True
                RB_VoucherType_Column.Checked = True
            Catch ex As Exception
            End Try
            loadconfigSettings()
            rb_Sales.Checked = True
            Label76.Enabled = False
            Label77.Enabled = False
            Label78.Enabled = False
            Label79.Enabled = False
            Label76.Visible = False
            Label77.Visible = False
            Label78.Visible = False
            Label79.Visible = False
            GlobalVariable1.rbSales = False
            GlobalVariable1.rbSalereturn = False
            GlobalVariable1.SalesPurchase = False
            GlobalVariable1.SalesReturn = False
            Me.Focus()

        Catch ex As Exception
        End Try

        ' Sits outside the Try, so it runs even if setup failed; it needs at least two items in
        ' cb_SelectDate or it throws.
        cb_SelectDate.SelectedIndex = 1
    End Sub

    Protected Sub loadconfigSettings()
        Try

            Dim myconn As New OleDbConnection
            Try
                ' The path part begins with a backslash, so pfFolderPath "C:\P" gives
                ' "C:\P\WINCER\T_CAAT\E2TDB.mdb".
                Dim ConString As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;" ' Your Connection string
                myconn = New OleDbConnection(ConString)
                myconn.Open()
                Dim sqlquery As String = ""
                Try
                    sqlquery = "Select CompanyName from SalesAndPurchaseConfiguration "
                    Dim sqlcommand As New OleDbCommand(sqlquery)
                    sqlcommand.Connection = myconn
                    Dim read As OleDbDataReader = sqlcommand.ExecuteReader()
                    While read.Read
                        ' Items are never cleared first, so calling this method again appends
                        ' duplicate company names.
                        cb_selectConfigSettings.Items.Add(read(0))
                    End While
                    myconn.Close()
                Catch ex As Exception
                    myconn.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                ' Closes on every path; OleDbConnection.Close on an already closed connection has
                ' no effect.
                myconn.Close()

                GlobalVariable1.EndPrb()
            Catch ex As Exception
                myconn.Close()
                GlobalVariable1.EndPrb()
            End Try

        Catch ex As Exception
        End Try
    End Sub

End Class
