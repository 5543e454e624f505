' Windows form for a receipts and payments view whose fields hold its grids, option buttons, check
' boxes and date pickers. On load it sets its quick tip text and presets the start and end pickers
' to an April-to-March financial year chosen from today's month. Any failure in that date step is
' ignored, so the pickers keep their designer values.
Partial Public Class Frm_RecPay
    Inherits System.Windows.Forms.Form
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents Rb_Grouped As RadioButton
    Friend WithEvents Rb_LedgerWise As RadioButton
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Input As TabPage
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TabControl1 As CustomTabControl
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents Chk_NettBalLedger As CheckBox
    Friend WithEvents Dgv_Display1 As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn18 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Rb_Summary As RadioButton
    Friend WithEvents Rb_Details As RadioButton
    Friend WithEvents Chk_NegativeSign As CheckBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Dtp_EndDate As DateTimePicker
    Friend WithEvents Dtp_StartDate As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Btn_QuickTip As Button

    ''' <summary>
    ''' Runs once when the form first loads, before it is displayed, so the user sees the preset
    ''' range and can still change it.
    ''' </summary>
    Private Sub Frm_RecPay_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Assigned before the Try so the quick tip text is set even when the date setup fails.
        QuickTip = "Receipts & Payments"

        Try
            Dim startDate, endDate As Date
            Dim currentYear As Integer

            ' Determine the year in which the financial year ends
            If Date.Today.Month < 7 Then
                ' January to June keep the current year as the end year, so in month 5 of year Y
                ' the range is 1 April Y-1 to 31 March Y. April to June therefore still select the
                ' year that closed in March.
                currentYear = Date.Today.Year
            Else
                ' July to December move the end year forward, so in month 8 of year Y the range is
                ' 1 April Y to 31 March Y+1.
                currentYear = Date.Today.Year + 1
            End If

            ' Set the start date as 01-04 of the previous year
            startDate = New Date(currentYear - 1, 4, 1)
            ' Set the end date as 31-03 of the current year
            endDate = New Date(currentYear, 3, 31)

            ' Assign dates to DateTimePicker controls
            Dtp_StartDate.Value = startDate
            ' Start is set before end. If a value falls outside a picker's MinDate or MaxDate, the
            ' exception is swallowed below. A failed start assignment also skips this line,
            ' leaving the end picker at its designer default.
            Dtp_EndDate.Value = endDate
        Catch ex As Exception
        End Try

    End Sub

End Class
