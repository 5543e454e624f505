' Handles opening and cancelling of the audit exceptions form. On load it writes a tag to shared
' global state and then runs the financial-year start and end routines, in that order. Cancel
' closes the form and switches the host Office application's screen updating and alerts back on.
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid columns declared with WithEvents so that handlers elsewhere in the class can attach to
    ''' them.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn34 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As DataGridViewTextBoxColumn
    Friend WithEvents CorrLedgerName As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn94 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn95 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn96 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn97 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn101 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn104 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn105 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn106 As DataGridViewTextBoxColumn
    Friend WithEvents Label3 As Label

    Private Sub Frm_Audit_Exceptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The value stays in shared state after the form closes, because nothing here resets it.
        GlobalVariable1.QuickTip = "Exceptions"
        ' Runs on every load, before the end-of-year call.
        GettingActiveFinYearStart()
        GettingActiveFinYearEnd()

    End Sub
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' These lines still execute after Close, because Close does not leave the handler.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
