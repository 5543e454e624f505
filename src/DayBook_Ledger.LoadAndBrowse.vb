' The form opens on the April-to-March financial year that holds today, fills the filter choices
' and loads the ledger list. A browse button stores a chosen XML path in the form's shared
' filename field, and a helper turns two-digit month numbers into short month names.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Management
Imports System.Xml

Imports PRISAREX_GRD
Imports Newtonsoft.Json
Imports iTextSharp.text
Imports Microsoft.Win32.TaskScheduler
Imports TallySDC.TallySDC


Partial Public Class DayBook_Ledger
    Inherits System.Windows.Forms.Form

    Private Sub DayBook_Ledger_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any exception is swallowed, so a failure part-way leaves the form open with only the
        ' settings made before it.
        Try
            ' January to June count toward the financial year ending this March, July to December
            ' toward the one ending next March. In May of year Y, FY is Y, so the range is 1 April
            ' Y-1 to 31 March Y; in August it becomes 1 April Y to 31 March Y+1.
            Dim FY As Integer = If(Date.Today.Month < 7, Date.Today.Year, Date.Today.Year + 1)
            Dim dStart As Date = New Date(FY - 1, 4, 1)        '1 April (previous year)
            Dim dEnd As Date = New Date(FY, 3, 31)            '31 March (current year)

            Dtp_StartDate.Value = dStart
            Dtp_EndDate.Value = dEnd

            Cbo_Filter.Items.Add("Equals")
            Cbo_Filter.Items.Add("Containing")
            Cbo_Filter.Items.Add("Starting With")
            Cbo_Filter.Items.Add("Ending With")
            Cbo_Filter.Items.Add("Not Equals")
            Cbo_Filter.Items.Add("Not Containing")
            Cbo_Filter.Items.Add("Not Starting With")
            Cbo_Filter.Items.Add("Not Ending With")

            ' Index 0 is "Equals", so the check below holds on every load and LoadLedger always
            ' runs here.
            Cbo_Filter.SelectedIndex = 0

            If Cbo_Filter.SelectedItem.ToString = "Equals" Then
                Call LoadLedger()
                Cbo_LedgerName.Focus()
            End If

            Cbo_LedgerName.Focus()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_Browse_Click(sender As Object, e As EventArgs) Handles Btn_Browse.Click
        Dim openFileDialog1 As New OpenFileDialog()

        'Set the initial directory (optional)
        openFileDialog1.InitialDirectory = "C:\"

        'Set the title of the dialog (optional)
        openFileDialog1.Title = "Open a XML File"

        'Set the filter for file types (optional)
        openFileDialog1.Filter = "XML Files|*.xml"

        'Show the OpenFileDialog
        Dim result As DialogResult = openFileDialog1.ShowDialog()

        'If the user selects a file and clicks OK
        If result = DialogResult.OK Then
            ' The filename field keeps its old value when the dialog is cancelled.
            filename = openFileDialog1.FileName
            Txt_FileName.Text = filename
        End If

    End Sub


    ''' <summary>
    ''' Only the exact strings "01" to "12" match, so "1" or "13" come back unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception
        End Try
        Return Num
    End Function

End Class
