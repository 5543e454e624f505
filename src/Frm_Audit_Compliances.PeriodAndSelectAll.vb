' Handles the period choice, the bulk selection of report checkboxes, the year entry and the help
' button for the compliance audit form. Choosing the custom option calls GettingActiveFinYearStart
' and then shows GroupBox2. Choosing the gateway option hides GroupBox2. The year box accepts only
' digit keystrokes, and its range is checked when focus leaves it. The select-all box copies its
' own state onto eighteen report checkboxes.
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

#Region "Code Created On 14th May 2019"

#Region "Radio Button Change Events : 14th May 2019"

    ''' <summary>
    ''' CheckedChanged also fires on the button being cleared, so only the checked case acts.
    ''' </summary>
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        '14th May 2019
        If Rb_TallyGateway.Checked = True Then
            GroupBox2.Visible = False  '14th May 2019
        End If
    End Sub


    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        '14th May 2019
        If Rb_Custom.Checked = True Then
            '16th Sep 2022
            GettingActiveFinYearStart()
            GroupBox2.Visible = True '14th May 2019
        End If
    End Sub

#End Region

#Region "Chk_SelectAll Changes Events : 14th May 2019"

    ''' <summary>
    ''' Handles Click, not CheckedChanged, so it runs only on a click and never when Checked is set
    ''' in code.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        '14th May 2019
        If Chk_SelectAll.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYear.Checked = True
            Chk_GSTLiabilityDuringYear.Checked = True
            Chk_CustomerWithoutGSTNo.Checked = True
            Chk_SellerWithoutGSTNo.Checked = True
            Chk_ExpenseVchWithGST.Checked = True
            Chk_ExpenseVchWithoutGST.Checked = True
            Chk_IncomeVchwithGST.Checked = True
            Chk_IncomeVchwithoutGST.Checked = True
            Chk_ExpenseVchwithTDS.Checked = True
            Chk_ExpenseVchwithoutTDS.Checked = True
            Chk_CusSupWithDupGSTNo.Checked = True
            Chk_TDSLiabilityDuringYear.Checked = True
            Chk_PrepaidExpenses_BillWise.Checked = True
            Chk_LS_NegativeLedgers.Checked = True
            Chk_NegativeStock.Checked = True
            Chk_NegativeBalanceInCashAcs.Checked = True
            Chk_ListOfRelationTypeTransactions.Checked = True
            Chk_TransInSuspenseAcs.Checked = True

        Else
            Chk_TransInDutiesTaxesAcsDuringYear.Checked = False
            Chk_GSTLiabilityDuringYear.Checked = False
            Chk_CustomerWithoutGSTNo.Checked = False
            Chk_SellerWithoutGSTNo.Checked = False
            Chk_ExpenseVchWithGST.Checked = False
            Chk_ExpenseVchWithoutGST.Checked = False
            Chk_IncomeVchwithGST.Checked = False
            Chk_IncomeVchwithoutGST.Checked = False
            Chk_ExpenseVchwithTDS.Checked = False
            Chk_ExpenseVchwithoutTDS.Checked = False
            Chk_CusSupWithDupGSTNo.Checked = False
            Chk_TDSLiabilityDuringYear.Checked = False
            Chk_PrepaidExpenses_BillWise.Checked = False
            Chk_LS_NegativeLedgers.Checked = False
            Chk_NegativeStock.Checked = False
            Chk_NegativeBalanceInCashAcs.Checked = False
            Chk_ListOfRelationTypeTransactions.Checked = False
            Chk_TransInSuspenseAcs.Checked = False
        End If
    End Sub

#End Region

#Region "For Textbox Txt_YearBegin KeyPress, Leave : 14th May 2019"

    Private Sub Txt_YearBegin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_YearBegin.KeyPress
        '14th May 2019
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Txt_YearBegin_Leave(sender As Object, e As EventArgs) Handles Txt_YearBegin.Leave
        '14th May 2019
        If Not IsNumeric(Txt_YearBegin.Text) Then
            Exit Sub
        End If
        ' The text is converted to a number implicitly. For example, "2100" and "1900" are both
        ' rejected and blanked, while "2024" clears the error. In effect, 1901 to 2099 pass.
        If Txt_YearBegin.Text >= 2100 Then
            ErrorProvider1.SetError(Txt_YearBegin, "Please enter a value less then 2100")
            Txt_YearBegin.Text = ""
        ElseIf Txt_YearBegin.Text <= 1900 Then
            ErrorProvider1.SetError(Txt_YearBegin, "Please enter a value greater then 1900")
            Txt_YearBegin.Text = ""
        ElseIf Txt_YearBegin.Text <= 2100 And Txt_YearBegin.Text >= 1900 Then
            ErrorProvider1.Clear()
        End If
    End Sub

#End Region

#Region " Button Help _Click"
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' Opens the Compliances.html topic from the help file named in TCAAT_gReHelpFile. Any
            ' failure is swallowed, so the form carries on.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Compliances.html")
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
#End Region
#End Region

End Class
