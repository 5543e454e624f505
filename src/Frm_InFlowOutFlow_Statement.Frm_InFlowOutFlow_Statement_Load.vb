' Sets up a filter form inside an Excel add-in. Loading it turns off Excel screen updating and
' alerts, reads the active financial year's start and end, and, when the GST flag is set,
' preselects all ledgers containing "GST". Cancel closes the form and turns screen updating and
' alerts back on.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCER_GRD
Imports WINCER_Tab
Imports WINCER_PF
Imports Newtonsoft.Json.Linq


Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form


    Private Sub Frm_InFlowOutFlow_Statement_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' These stay off until cmdCancel_Click turns them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False 'False For Access Excel Runtime Error 
        Globals.ThisAddIn.Application.DisplayAlerts = False
        DB_PriGrp_Status = "False"
        Try
            Call GettingActiveFinYearStart()
        Catch ex As Exception

        End Try

        ' Each lookup has its own Try, so a failed start lookup still lets the end lookup run;
        ' errors are silently ignored.
        Try
            Call GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try
        Try
            If AllGSTTrans_User = True Then
                If (AllGSTTrans_Custom = True) Then
                    ' The custom period dates are applied only when both GST flags are True.
                    Ext_StrDate.Text = StartPeriod
                    Ext_EndDate.Text = EndPeriod
                End If
                Rb_Containing.Checked = True
                Txt_Containing.Text = "GST"
                ' This runs after the filter text is set to "GST" and before the select-all box is
                ' checked.
                LoadContainsLedger()
                Chk_Con_SelectAll.Checked = True
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
