' Prepares the receipt and payment conversion form and restores the host application when the form
' closes. On load it hides the progress bar and three tab pages, sets the initial buttons and
' option, and fills the configuration list from an Access database. Most steps sit in Try blocks,
' and many failures are swallowed silently.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns screen updating and alerts back on whenever the form closes, whatever code switched
    ''' them off.
    ''' </summary>
    Private Sub Frm_ConvertRcptAndPymtData_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Frm_ConvertRcptAndPymtData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "Rct / Pymt"
        Try
            ProgressBar1.Visible = False
            ' The pages are only removed from the tab control and not disposed, so they can be
            ' added back later.
            TabControl1.TabPages.Remove(TabPage2)
            TabControl1.TabPages.Remove(tab_Statistics)
            TabControl1.TabPages.Remove(TabPage1)
            TabControl1.Enabled = True

            btn_DeleteUnwantedRows.Visible = False
            btn_FillData.Visible = True
            Try
                ' Any failure here is swallowed by its own Try, so the configuration list still
                ' loads.
                RB_Date_ColumnName.Checked = True
            Catch ex As Exception

            End Try
            LoadconfigSettings()


            Me.BringToFront()
        Catch ex As Exception

        End Try
        ' This sits outside the outer Try, so it runs even if the steps above failed; it needs at
        ' least two items in the list.
        cb_SelectDate.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Fills the configuration selector with every company name in ReceiptAndPaymentConfiguration.
    ''' A failure is shown to the user in a message, the list may end up partly filled or empty, and
    ''' EndPrb runs on both the success and the failure path.
    ''' </summary>
    Protected Sub LoadconfigSettings()
        Try
            Dim cnAdoDotNet As New OleDbConnection
            Try
                ' The path is pfFolderPath plus a fixed relative path, and Open needs the ACE
                ' OLEDB provider to be installed.
                Dim connString As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\PRISAREX\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
                cnAdoDotNet = New OleDbConnection(connString)
                cnAdoDotNet.Open()
                Dim strHeader As String = ""
                Try
                    strHeader = "Select CompanyName from ReceiptAndPaymentConfiguration"
                    Dim cmd As New OleDbCommand(strHeader)
                    cmd.Connection = cnAdoDotNet
                    Dim rdr As OleDbDataReader
                    rdr = cmd.ExecuteReader
                    Do While rdr.Read
                        ' The first column (CompanyName) of each row is appended, so a second call
                        ' adds duplicate entries.
                        cb_selectConfigSettings.Items.Add(rdr(0))
                    Loop
                    cnAdoDotNet.Close()
                Catch ex As Exception
                    cnAdoDotNet.Close()
                    MsgBox("Unable to read the configuration settings: " & ex.Message, MsgBoxStyle.Exclamation)
                End Try
                cnAdoDotNet.Close()
                EndPrb()
            Catch ex As Exception
                cnAdoDotNet.Close()
                ' This runs when building or opening the connection fails.
                EndPrb()
                MsgBox("Unable to open the configuration database: " & ex.Message, MsgBoxStyle.Exclamation)
            End Try
        Catch ex As Exception

        End Try
    End Sub

End Class
