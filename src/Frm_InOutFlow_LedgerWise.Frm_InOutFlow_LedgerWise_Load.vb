' Prepares a ledger-wise inflow/outflow form: on load it switches off the host application's
' screen updating and alerts, sets DB_PriGrp_Status to "False", fetches the active financial
' year's start and end, and fills the cost category list. When the user has the AllGSTTrans_User
' flag, it also pre-selects the "containing" filter with the text "GST", loads the matching
' ledgers and ticks select-all. The Cancel button closes the form and switches screen updating and
' alerts back on.
Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    Friend WithEvents Rb_Containing As System.Windows.Forms.RadioButton
    Friend WithEvents Ext_StrDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Ext_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Txt_Containing As System.Windows.Forms.TextBox
    Friend WithEvents Chk_Con_SelectAll As System.Windows.Forms.CheckBox

    Private Sub Frm_InOutFlow_LedgerWise_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        GlobalVariable1.DB_PriGrp_Status = "False"
        ' Each step has its own empty Catch, so a failure in one is ignored and the later steps
        ' still run.
        Try
            Call GettingActiveFinYearStart()
        Catch ex As Exception
        End Try
        Try
            Call GettingActiveFinYearEnd()
        Catch ex As Exception
        End Try
        Try
            If GlobalVariable1.AllGSTTrans_User = True Then
                ' The stored period is copied into the date pickers only when the custom flag is
                ' also set.
                If GlobalVariable1.AllGSTTrans_Custom = True Then
                    Ext_StrDate.Text = GlobalVariable1.StartPeriod
                    Ext_EndDate.Text = GlobalVariable1.EndPeriod
                End If

                ' The radio button and search text are set before LoadContainsLedger runs, and
                ' select-all is ticked only after it returns.
                Rb_Containing.Checked = True
                Txt_Containing.Text = "GST"
                LoadContainsLedger()
                Chk_Con_SelectAll.Checked = True
            End If
        Catch ex As Exception
        End Try
        ' The cost categories have their own Try, so an exception in the GST preset does not skip
        ' loading them.
        Try
            Call ListOfCostCategory()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The host application's settings are restored after Close, reversing the two set at the
        ' start of the load handler.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
