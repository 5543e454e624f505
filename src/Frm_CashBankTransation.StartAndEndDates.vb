' Three pairs of date pickers (plain, _BT and _CT) each gate one checkbox: the box is enabled only
' while both pickers of the pair exactly equal the period start and end typed in that pair's text
' boxes. The start and end handlers of a pair run the same test, so editing either picker
' re-evaluates the pair. Any other combination unchecks and disables the box.
Imports System.Data.OleDb 'importing ms access namespace
Imports System.Data.SqlClient
Imports WINCER_PF
Imports WINCER_PF.CashBankTransation

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    Private Sub Dtp_StartDate_ValueChanged(sender As Object, e As EventArgs) Handles Dtp_StartDate.ValueChanged

        Try

            ' VB's And evaluates both sides, so both texts are always converted. DateTime equality
            ' includes the time of day, so a picker holding a time won't match a date-only text,
            ' which converts to midnight.
            If Dtp_StartDate.Value = CDate(Txt_StartingPeriod.Text) And Dtp_EndDate.Value = CDate(Txt_EndingPeriod.Text) Then
                Chk_BBOBCB.Enabled = True
            Else
                ' Unchecking before disabling means a disabled box never stays checked.
                Chk_BBOBCB.Checked = False
                Chk_BBOBCB.Enabled = False

            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same test as the start handler, so order of edits doesn't matter.
    ''' </summary>
    Private Sub Dtp_EndDate_ValueChanged(sender As Object, e As EventArgs) Handles Dtp_EndDate.ValueChanged

        ' If a period text isn't a valid date, CDate throws and the box keeps its previous state.
        Try

            If Dtp_StartDate.Value = CDate(Txt_StartingPeriod.Text) And Dtp_EndDate.Value = CDate(Txt_EndingPeriod.Text) Then
                Chk_BBOBCB.Enabled = True
            Else
                Chk_BBOBCB.Checked = False
                Chk_BBOBCB.Enabled = False

            End If

        Catch ex As Exception
        End Try

    End Sub
    Private Sub Dtp_StartDate_BT_ValueChanged(sender As Object, e As EventArgs) Handles Dtp_StartDate_BT.ValueChanged

        Try

            ' The _BT pair uses its own period texts and checkbox, independent of the other pairs.
            If Dtp_StartDate_BT.Value = CDate(Txt_StartingPeriod_BT.Text) And Dtp_EndDate_BT.Value = CDate(Txt_EndingPeriod_BT.Text) Then
                Chk_OBCB_BT.Enabled = True
            Else
                Chk_OBCB_BT.Checked = False
                Chk_OBCB_BT.Enabled = False

            End If

        Catch ex As Exception
        End Try

    End Sub
    Private Sub Dtp_EndDate_BT_ValueChanged(sender As Object, e As EventArgs) Handles Dtp_EndDate_BT.ValueChanged

        Try

            If Dtp_StartDate_BT.Value = CDate(Txt_StartingPeriod_BT.Text) And Dtp_EndDate_BT.Value = CDate(Txt_EndingPeriod_BT.Text) Then
                Chk_OBCB_BT.Enabled = True
            Else
                Chk_OBCB_BT.Checked = False
                Chk_OBCB_BT.Enabled = False

            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub Dtp_StartDate_CT_ValueChanged(sender As Object, e As EventArgs) Handles Dtp_StartDate_CT.ValueChanged

        Try

            ' The _CT pair gates Chk_CBOBCB the same way.
            If Dtp_StartDate_CT.Value = CDate(Txt_StartingPeriod_CT.Text) And Dtp_EndDate_CT.Value = CDate(Txt_EndingPeriod_CT.Text) Then
                Chk_CBOBCB.Enabled = True
            Else
                Chk_CBOBCB.Checked = False
                Chk_CBOBCB.Enabled = False

            End If

        Catch ex As Exception
        End Try

    End Sub
    Private Sub Dtp_EndDate_CT_ValueChanged(sender As Object, e As EventArgs) Handles Dtp_EndDate_CT.ValueChanged

        Try

            ' Mirrors the _CT start handler exactly.
            If Dtp_StartDate_CT.Value = CDate(Txt_StartingPeriod_CT.Text) And Dtp_EndDate_CT.Value = CDate(Txt_EndingPeriod_CT.Text) Then
                Chk_CBOBCB.Enabled = True
            Else
                Chk_CBOBCB.Checked = False
                Chk_CBOBCB.Enabled = False

            End If

        Catch ex As Exception
        End Try

    End Sub
End Class
