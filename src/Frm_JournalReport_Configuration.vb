' Shows and edits one stored configuration row for the journal report (job code, six analysis
' values, base currency and currency code) held in an Access table read through OLE DB. Selecting
' either radio button reloads that row into the class fields, copies it into the text boxes and
' then locks or unlocks the boxes. On load the view button is checked, which raises its handler,
' so the form opens filled and read-only. In edit mode OK replaces the table's contents with the
' trimmed box values, while in view mode it writes nothing. Both buttons close the form and turn
' Excel alerts and screen updating back on.
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Public Class Frm_JournalReport_Configuration
    Private Sub Frm_JournalReport_Configuration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Checking the button here raises Rb_View_CheckedChanged, which loads the stored row and
        ' disables the boxes before the form is shown.
        Rb_View.Checked = True
    End Sub
    ''' <summary>
    ''' These fields cache the last row read by either CheckedChanged handler. They start as
    ''' Nothing, so an empty table leaves the boxes blank.
    ''' </summary>
    Dim Journal_JobCode As String = Nothing
    Dim Journal_Analysis1 As String = Nothing
    Dim Journal_Analysis2 As String = Nothing
    Dim Journal_Analysis3 As String = Nothing
    Dim Journal_Analysis4 As String = Nothing
    Dim Journal_Analysis5 As String = Nothing
    Dim Journal_Analysis6 As String = Nothing
    Dim Journal_BaseCurrency As String = Nothing
    Dim Journal_CurrencyCode As String = Nothing

    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Alerts and screen updating stay off for the whole handler and are switched back on only
        ' after the form has closed.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim Str_JobCode As String = Nothing
        Dim Str_Analysis1 As String = Nothing
        Dim Str_Analysis2 As String = Nothing
        Dim Str_Analysis3 As String = Nothing
        Dim Str_Analysis4 As String = Nothing
        Dim Str_Analysis5 As String = Nothing
        Dim Str_Analysis6 As String = Nothing
        Dim Str_BaseCurrency As String = Nothing
        Dim Str_CurrencyCode As String = Nothing

        Try
            If Rb_View.Checked = True Then
                ' Exit Try skips the database write but still reaches the progress bar, close and
                ' restore steps below.
                Exit Try
            ElseIf Rb_Edit.Checked = True Then
                Try
                    ' Trim strips leading and trailing spaces, so " JOB01 " is stored as "JOB01".
                    Str_JobCode = Trim(Txt_JobCode.Text)
                    Str_Analysis1 = Trim(Txt_Analysis1.Text)
                    Str_Analysis2 = Trim(Txt_Analysis2.Text)
                    Str_Analysis3 = Trim(Txt_Analysis3.Text)
                    Str_Analysis4 = Trim(Txt_Analysis4.Text)
                    Str_Analysis5 = Trim(Txt_Analysis5.Text)
                    Str_Analysis6 = Trim(Txt_Analysis6.Text)
                    Str_BaseCurrency = Trim(Txt_BaseCurrency.Text)
                    Str_CurrencyCode = Trim(Txt_CurrencyCode.Text)

                    Dim ExcelConnection As New OleDbConnection
                    ExcelConnection.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
                    ExcelConnection.Open()

                    Try
                        Dim objcmd As New OleDbCommand
                        ' Deleting every row before the insert leaves the table with exactly the
                        ' one row written below. The readers keep only the last row they see, so
                        ' they get that row.
                        Dim cmd As String = "Delete From [Journal_Report]"
                        objcmd = New OleDbCommand(cmd, ExcelConnection)
                        objcmd.ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                    Try
                        Dim objcmd As OleDbCommand
                        ' OLE DB binds ? markers by position and ignores the parameter names, so
                        ' the AddWithValue calls must follow the column order listed here.
                        Dim cmd As String = "Insert Into [Journal_Report] ([JobCode],[Analysis1],[Analysis2],[Analysis3],[Analysis4],[Analysis5],[Analysis6],[BaseCurrency],[CurrencyCode]) " & "Values (?,?,?,?,?,?,?,?,?)"
                        objcmd = New OleDbCommand(cmd, ExcelConnection)
                        objcmd.Parameters.AddWithValue("@JobCode", Str_JobCode)
                        objcmd.Parameters.AddWithValue("@Analysis1", Str_Analysis1)
                        objcmd.Parameters.AddWithValue("@Analysis2", Str_Analysis2)
                        objcmd.Parameters.AddWithValue("@Analysis3", Str_Analysis3)
                        objcmd.Parameters.AddWithValue("@Analysis4", Str_Analysis4)
                        objcmd.Parameters.AddWithValue("@Analysis5", Str_Analysis5)
                        objcmd.Parameters.AddWithValue("@Analysis6", Str_Analysis6)
                        objcmd.Parameters.AddWithValue("@BaseCurrency", Str_BaseCurrency)
                        objcmd.Parameters.AddWithValue("@CurrencyCode", Str_CurrencyCode)
                        ' ExecuteScalar runs the insert, and its return value is not used.
                        objcmd.ExecuteScalar()
                        objcmd.Cancel()
                        ExcelConnection.Close()
                    Catch ex As Exception
                    End Try
                    ExcelConnection.Close()
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception

        End Try

        GlobalVariable1.EndProgressBar()
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' The handler runs both when this button becomes checked and when it becomes unchecked by
    ''' selecting edit.
    ''' </summary>
    Private Sub Rb_View_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_View.CheckedChanged
        Try
            Dim objcmd As New OleDbCommand
            Dim reader As OleDbDataReader
            Dim ExcelConnection As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            ExcelConnection.Open()
            Dim MySQLQuery As String
            MySQLQuery = "Select [JobCode],[Analysis1],[Analysis2],[Analysis3],[Analysis4],[Analysis5],[Analysis6],[BaseCurrency],[CurrencyCode] From [Journal_Report]"
            objcmd = New OleDbCommand(MySQLQuery, ExcelConnection)
            ' Each Read overwrites the cached fields, so if several rows exist the last one
            ' returned wins. If there are no rows, the fields keep their earlier values.
            reader = objcmd.ExecuteReader
            While reader.Read
                ' reader.Item returns Object, which is converted to String here. A null column
                ' cannot convert, so the exception goes to the Catch below and the remaining
                ' fields keep their previous values.
                Journal_JobCode = reader.Item(0)
                Journal_Analysis1 = reader.Item(1)
                Journal_Analysis2 = reader.Item(2)
                Journal_Analysis3 = reader.Item(3)
                Journal_Analysis4 = reader.Item(4)
                Journal_Analysis5 = reader.Item(5)
                Journal_Analysis6 = reader.Item(6)
                Journal_BaseCurrency = reader.Item(7)
                Journal_CurrencyCode = reader.Item(8)
            End While
            reader.Close()
            objcmd.Cancel()
            ExcelConnection.Close()
        Catch ex As Exception

        End Try

        ' The boxes are filled from the cached fields even when the read failed, so they show
        ' whatever was last loaded.
        Try
            Txt_JobCode.Text = Journal_JobCode
            Txt_Analysis1.Text = Journal_Analysis1
            Txt_Analysis2.Text = Journal_Analysis2
            Txt_Analysis3.Text = Journal_Analysis3
            Txt_Analysis4.Text = Journal_Analysis4
            Txt_Analysis5.Text = Journal_Analysis5
            Txt_Analysis6.Text = Journal_Analysis6
            Txt_BaseCurrency.Text = Journal_BaseCurrency
            Txt_CurrencyCode.Text = Journal_CurrencyCode
        Catch ex As Exception

        End Try

        Try
            ' Disabling the boxes stops the values from being changed while in view mode, where OK
            ' saves nothing.
            Txt_JobCode.Enabled = False
            Txt_Analysis1.Enabled = False
            Txt_Analysis2.Enabled = False
            Txt_Analysis3.Enabled = False
            Txt_Analysis4.Enabled = False
            Txt_Analysis5.Enabled = False
            Txt_Analysis6.Enabled = False
            Txt_BaseCurrency.Enabled = False
            Txt_CurrencyCode.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The load and fill steps match the view handler exactly. The only difference is that this
    ''' handler enables the boxes so OK can save what the user types.
    ''' </summary>
    Private Sub Rb_Edit_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Edit.CheckedChanged
        Try
            Dim objcmd As New OleDbCommand
            Dim reader As OleDbDataReader
            Dim ExcelConnection As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            ExcelConnection.Open()
            Dim MySQLQuery As String
            MySQLQuery = "Select [JobCode],[Analysis1],[Analysis2],[Analysis3],[Analysis4],[Analysis5],[Analysis6],[BaseCurrency],[CurrencyCode] From [Journal_Report]"
            objcmd = New OleDbCommand(MySQLQuery, ExcelConnection)
            reader = objcmd.ExecuteReader
            While reader.Read
                Journal_JobCode = reader.Item(0)
                Journal_Analysis1 = reader.Item(1)
                Journal_Analysis2 = reader.Item(2)
                Journal_Analysis3 = reader.Item(3)
                Journal_Analysis4 = reader.Item(4)
                Journal_Analysis5 = reader.Item(5)
                Journal_Analysis6 = reader.Item(6)
                Journal_BaseCurrency = reader.Item(7)
                Journal_CurrencyCode = reader.Item(8)
            End While
            reader.Close()
            objcmd.Cancel()
            ExcelConnection.Close()
        Catch ex As Exception

        End Try

        Try
            Txt_JobCode.Text = Journal_JobCode
            Txt_Analysis1.Text = Journal_Analysis1
            Txt_Analysis2.Text = Journal_Analysis2
            Txt_Analysis3.Text = Journal_Analysis3
            Txt_Analysis4.Text = Journal_Analysis4
            Txt_Analysis5.Text = Journal_Analysis5
            Txt_Analysis6.Text = Journal_Analysis6
            Txt_BaseCurrency.Text = Journal_BaseCurrency
            Txt_CurrencyCode.Text = Journal_CurrencyCode
        Catch ex As Exception

        End Try

        Try
            ' Enabled boxes let the user change values, which Btn_Ok_Click then writes when edit
            ' is selected.
            Txt_JobCode.Enabled = True
            Txt_Analysis1.Enabled = True
            Txt_Analysis2.Enabled = True
            Txt_Analysis3.Enabled = True
            Txt_Analysis4.Enabled = True
            Txt_Analysis5.Enabled = True
            Txt_Analysis6.Enabled = True
            Txt_BaseCurrency.Enabled = True
            Txt_CurrencyCode.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

End Class
