' Event handlers for the sales-data form's buttons and option controls, which switch between fixed
' values and worksheet columns for the voucher date and type, relabel the form for sales,
' delivery-note or return entry, and open helper dialogs. Settings pass to other forms through
' GlobalVariable1. Return mode, additional-ledger status and the multiple-entry column choices are
' all written there around modal dialogs. Most handlers swallow their own exceptions, so a failing
' step leaves the form as it was. Only btn_Next reports errors, with a message box.
Imports System.Drawing
Imports Newtonsoft.Json
Imports System.Net.Http
Imports WINCER_GRD
Imports WINCER_PF

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reselects the sheet named by ActivesheetSheetName, ignoring any failure such as a missing
    ''' sheet. It then sets Excel's alerts and screen updating back to True before closing. The
    ''' outer catch still closes the form.
    ''' </summary>
    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Try
            Try
                Globals.ThisAddIn.Application.Worksheets(ActivesheetSheetName).Select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
        Catch ex As Exception
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Removing and then re-adding TabPage3 leaves it in the tab collection once, as the last page,
    ''' whether or not it was shown before. SelectTypes runs before the page is selected and the
    ''' fill button appears.
    ''' </summary>
    Private Sub btn_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Next.Click
        Try
            Try
                TabControl1.TabPages.Remove(TabPage3)
            Catch ex As Exception

            End Try
            Try
                TabControl1.TabPages.Add(TabPage3)
            Catch ex As Exception

            End Try
            SelectTypes()
            TabControl1.SelectedTab = TabPage3
            btn_FillData.Visible = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' CheckedChanged fires for the button being cleared as well as the one being set, so each
    ''' option handler acts only when its own button becomes checked.
    ''' </summary>
    Private Sub RB_Sales_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Sales.CheckedChanged
        Try
            If rb_Sales.Checked = True Then
                Me.Text = "Sales"
                Label46.Text = "Ref. No :"
                Label43.Text = "Ref. Date :"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Gives the reference labels delivery-note wording in place of the sales wording set by
    ''' RB_Sales_CheckedChanged.
    ''' </summary>
    Private Sub Rb_DeliveryNote_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DeliveryNote.CheckedChanged
        Try
            If Rb_DeliveryNote.Checked = True Then
                Me.Text = "Delivery Note"
                Label46.Text = "Del. No :"
                Label43.Text = "Del. Date :"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This form is hidden while a second Frm_SalesData opens modally in return mode. After that
    ''' dialog closes, Excel's window is reactivated, usage is recorded and this form closes. Any
    ''' mode other than "purchase" becomes "salesreturn".
    ''' </summary>
    Private Sub RB_SalesReturn_CheckedChanged(sender As Object, e As EventArgs) Handles RB_SalesReturn.CheckedChanged
        Try
            If RB_SalesReturn.Checked = True Then
                Me.Hide()
                ' The flag is set, and the log names are cleared, before the return form is
                ' built, so it opens in sales-return mode (purchase-return mode from purchases).
                GlobalVariable1.CheckReturnvalue = If(GlobalVariable1.CheckReturnvalue = "purchase", "purchasereturn", "salesreturn")
                GlobalVariable1.ActLogWorkbookName = ""
                GlobalVariable1.ActLogWorkSheetName = ""
                GlobalVariable1.ActLogFilePath = ""
                Dim frm_purchase_Data As New Frm_SalesData
                frm_purchase_Data.Text = "Sales Returns"
                frm_purchase_Data.Label31.Text = "GST Sales Return Amt : "
                frm_purchase_Data.Label7.Text = "Sales Returns : "
                frm_purchase_Data.Label74.Text = "Discount " & vbNewLine & "Reversed :"
                frm_purchase_Data.GroupBox3.Text = "Sales Returns Data"
                ' The return form starts with the active-sheet source chosen and GroupBox14
                ' hidden.
                frm_purchase_Data.rb_Activesheet.Checked = True
                frm_purchase_Data.GroupBox14.Visible = False
                frm_purchase_Data.ShowDialog()
                Try
                    AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
                Catch ex As Exception

                End Try
                GlobalFunctions.lanraVik_UpdateMostUsedFunctions("Purchases", String.Empty, "Convert2Vouchers")
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the date picker for one fixed date and hides the column combo.
    ''' RB_Date_ColumnName_CheckedChanged does the reverse.
    ''' </summary>
    Private Sub RB_Date_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Date.CheckedChanged
        Try
            If RB_Date.Checked = True Then
                DTP_Date_Column_Value.Visible = True
                cb_SelectDate.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows cb_SelectDate so the date comes from a sheet column, hiding the fixed-date picker.
    ''' </summary>
    Private Sub RB_Date_ColumnName_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Date_ColumnName.CheckedChanged
        Try
            If RB_Date_ColumnName.Checked = True Then
                DTP_Date_Column_Value.Visible = False
                cb_SelectDate.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With a fixed voucher type, the column combo is hidden and the type combo is shown and
    ''' prefilled.
    ''' </summary>
    Private Sub RB_VoucherType_CheckedChanged(sender As Object, e As EventArgs) Handles RB_VoucherType.CheckedChanged
        Try
            If RB_VoucherType.Checked = True Then
                cb_VchType.Visible = False
                Cbo_Conect2TallyVchType.Visible = True
                ' The form's own voucher type is the default when a fixed type is chosen instead
                ' of a column: Sales or Purchase, and a return's Credit Note or Debit Note.
                If GlobalVariable1.CheckReturnvalue = "purchase" Then
                    Cbo_Conect2TallyVchType.Text = "Purchase"
                ElseIf GlobalVariable1.CheckReturnvalue = "purchasereturn" Then
                    Cbo_Conect2TallyVchType.Text = "Debit Note"
                ElseIf GlobalVariable1.CheckReturnvalue = "salesreturn" Then
                    Cbo_Conect2TallyVchType.Text = "Credit Note"
                Else
                    Cbo_Conect2TallyVchType.Text = "Sales"
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reverses RB_VoucherType_CheckedChanged, taking the voucher type from the column chosen in
    ''' cb_VchType.
    ''' </summary>
    Private Sub RB_VoucherType_Column_CheckedChanged(sender As Object, e As EventArgs) Handles RB_VoucherType_Column.CheckedChanged
        Try
            If RB_VoucherType_Column.Checked = True Then
                cb_VchType.Visible = True
                Cbo_Conect2TallyVchType.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' StatusOfSalesPurchases is "Sales" only while the additional-ledgers dialog is open. It is
    ''' cleared afterwards on every path, including errors and unchecking.
    ''' </summary>
    Private Sub Chk_AdditionalLedgers_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AdditionalLedgers.CheckedChanged
        Try
            If Chk_AdditionalLedgers.Checked = True Then
                GlobalVariable1.StatusOfSalesPurchases = "Sales"
                Dim frm_Additional_ledgers As New Frm_AdditionalLedgers
                frm_Additional_ledgers.ShowDialog()
            End If
        Catch ex As Exception
            GlobalVariable1.StatusOfSalesPurchases = ""
        End Try
        GlobalVariable1.StatusOfSalesPurchases = ""
    End Sub
#Region "Add Debit Amount Into The Credit Card Account : 06-07-2023"
    ''' <summary>
    ''' cb_CCDebit is disabled while the box is checked and enabled again when it is cleared.
    ''' </summary>
    Private Sub Chk_Dr_Amt_as_CC_DR_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Dr_Amt_as_CC_DR.CheckedChanged
        Try
            If Chk_Dr_Amt_as_CC_DR.Checked = True Then
                cb_CCDebit.Enabled = False
            ElseIf Chk_Dr_Amt_as_CC_DR.Checked = False Then
                cb_CCDebit.Enabled = True
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub TableLayoutPanel7_Paint(sender As Object, e As PaintEventArgs) Handles TableLayoutPanel7.Paint

    End Sub

    ''' <summary>
    ''' A new Frm_SalesData opens modally first. This form's column and ledger selections are copied
    ''' into the SlPur_Mul globals only after that dialog closes.
    ''' </summary>
    Private Sub Btn_Mul_Next_Click(sender As Object, e As EventArgs) Handles Btn_Mul_Next.Click
        Dim FRM_GSTFillno As New Frm_SalesData
        FRM_GSTFillno.ShowDialog()

        ' A combo without a selection gives "".
        GlobalVariable1.SlPur_Mul_Date = Convert.ToString(cb_SelectDate.SelectedItem)
        GlobalVariable1.SlPur_Mul_VchNo = Convert.ToString(cb_VchNumber.SelectedItem)
        GlobalVariable1.SlPur_Mul_VchType = Convert.ToString(cb_VchType.SelectedItem)
        GlobalVariable1.SlPur_Mul_Lednme = Convert.ToString(cb_LedgerName.SelectedItem)
        GlobalVariable1.SlPur_Mul_SalesCol = Convert.ToString(cb_CrAmt.SelectedItem)
        GlobalVariable1.SlPur_Mul_IGST = Convert.ToString(cb_IGSTLedger.SelectedItem)
        GlobalVariable1.SlPur_Mul_CGST = Convert.ToString(cb_CGSTLedger.SelectedItem)
        GlobalVariable1.SlPur_Mul_SGST = Convert.ToString(cb_SGSTLedger.SelectedItem)
        GlobalVariable1.SlPur_Mul_Cess = Convert.ToString(cb_CessLedger.SelectedItem)

    End Sub

    ''' <summary>
    ''' Opens the multiple-statement selection dialog when the option becomes checked. Clearing the
    ''' option does nothing.
    ''' </summary>
    Private Sub Rb_Multiple_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Multiple.CheckedChanged
        If Rb_Multiple.Checked = True Then
            Dim frm_sheet As New Frm_SelectMultipleBankstatements
            frm_sheet.ShowDialog()
        Else
        End If

    End Sub
End Class
