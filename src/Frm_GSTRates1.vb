' Form for choosing GST rate report options, with radio-button choices, a date range, an XML text
' box and a results grid. On load it sets a global quick-tip key based on a global state flag,
' then presets the two date pickers to an April-to-March financial year worked out from today's
' date.
Partial Public Class Frm_GSTRates1
    Inherits System.Windows.Forms.Form

    Private StartDate1 As String = Nothing
    Private EndDate1 As String = Nothing

    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RTxt_XML As RichTextBox
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Dtp_EndDate As DateTimePicker
    Friend WithEvents Dtp_StartDate As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents Rb_Details As RadioButton
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents TabControl1 As CustomTabControl
    Friend WithEvents Input As TabPage
    Friend WithEvents Rb_Summary As RadioButton
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents Rb_Group_wise As RadioButton
    Friend WithEvents Rb_Rate_wise As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Label4 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Btn_QuickTip As Button

    ''' <summary>
    ''' Runs once when the form loads, so the date pickers start on a default range that the user
    ''' can then change.
    ''' </summary>
    Private Sub Frm_GSTRates1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The global flag picks which of two quick-tip keys the rest of the program reads from
        ' GlobalVariable1.QuickTip.
        If GlobalVariable1.GSTCAAT_SelectState = True Then
            GlobalVariable1.QuickTip = "GST Rates"
        Else
            GlobalVariable1.QuickTip = "TCAAT_GSTRates"
        End If
        Dim actualStartDate As DateTime
        Dim actualEndDate As DateTime

        ' Any exception is swallowed, so the pickers keep whatever values they already had.
        Try
            Dim FY As Integer

            ' FY is the calendar year in which the range's March falls. In May of year Y, FY is Y,
            ' giving 1 April Y-1 to 31 March Y. In August of year Y, FY is Y+1, giving 1 April Y
            ' to 31 March Y+1.
            If Date.Today.Month < 7 Then
                FY = Date.Today.Year
            Else
                FY = Date.Today.Year + 1
            End If

            actualStartDate = New DateTime(FY - 1, 4, 1)
            actualEndDate = New DateTime(FY, 3, 31)

            Me.Dtp_StartDate.Value = actualStartDate
            Me.Dtp_EndDate.Value = actualEndDate
        Catch ex As Exception
        End Try
    End Sub

End Class
