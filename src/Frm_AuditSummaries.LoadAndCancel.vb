' Sets up the summaries form when it loads and closes it on cancel. On load, both pairs of
' start/end date pickers are set to an April–March financial year. The active financial year start
' and end are then fetched, each in its own Try, so a failure in one still lets the other run.
' Next, the Excel version string is read from the registry into msoffice. Cancel closes the form
' and then turns screen updating and alerts back on in the Excel add-in's host application.
Imports System.Data.OleDb
Imports WINCER_GRD
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Extra designer controls for this partial class; WithEvents lets Handles clauses elsewhere in
    ''' the class bind to their events.
    ''' </summary>
    Friend WithEvents Chk_PercRev_Charts As CheckBox
    Friend WithEvents Chk_PercRevSparkline As CheckBox
    Friend WithEvents Chlb_EM_RevLedgers As CheckedListBox
    Friend WithEvents Chk_CashBankTrans_Ledgers As CheckBox
    Friend WithEvents Chk_BankTrans_Ledgers As CheckBox
    Friend WithEvents Chk_CashTrans_Ledgers As CheckBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Chk_ListOfLedgers As CheckedListBox
    Friend WithEvents RTxt_XML As RichTextBox
    Friend WithEvents Dgv_ResultsWithLedgers As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn96 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn97 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn104 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn105 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn106 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn107 As DataGridViewTextBoxColumn
    Friend WithEvents Chk_LS_PurchaseRegistersLedgers As CheckBox
    Friend WithEvents Chk_LS_SalesRegistersLedgers As CheckBox
    Friend WithEvents Chk_OBCB As CheckBox
    Friend WithEvents Chlb_SelectedLedgers_Sales As CheckedListBox
    Friend WithEvents Chlb_SelectedLedgers_Purchase As CheckedListBox
    Friend WithEvents Chk_JournalRegisterColumnar As CheckBox
    Friend WithEvents DGV_JournalColumnar As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn108 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn109 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn110 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn111 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn112 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn113 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn114 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn115 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn116 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn117 As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Form Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Frm_AuditSummaries_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set before the Try so the quick tip is set even if the date setup fails.
        GlobalVariable1.QuickTip = "Summarise"
        Try
            Dim EndYear As Integer
            ' Months January to June count as the end of a financial year that closes this March,
            ' and later months as the start of one that closes next March.
            If DateTime.Today.Month < 7 Then
                EndYear = DateTime.Today.Year
            Else
                EndYear = DateTime.Today.Year + 1
            End If
            ' Example: run in May, EndYear is this year, so the range is 1 April of last year to
            ' 31 March of this year; run in August, it is 1 April of this year to 31 March of next
            ' year.
            Dim FinYearStartDate As Date = New DateTime(EndYear - 1, 4, 1)
            Dim FinYearEndDate As Date = New DateTime(EndYear, 3, 31)
            Dtp_StartDate.Value = FinYearStartDate
            Dtp_EndDate.Value = FinYearEndDate
            ' The second pair of pickers gets the same default range as the first.
            Dtp_StartDate1.Value = FinYearStartDate
            Dtp_EndDate1.Value = FinYearEndDate
            Try
                GettingActiveFinYearStart()
            Catch ex As Exception
            End Try
            Try
                GettingActiveFinYearEnd()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            ' OpenSubKey returns Nothing when the key is missing, so the next call throws and
            ' msoffice stays Nothing.
            Using parentKey As RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application")
                Using key As RegistryKey = parentKey.OpenSubKey("CurVer")
                    ' GetValue("") reads the key's default value; if it is Nothing, ToString
                    ' throws and the outer Catch leaves msoffice unchanged.
                    msoffice = key.GetValue("").ToString()
                    key.Close()
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' These run after Close on the add-in's shared Application, restoring Excel's screen
        ' redraw and alert dialogs.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
