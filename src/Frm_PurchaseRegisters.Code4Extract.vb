' Runs the purchase register extract into the active Excel workbook from this form's options. With
' Excel alerts and screen updating off, Code4Extract builds the vouchers sheet through
' Purchase_ExtractNewLogic, saves, runs each ticked report, then keeps or removes the vouchers
' sheet and restores Excel.
Imports System.Data.SqlClient
Imports System.Net.Mail

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

#Region "Extract"
    Private Sub Rb_TallyGateway_Ext_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway_Ext.CheckedChanged
        If Rb_TallyGateway_Ext.Checked = True Then
            Grp_Custom_Ext.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_Ext_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom_Ext.CheckedChanged
        If Rb_Custom_Ext.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_Custom_Ext.Visible = True
        End If
    End Sub
    Private Sub Code4Extract()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        GlobalVariable1.STartProgressBar()
        ' Each step has its own Try, so a failure ends the progress bar but the later steps still
        ' run.
        Try
            Purchase_ExtractNewLogic()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        Try
            ' The reports below query the workbook's file, so the vouchers sheet is saved first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            If Chk_PE_Group.Checked = True Then
                Extract_OnlyPurchase_Group()
            End If
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        Try
            If Chk_PE_Summary.Checked = True Then
                Extract_OnlyPurchase_Summary()
            End If
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        Try
            If Chk_PE_Details.Checked = True Then
                Extract_OnlyPurchase_Details()
            End If
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try

        ' The sheet named by Deleted_ShtName is kept only when the voucher option is ticked;
        ' otherwise it is deleted with alerts off, so Excel asks no confirmation.
        If Chk_PurchaseVoucher_Ext.Checked = True Then
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Select()
        Else
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Delete()
            Catch ex As Exception
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
            End Try
        End If
        ' The form closes before Excel's alerts and screen updating are switched back on.
        Me.Close()
        GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
#End Region
End Class
