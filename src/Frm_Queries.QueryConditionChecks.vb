' Handles the query form's condition checkboxes, switching between two modes chosen by the
' Rb_Default and Rb_Display_Flds radio buttons. In default mode the select-all boxes are visible,
' and ticking a condition box does nothing in these handlers. In display-fields mode the
' select-all boxes are hidden, and every change to a condition box first writes a key string into
' the shared TCAAT_DisplayFlds and then opens Frm_DisplayFields_Queries modally. Because the key
' is written before the dialog is built, the variable already names the toggled condition when
' that dialog is constructed and shown.
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Runtime.Remoting
Imports Microsoft.Win32.TaskScheduler
Partial Public Class Frm_Queries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies this box's state onto the two Q4 CC boxes. WinForms raises CheckedChanged only when
    ''' the value actually changes, so if CCY is already ticked, ticking this box fires only CCN's
    ''' handler. In display-fields mode, each such change would open a fields dialog, one after the
    ''' other.
    ''' </summary>
    Private Sub Chk_Q7_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q7_SelectAll.CheckedChanged
        If Chk_Q7_SelectAll.Checked = True Then
            Chk_Q4_CCY.Checked = True
            Chk_Q4_CCN.Checked = True
        Else
            Chk_Q4_CCY.Checked = False
            Chk_Q4_CCN.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Uses ShowDialog, so the call blocks until the tip form closes. A form shown modally is not
    ''' disposed when it closes, which is why Dispose is called explicitly afterwards.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_QuickTip.Click
        Dim Frm_TCAAT_TipOfDay As New Frm_TCAAT_TipOftheDay
        Frm_TCAAT_TipOfDay.ShowDialog()
        Frm_TCAAT_TipOfDay.Dispose()
    End Sub


    ''' <summary>
    ''' Fires when this radio is checked and when it is unchecked. The branch taken therefore
    ''' depends on which radio is checked at that moment, not on the event itself. If neither radio
    ''' is checked, visibility is left unchanged.
    ''' </summary>
    Private Sub Rb_Display_Flds_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Display_Flds.CheckedChanged
        If Rb_Display_Flds.Checked = True Then
            Chk_Q1_SelectAll.Visible = False
            Chk_Q3_SelectAll.Visible = False
            Chk_Q4_SelectAll.Visible = False
            Chk_Q7_SelectAll.Visible = False
            Chk_Q6_SelectAll.Visible = False
            Chk_SelectAll.Visible = False
        ElseIf Rb_Default.Checked = True Then
            Chk_Q1_SelectAll.Visible = True
            Chk_Q3_SelectAll.Visible = True
            Chk_Q4_SelectAll.Visible = True
            Chk_Q7_SelectAll.Visible = True
            Chk_Q6_SelectAll.Visible = True
            Chk_SelectAll.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the display-fields handler with the branches swapped. Either handler leaves the
    ''' six select-all boxes visible exactly when Default is checked and hidden exactly when Display
    ''' is checked, whichever event runs.
    ''' </summary>
    Private Sub Rb_Default_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Default.CheckedChanged
        If Rb_Default.Checked = True Then
            Chk_Q1_SelectAll.Visible = True
            Chk_Q3_SelectAll.Visible = True
            Chk_Q4_SelectAll.Visible = True
            Chk_Q7_SelectAll.Visible = True
            Chk_Q6_SelectAll.Visible = True
            Chk_SelectAll.Visible = True
        ElseIf Rb_Display_Flds.Checked = True Then
            Chk_Q1_SelectAll.Visible = False
            Chk_Q3_SelectAll.Visible = False
            Chk_Q4_SelectAll.Visible = False
            Chk_Q7_SelectAll.Visible = False
            Chk_Q6_SelectAll.Visible = False
            Chk_SelectAll.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' The empty Default branch is intentional: in default mode a tick only records the selection
    ''' on the box itself. CheckedChanged fires on unticking as well as ticking, so in
    ''' display-fields mode clearing the box also opens the dialog.
    ''' </summary>
    Private Sub Chk_Q1_OBACB0_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q1_OBACB0.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            ' Each condition handler writes its own distinct key. Changing a key string changes
            ' what the shared variable holds when the dialog opens.
            TCAAT_DisplayFlds = "Queries_OPAndCB=0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            ' Opened with ShowDialog, so the user must close it before working with the form
            ' again.
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    Private Sub Chk_Q1_OBOCB0_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q1_OBOCB0.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_OPOrCB=0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as the Q1 handlers. Note that the key written here, Queries_OP=CB, does not
    ''' follow the pattern of this control's name.
    ''' </summary>
    Private Sub Chk_Q2_OBAWCBG0_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q2_OBAWCBG0.CheckedChanged
        If Rb_Default.Checked = True Then

        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_OP=CB"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Key for the case where both balances are greater than zero, as opposed to the Or variant in
    ''' the next handler.
    ''' </summary>
    Private Sub Chk_Q2_OBACBG0_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q2_OBACBG0.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_OP>0AndCB>0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    Private Sub Chk_Q2_OBOCBG0_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q2_OBOCBG0.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_OP>0OrCB>0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The Q3 handlers map the credit-limit, overdue and account-value boxes to their own keys,
    ''' using the same write-then-show order.
    ''' </summary>
    Private Sub Chk_Q3_CLG0_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q3_CLG0.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_CrLimit>0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    Private Sub Chk_Q3_OBG0_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q3_OBG0.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_OverDue>0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    Private Sub Chk_Q3_OAVG0_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q3_OAVG0.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_AnAccVal>0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The bill-wise Yes and No boxes are separate controls with separate keys. Ticking both raises
    ''' two events and opens two dialogs in turn.
    ''' </summary>
    Private Sub Chk_Q4_BWY_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q4_BWY.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_BillWiseYes"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    Private Sub Chk_Q4_BWN_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q4_BWN.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_BillWiseNo"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Like the other handlers, this one does nothing in default mode and opens the dialog on any
    ''' state change in display-fields mode.
    ''' </summary>
    Private Sub Chk_BillCreditPeriod_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_BillCreditPeriod.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_BillCrPeriod"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    Private Sub Chk_RelationType_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_RelationType.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_RelationType"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Only a Yes key exists for related parties among these handlers; no No counterpart is wired
    ''' here.
    ''' </summary>
    Private Sub Chk_Q4_RPY_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q4_RPY.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_RelatedPartyYes"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' This box and Chk_Q4_CCN are also set by Chk_Q7_SelectAll, so they can be reached
    ''' programmatically as well as by a click.
    ''' </summary>
    Private Sub Chk_Q4_CCY_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q4_CCY.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_CCYes"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    Private Sub Chk_Q4_CCN_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q4_CCN.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_CCNo"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The Debtors=0 and Debtor&lt;&gt;0 keys differ in singular and plural form. Whatever reads
    ''' TCAAT_DisplayFlds sees them exactly as written here.
    ''' </summary>
    Private Sub Chk_SunDr_Eql_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SunDr_Eql.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_Debtors=0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    Private Sub Chk_SunDr_NotEql_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SunDr_NotEql.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_Debtor<>0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Key for the name-and-PAN condition, written before the dialog is shown, as in the other
    ''' handlers.
    ''' </summary>
    Private Sub Chk_Q5_NPan_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q5_NPan.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_NamePAN"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The creditor handlers mirror the debtor pair with their own equal-to-zero and
    ''' not-equal-to-zero keys.
    ''' </summary>
    Private Sub Chk_SunCr_Eql_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SunCr_Eql.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_Creditor=0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    Private Sub Chk_SunCr_NotEql_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SunCr_NotEql.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_Creditor<>0"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Last handler in the set, following the same write-key, construct and ShowDialog sequence as
    ''' the others.
    ''' </summary>
    Private Sub Chk_Q5_UnusedLed_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q5_UnusedLed.CheckedChanged
        If Rb_Default.Checked = True Then
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Queries_UnusedLedger"
            Dim Frm_DisplayFields As New Frm_DisplayFields_Queries
            Frm_DisplayFields.ShowDialog()
        End If
    End Sub

End Class
