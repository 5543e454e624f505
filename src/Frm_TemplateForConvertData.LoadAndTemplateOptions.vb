' Windows Forms partial class that wires the template-options dialog: closing it turns the host
' application's alerts and screen updating back on, the help and tip buttons open help or a modal
' tip form, and loading sets the QuickTip text and hides the salaries and map-data choices when
' e2TPro_Click is "Yes". The radio-button handlers react to both checking and unchecking, showing
' or hiding GroupBox2 and re-docking its inner groups so that only the sales/purchase group fills
' the space for returns.
Partial Public Class Frm_TemplateForConvertData
    Inherits System.Windows.Forms.Form

    Private Sub Btn_Close_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click
        ' Both settings are set back to True before closing, so the host application shows alerts
        ' and redraws again once the dialog is gone.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        ' Any exception from opening the help topic is caught and dropped, so the dialog stays
        ' open and usable.
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ST_DataConversion.html")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim FRM As New Frm_TCAAT_TipOftheDay
        FRM.ShowDialog()
    End Sub

    Private Sub Frm_TemplateForConvertData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Sample Templates --> Data Conversion"
        ' The match is exact and case-sensitive, so only the string "Yes" hides the two options.
        If e2TPro_Click = "Yes" Then
            rb_Salaries.Checked = False
            rb_Salaries.Visible = False
            rb_MapData.Checked = False
            rb_MapData.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' GroupBox5 stays visible in both branches; only the captions and the sales/purchase options'
    ''' visibility depend on the check state.
    ''' </summary>
    Private Sub rb_SingleRateCol_CheckedChanged(sender As Object, e As EventArgs) Handles rb_SingleRateCol.CheckedChanged
        If rb_SingleRateCol.Checked = True Then
            GroupBox5.Visible = True
            rb_MultiRows.Text = "Single Rate with Header as Ledger Name"
            Rb_MultiCols.Text = "Single Rate with Column as Ledger Name"
            RB_Sales_Purchase.Visible = True
            RB_Sales_Return.Visible = True
        Else
            GroupBox5.Visible = True
            rb_MultiRows.Text = "Multiple GST rates in Multiple rows"
            Rb_MultiCols.Text = "Multiple GST rates in Multiple columns"
            RB_Sales_Purchase.Visible = False
            RB_Sales_Return.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' This also fires on unchecking, which hides GroupBox2 again.
    ''' </summary>
    Private Sub rb_SalesReturns_CheckedChanged(sender As Object, e As EventArgs) Handles rb_SalesReturns.CheckedChanged
        If rb_SalesReturns.Checked = True Then
            GroupBox2.Visible = True

            Grp_Bank.Visible = False
            Grp_Bank.Dock = DockStyle.None
            grp_RctPymt.Visible = False
            grp_RctPymt.Dock = DockStyle.None
            grp_salesPurchase.Visible = True
            ' Hidden groups are set to DockStyle.None so that only this group fills GroupBox2.
            grp_salesPurchase.Dock = DockStyle.Fill
            grp_Services.Visible = False
            grp_Services.Dock = DockStyle.None
            ' For sales returns only the sales-return variant stays selectable.
            RB_Sales_Purchase.Enabled = False
            RB_Sales_Return.Enabled = True
        Else
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub rb_Purchase_Returns_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Purchase_Returns.CheckedChanged
        If rb_Purchase_Returns.Checked = True Then
            GroupBox2.Visible = True

            Grp_Bank.Visible = False
            Grp_Bank.Dock = DockStyle.None
            grp_RctPymt.Visible = False
            grp_RctPymt.Dock = DockStyle.None
            grp_salesPurchase.Visible = True
            grp_salesPurchase.Dock = DockStyle.Fill
            grp_Services.Visible = False
            grp_Services.Dock = DockStyle.None
            RB_Sales_Purchase.Enabled = False
            ' Unlike sales returns, purchase returns disable both variants.
            RB_Sales_Return.Enabled = False
        Else
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub Rb_DeliveryNote_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DeliveryNote.CheckedChanged
        ' These four note types only hide GroupBox2 and leave the docking set by an earlier choice
        ' as it was.
        If Rb_DeliveryNote.Checked = True Then
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub Rb_ReceiptNote_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_ReceiptNote.CheckedChanged
        If Rb_ReceiptNote.Checked = True Then
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub Rb_DebitNote_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DebitNote.CheckedChanged
        If Rb_DebitNote.Checked = True Then
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub Rb_CreditNote_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_CreditNote.CheckedChanged
        If Rb_CreditNote.Checked = True Then
            GroupBox2.Visible = False
        End If
    End Sub
End Class
