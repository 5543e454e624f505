' Handles the form's period options: loading sets the quick tip and fetches the active financial
' year start and end, and the two radio buttons hide or show the custom period group.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Management
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Imports WINCER_GRD
Imports Newtonsoft.Json
Imports Mixpanel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub Frm_LedgerScrutiny_3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Ledger Scrutiny 3"
        GettingActiveFinYearStart()
        GettingActiveFinYearEnd()
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' Only a newly checked button acts here, so when this button is cleared the group's
        ' visibility is left to whichever handler sees Checked become True.
        If Rb_TallyGateway.Checked = True Then
            Grp_Custom_Ext.Visible = False
        Else

        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' The year start and end are fetched again each time Custom is chosen, not only at
            ' load.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_Custom_Ext.Visible = True
        Else

        End If
    End Sub
End Class
