' Prepares the single-row conversion form and manages Excel state around it. Loading shows the
' start-cell and end-row inputs and hides the progress bar, while closing or browsing turns Excel
' alerts and screen updating back on. loadconfigSettings fills the settings combo box with bank
' names read from an Access database under pfFolderPath, then calls EndPrb. Browsing closes any
' open workbook named like the current path before showing the file dialog.
Imports System.IO



Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form


    Private Sub Frm_ServiceConvertData_SingleRow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lbl_StartCellAddress.Visible = True
            txt_CellAddress.Visible = True

            lbl_to.Visible = True
            txt_EndRow.Visible = True


            ProgressBar1.Visible = False
            ProgressBar1.Enabled = False

            Me.BringToFront()

        Catch ex As Exception

        End Try
    End Sub


    Private Sub Frm_ServiceConvertData_SingleRow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Turns Excel prompts and redraw back on, so Excel is not left with them off after the
        ' form closes.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


    Protected Sub loadconfigSettings()

        Try

            Dim cn As New OleDbConnection

            Try

                Dim cnstring As String

                cnstring = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"

                cn = New OleDbConnection(cnstring)
                cn.Open()

                Dim sql As String = ""

                Try
                    sql = "Select BankName from BankconfigurationSettings"

                    Dim cmd As New OleDbCommand(sql)
                    cmd.Connection = cn

                    Dim reader As OleDbDataReader = cmd.ExecuteReader

                    ' The first column of each row, BankName, becomes one combo box entry, in the
                    ' order the reader returns the rows.
                    While reader.Read()
                        cb_selectConfigSettings.Items.Add(reader.Item(0))

                    End While
                    cn.Close()
                Catch ex As Exception
                    cn.Close()
                End Try

                cn.Close()
                ' Reached after a read that worked or one the inner catch handled; the outer catch
                ' also calls EndPrb when the open itself fails.
                GlobalVariable1.EndPrb()
            Catch ex As Exception
                cn.Close()
                GlobalVariable1.EndPrb()
            End Try
        Catch ex As Exception
        End Try
    End Sub



    Private Sub btn_BrowsePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_BrowsePath.Click
        Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' The workbook is found by file name alone, e.g. C:\data\in.xlsx gives in.xlsx; if
                ' no such workbook is open, the lookup throws and the empty catch skips the rest
                ' of this block.
                CType(Globals.ThisAddIn.Application.Workbooks(System.IO.Path.GetFileName(txt_BrowsePath.Text)), Microsoft.Office.Interop.Excel._Workbook).Close()

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

            End Try
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "Excel Files (*.xlsx)|*.xlsx|Text files (*.txt)|*.txt|All files (*.*)|*.*"
            OpenFileDialog1.ShowDialog()

        Catch ex As Exception

        End Try
        ' Runs even when closing the workbook threw before alerts were turned back on.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
