' Keeps twenty-two checkboxes in step with a select-all box, and resets shared state in
' GlobalVariable1 when the form loads. A click on the select-all box pushes its checked state onto
' every listed box. Loading the form sets the quick-tip text and empties the shared display-field
' list.
Partial Public Class Frm_ExpenseLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Click fires after the box has toggled, so Checked already holds the new state; both branches
    ''' must name the same boxes, or a box would only turn on or only turn off.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        Try

            ' The True branch checks all twenty-two boxes, including Chk_AllExpenseLedgers; the
            ' Else branch clears the same boxes.
            If Chk_SelectAll.Checked = True Then
                Chk_OpEqual.Checked = True
                Chk_OpGreater.Checked = True
                Chk_OPGr0.Checked = True
                Chk_OPLT0.Checked = True
                Chk_ClEqual.Checked = True
                Chk_ClGreater.Checked = True
                Chk_CPGr0.Checked = True
                Chk_CPLT0.Checked = True
                Chk_TYB_Equal.Checked = True
                Chk_TYB_Greater.Checked = True
                Chk_QB_Equal.Checked = True
                Chk_QB_Greater.Checked = True
                Chk_BW_Yes.Checked = True
                Chk_BW_No.Checked = True
                Chk_BW_Both.Checked = True
                Chk_CC_Yes.Checked = True
                Chk_CC_No.Checked = True
                Chk_CC_Both.Checked = True
                Chk_TDS_Yes.Checked = True
                Chk_TDS_No.Checked = True
                Chk_TDS_Both.Checked = True
                Chk_AllExpenseLedgers.Checked = True
            Else
                Chk_OpEqual.Checked = False
                Chk_OpGreater.Checked = False
                Chk_OPGr0.Checked = False
                Chk_OPLT0.Checked = False
                Chk_ClEqual.Checked = False
                Chk_ClGreater.Checked = False
                Chk_CPGr0.Checked = False
                Chk_CPLT0.Checked = False
                Chk_TYB_Equal.Checked = False
                Chk_TYB_Greater.Checked = False
                Chk_QB_Equal.Checked = False
                Chk_QB_Greater.Checked = False
                Chk_BW_Yes.Checked = False
                Chk_BW_No.Checked = False
                Chk_BW_Both.Checked = False
                Chk_CC_Yes.Checked = False
                Chk_CC_No.Checked = False
                Chk_CC_Both.Checked = False
                Chk_TDS_Yes.Checked = False
                Chk_TDS_No.Checked = False
                Chk_TDS_Both.Checked = False
                Chk_AllExpenseLedgers.Checked = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on each Load, so entries TCAAT_DisplayFldList held from earlier use are gone once this
    ''' form opens.
    ''' </summary>
    Private Sub Frm_ExpenseLedgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "Expense Ledgers"

        GlobalVariable1.TCAAT_DisplayFldList.Clear()

    End Sub

End Class
