' Adapts one options dialog to two modes chosen by the shared TypeOfTemplates value, "Masters" or
' "Vouchers", which must be set before the form loads because the Load handler relabels the task
' radio buttons and sets QuickTip from it. The remaining handlers keep the option groups
' consistent with each other. Checking attendance or any of the ledger and stock-item tasks clears
' rb_Accounting and disables the function and module groups. Checking the import radio button
' enables them again.
Partial Public Class Frm_SelectIntegrated
    Inherits System.Windows.Forms.Form

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the help topic for the current template type from the file named in TCAAT_gReHelpFile.
    ''' Any other type value opens nothing, and any exception raised while showing help is caught
    ''' and discarded.
    ''' </summary>
    Private Sub btn_Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Help.Click

        Try
            If TypeOfTemplates = "Masters" Then
                System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ST_Masters.html")
            ElseIf TypeOfTemplates = "Vouchers" Then
                System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ST_Vouchers.html")
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Attendance excludes the other functions, so checking it clears both function radio buttons
    ''' and the bill-wise and cost-centre options, then locks both groups. Unchecking it restores
    ''' accounting as the selection and re-enables the groups, but the bill-wise and cost-centre
    ''' boxes stay cleared.
    ''' </summary>
    Private Sub chk_Attendance_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Attendance.CheckedChanged
        If chk_Attendance.Checked = True Then
            rb_Accounting.Checked = False
            rb_Inventories.Checked = False
            chk_BillWise.Checked = False
            chk_CostCentres.Checked = False

            Grp_Function.Enabled = False
            Grp_Modules.Enabled = False

        Else
            rb_Accounting.Checked = True
            Grp_Function.Enabled = True
            Grp_Modules.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Unchecking Import, for example by choosing Update, disables controls according to the mode.
    ''' For Masters only the bill-wise option is disabled, and for Vouchers the four option groups
    ''' are. Checking Import re-enables all of them.
    ''' </summary>
    Private Sub rb_Import_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Import.CheckedChanged
        If rb_Import.Checked = True Then
            chk_BillWise.Enabled = True
            Grp_Function.Enabled = True
            Grp_Modules.Enabled = True
            Grp_AdditionlModules.Enabled = True
            grp_Templates.Enabled = True
        Else
            If TypeOfTemplates = "Masters" Then
                chk_BillWise.Enabled = False
            ElseIf TypeOfTemplates = "Vouchers" Then

                Grp_Function.Enabled = False
                Grp_Modules.Enabled = False
                Grp_AdditionlModules.Enabled = False
                grp_Templates.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' For Vouchers the two task buttons become "Specific" and "All (Mand. Fields)", and rb_Update
    ''' is made visible. For Masters they become "Import" and "Alter". When e2TPro_Click is "Yes",
    ''' the additional-modules group is hidden in either mode.
    ''' </summary>
    Private Sub Frm_SelectIntegrated_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        If TypeOfTemplates = "Vouchers" Then
            GroupBox5.Text = "Select Template :"
            rb_Import.Text = "Specific"
            rb_Update.Text = "All (Mand. Fields)"
            rb_Update.Visible = True
            QuickTip = "Sample Templates --> Vouchers"

            If e2TPro_Click = "Yes" Then
                Grp_AdditionlModules.Visible = False
                QuickTip = "Sample Templates --> Vouchers"
            End If
        ElseIf TypeOfTemplates = "Masters" Then
            GroupBox5.Text = "Select Task :"
            rb_Import.Text = "Import"
            rb_Update.Text = "Alter"
            QuickTip = "Sample Templates --> Masters"

            If e2TPro_Click = "Yes" Then
                Grp_AdditionlModules.Visible = False
                QuickTip = "Sample Templates --> Masters"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the tip dialog modally, and the Using block disposes it once it closes.
    ''' </summary>
    Private Sub btn_QuickTip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_QuickTip.Click
        Using frm As New Frm_TCAAT_TipOftheDay
            frm.ShowDialog()
        End Using
    End Sub


    ''' <summary>
    ''' Selecting this task clears rb_Accounting and disables three groups. Unchecking it does
    ''' nothing, so the groups stay disabled until another handler, such as rb_Import's, enables
    ''' them again.
    ''' </summary>
    Private Sub Rb_DeleteLedgers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_DeleteLedgers.CheckedChanged
        If Rb_DeleteLedgers.Checked = True Then
            rb_Accounting.Checked = False
            Grp_Function.Enabled = False
            Grp_Modules.Enabled = False
            Grp_AdditionlModules.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same lockout as the delete-ledgers option for this task.
    ''' </summary>
    Private Sub Rb_ParentsOfLedgers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_ParentsOfLedgers.CheckedChanged
        If Rb_ParentsOfLedgers.Checked = True Then
            rb_Accounting.Checked = False
            Grp_Function.Enabled = False
            Grp_Modules.Enabled = False
            Grp_AdditionlModules.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same lockout for deleting stock items.
    ''' </summary>
    Private Sub Rb_DeleteStockItems_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_DeleteStockItems.CheckedChanged
        If Rb_DeleteStockItems.Checked = True Then
            rb_Accounting.Checked = False
            Grp_Function.Enabled = False
            Grp_Modules.Enabled = False
            Grp_AdditionlModules.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same lockout for this stock-group alteration task.
    ''' </summary>
    Private Sub Rb_AlterStockGrp4StockItems_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_AlterStockGrp4StockItems.CheckedChanged
        If Rb_AlterStockGrp4StockItems.Checked = True Then
            rb_Accounting.Checked = False
            Grp_Function.Enabled = False
            Grp_Modules.Enabled = False
            Grp_AdditionlModules.Enabled = False
        End If
    End Sub

End Class
