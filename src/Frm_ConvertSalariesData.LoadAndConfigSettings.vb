' Sets up a salaries-conversion form inside an Office add-in. Loading hides the progress bar and
' four tab pages, picks default radio buttons and fills the configuration combo box from an Access
' database. Closing turns the host application's alerts and screen updating back on. Errors during
' loading are caught and ignored.
Imports System.Data.OleDb

Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The form restores these settings whenever it closes, however it is dismissed.
    ''' </summary>
    Private Sub Frm_ConvertSalariesData_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True


    End Sub
    Private Sub Frm_ConvertSalariesData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            QuickTip = "Salaries"
            ProgressBar1.Visible = False
            TabControl1.TabPages.Remove(TabPage2)
            TabControl1.TabPages.Remove(tab_Statistics)
            TabControl1.TabPages.Remove(tab_selCC)
            TabControl1.TabPages.Remove(TabPage1)
            TabControl1.Enabled = True

            btn_DeleteUnwantedRows.Visible = False
            btn_FillData.Visible = True

            ' This inner try lets a failure here still reach the configuration loading that
            ' follows.
            Try
                RB_Date_ColumnName.Checked = True
            Catch ex As Exception

            End Try

            loadconfigSettings()

            rb_HeaderAsCC.Checked = True

            Me.BringToFront()

        Catch ex As Exception

        End Try
        ' This runs outside the try, so it runs even if loading failed, and it needs at least two
        ' items in the list.
        cb_SelectDate.SelectedIndex = 1


    End Sub


    ''' <summary>
    ''' Reads every CompanyName from the SalariesConfiguration table into cb_selectConfigSettings
    ''' and then calls EndPrb, whether or not the query worked.
    ''' </summary>
    Protected Sub loadconfigSettings()
        Try
            Dim OleDbCommand As OleDbCommand
            Dim dr As OleDbDataReader

            Dim objConn As OleDbConnection
            objConn = New OleDbConnection
            Try
                Dim sConnection As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\PRISAREX\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
                objConn = New OleDbConnection(sConnection)
                objConn.Open()
                Dim s As String = ""

                Try
                    s = "Select CompanyName from SalariesConfiguration"
                    OleDbCommand = New OleDbCommand(s)
                    OleDbCommand.Connection = objConn
                    dr = OleDbCommand.ExecuteReader

                    While dr.Read = True
                        ' Items are appended in reader order and never cleared, so a second call
                        ' adds duplicates.
                        Call cb_selectConfigSettings.Items.Add(dr(0))
                    End While
                    objConn.Close()
                Catch ex As Exception
                    objConn.Close()
                End Try

                ' Each path closes the connection before EndPrb runs.
                objConn.Close()

                EndPrb()
            Catch ex As Exception
                objConn.Close()
                EndPrb()
            End Try


        Catch ex As Exception

        End Try

    End Sub
End Class
