' A form that, on loading, empties the shared negative-ledger exception list and presets its start
' and end date pickers to an April-to-March year picked from today's month. The grid, tab page,
' labels and OK, Cancel and Help buttons are declared here as fields.
Imports WntCls1

Partial Public Class Frm_NegativeLedger
    Inherits System.Windows.Forms.Form
    Public NLYearStartYear As String = Nothing

    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents Dgv_Display As System.Windows.Forms.DataGridView
    Friend WithEvents Dtp_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_LedgerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Date As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_VchType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Quantity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Rate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn

    Private Sub Frm_NegativeLedger_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Cleared first, so no entries from an earlier use of the list remain when this form
        ' opens.
        GlobalVariable1.Ary_Exception_NegativeLedger.Clear()

        Try
            Dim CYear_End As Integer
            ' January to June count toward the year ending this March, and July onward toward the
            ' year ending next March. For example, 15 May 2024 gives 2024 and 10 Aug 2024 gives
            ' 2025.
            If Today.Month < 7 Then
                CYear_End = Today.Year
            Else
                CYear_End = Today.Year + 1
            End If
            ' With CYear_End 2024 this yields 1 Apr 2023 to 31 Mar 2024, so April to June still
            ' select the year that ended that March.
            Dim CSDt As Date = New DateTime(CYear_End - 1, 4, 1)
            Dim CEDt As Date = New DateTime(CYear_End, 3, 31)

            ' If either assignment throws, the empty Catch skips any remaining step and shows no
            ' error.
            Dtp_StartDate.Value = CSDt
            Dtp_EndDate.Value = CEDt
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

    End Sub

End Class
