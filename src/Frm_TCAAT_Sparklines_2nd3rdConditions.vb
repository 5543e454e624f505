''' <summary>
''' Collects the sparkline trendline options into the shared TCAAT_TL4* values, which the rest of
''' the program reads once this dialog closes. Load clears every one of these values to Nothing, so
''' closing with Cancel leaves them all Nothing. OK converts the radio buttons, combo boxes and
''' check box into fixed strings and then closes the form. The CheckedChanged handlers enable or
''' disable groups of controls to match the option that is chosen. TCAAT_TrendlineOptionStatus must
''' be set before the form loads.
''' </summary>
Public Class Frm_TCAAT_Sparklines_2nd3rdConditions


    ''' <summary>
    ''' Clearing the shared values first stops choices from an earlier run from carrying into this
    ''' one.
    ''' </summary>
    Private Sub Frm_TCAAT_Sparklines_2nd3rdConditions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TCAAT_TL4BaseColumn = Nothing
        TCAAT_TL4BaseColumnOrder = Nothing
        TCAAT_TL4Column = Nothing
        TCAAT_TL4ColumnOrder = Nothing
        TCAAT_TL4SelectConditions = Nothing
        TCAAT_TL4DrCrSameSheet = Nothing
        TCAAT_TL4Combine2InSingle = Nothing

        ' The option is unchecked before it is disabled, so it cannot stay selected while it
        ' cannot be changed.
        If TCAAT_TrendlineOptionStatus = "1stCondition" Then
            Rb_DebitFirstCreditSecond.Checked = False
            Rb_DebitFirstCreditSecond.Enabled = False
        Else
            Rb_DebitFirstCreditSecond.Enabled = True
        End If
        Cbo_TrendlineBasedOn.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Each setting has its own Try. If one step throws, for example because a combo has no
    ''' selected item, only that value stays Nothing and the remaining steps still run.
    ''' </summary>
    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        Try
            TCAAT_TL4BaseColumn = Cbo_TrendlineBasedOn.SelectedItem.ToString
        Catch ex As Exception

        End Try
        Try
            ' If neither order button is checked, the order keeps the Nothing it was given on
            ' load.
            If Rb_Ascending.Checked = True Then
                TCAAT_TL4BaseColumnOrder = "Ascending"
            ElseIf Rb_Descending.Checked = True Then
                TCAAT_TL4BaseColumnOrder = "Descending"
            End If
        Catch ex As Exception

        End Try
        ' The column is saved only when the Debit / Credit column option was chosen. Otherwise the
        ' value stays Nothing.
        Try
            ' The column is saved only when the Debit / Credit column option was chosen.
            ' Otherwise the value stays Nothing.
            If Rb_DebitOrCreditColumn.Checked = True Then
                TCAAT_TL4Column = Cbo_ColumnForTrendlines.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try
        Try
            If Rb_TL_Ascending.Checked = True Then
                TCAAT_TL4ColumnOrder = "Ascending"
            ElseIf Rb_TL_Descending.Checked = True Then
                TCAAT_TL4ColumnOrder = "Descending"
            End If
        Catch ex As Exception

        End Try
        ' The first checked button in this chain sets the value. If none is checked, the value
        ' stays Nothing.
        Try
            If Rb_DebitOrCreditColumn.Checked = True Then
                TCAAT_TL4SelectConditions = "DebitOrCreditColumn"
            ElseIf Rb_CombineDrCrInSingleColumn.Checked = True Then
                TCAAT_TL4SelectConditions = "DebitOrCreditInSingleColumn"
            ElseIf Rb_DebitCreditBalances_Separate.Checked = True Then
                TCAAT_TL4SelectConditions = "DebitAndCreditInSeperateSheet"
            ElseIf Rb_DebitFirstCreditSecond.Checked = True Then
                TCAAT_TL4SelectConditions = "DebitFirstCreditNext"
            End If
        Catch ex As Exception

        End Try
        Try
            ' Unlike the other settings, an unchecked box here stores an empty string rather than
            ' Nothing. After OK this value is "" rather than Nothing, which is not the case after
            ' Cancel.
            If Chk_DrCrInSameTransactions.Checked = True Then
                TCAAT_TL4DrCrSameSheet = "DebitAndCreditInSameTransactions"
            Else
                TCAAT_TL4DrCrSameSheet = ""
            End If

        Catch ex As Exception

        End Try
        ' This value is written whenever one of the two buttons is checked, even if the combine
        ' option itself was not chosen.
        Try
            If Rb_DrCr_DebitMinusCredit.Checked = True Then
                TCAAT_TL4Combine2InSingle = "DebitMinusCredit"
            ElseIf Rb_DrCr_CreditMinusDebit.Checked = True Then
                TCAAT_TL4Combine2InSingle = "CreditMinusDebit"
            End If
        Catch ex As Exception

        End Try
        Me.Close()

    End Sub

    ''' <summary>
    ''' Nothing is written here, so every shared value keeps the Nothing it was given on load.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Rb_DebitOrCreditColumn_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DebitOrCreditColumn.CheckedChanged
        If Rb_DebitOrCreditColumn.Checked Then
            Grp_Column4TrendLine.Enabled = True
            ' Choosing this option always resets the column choice to the first entry.
            Cbo_ColumnForTrendlines.SelectedIndex = 0
        Else
            Grp_Column4TrendLine.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Combining keeps the group enabled but locks the column combo, since no single column is
    ''' picked. Leaving this option disables the group again and unlocks the combo.
    ''' </summary>
    Private Sub Rb_CombineDrCrInSingleColumn_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_CombineDrCrInSingleColumn.CheckedChanged
        If Rb_CombineDrCrInSingleColumn.Checked Then
            Grp_Column4TrendLine.Enabled = True
            Cbo_ColumnForTrendlines.Enabled = False
        Else
            Grp_Column4TrendLine.Enabled = False
            Cbo_ColumnForTrendlines.Enabled = True
        End If
    End Sub

    Private Sub Rb_DebitCreditBalances_Separate_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DebitCreditBalances_Separate.CheckedChanged
        If Rb_DebitCreditBalances_Separate.Checked Then
            Grp_DebitCreditInSepSheet.Enabled = True
        Else
            Grp_DebitCreditInSepSheet.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handler and the separate-sheet handler both control the same group of controls.
    ''' </summary>
    Private Sub Rb_DebitFirstCreditSecond_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DebitFirstCreditSecond.CheckedChanged
        If Rb_DebitFirstCreditSecond.Checked Then
            Grp_DebitCreditInSepSheet.Enabled = True
        Else
            Grp_DebitCreditInSepSheet.Enabled = False
        End If
    End Sub

    Private Sub Chk_DrCrInSameTransactions_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_DrCrInSameTransactions.CheckedChanged
        If Chk_DrCrInSameTransactions.Checked Then
            Grp_DrCrInSame.Enabled = True
        Else
            Grp_DrCrInSame.Enabled = False
        End If
    End Sub
End Class
