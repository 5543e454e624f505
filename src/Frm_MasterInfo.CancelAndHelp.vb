' Holds part of the master-information form: the declarations for its option checkboxes and grids,
' and the handlers for its Cancel and Help buttons. Cancel closes the form and then hands the
' add-in's host application back its normal screen redrawing and alert prompts. Help opens a topic
' page inside the help file whose path is held in TCAAT_gReHelpFile.
Option Strict Off
Option Explicit On
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declaring these controls WithEvents lets any member of this partial class use a Handles
    ''' clause to bind to their events.
    ''' </summary>
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_NegativeCash As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_AddrBook_DebtorsCreditors As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ContactDetails As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_TDS As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_Bank As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_AllLedgerMasters As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_DuplicateGSTIN As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_DuplicatePAN As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_EmailId As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_VAT As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_GST As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_PAN As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_BillWise As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_Address As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LM_Accounts As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The display grid and the numbered text columns after it are only declared here; their order
    ''' and headers are not set in this file.
    ''' </summary>
    Friend WithEvents DGV_GI_Display As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn166 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn167 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn168 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn169 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn170 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn171 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn172 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn173 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn174 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn175 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn176 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn177 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn178 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn179 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn180 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn181 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Chk_IndexSheet1 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Closes the form before resetting the two host flags, and sets them to True whatever their
    ''' earlier values were. If they were left False, the host would not redraw its window and would
    ''' hide its confirmation prompts after the form is gone.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' The help file path is read fresh on every click, so a later change to
            ' TCAAT_gReHelpFile takes effect on the next click.
            Dim objFile As String = TCAAT_gReHelpFile
            Help.ShowHelp(Me, objFile, HelpNavigator.Topic, "MasterInfo.html")
        Catch ex As Exception

        End Try
    End Sub
End Class
