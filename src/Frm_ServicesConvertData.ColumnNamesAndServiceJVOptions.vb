' Collects the header row of the active Excel worksheet and drives the option controls of a
' service journal conversion form. Paired radio buttons and a checkbox swap which input control is
' shown or enabled, so that a date, voucher type or cost-centre debit comes either from a fixed
' value or from a sheet column. The add button appends a party column and an amount column to two
' parallel shared lists and sets a flag string. Other handlers open modal dialogs for extra
' ledgers, a single-row layout or multiple statements, and every method except the last swallows
' exceptions silently.
Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    Private Sub Get_Current_File_ColumnNames()
        Try
            Dim Col_Cout, j As Object
            Dim Col_Name As String
            ' The list is replaced on each call, so headers from an earlier sheet do not carry
            ' over.
            CurrentSheet_Column_Names = New ArrayList


            ' Gives the last used column index: a used range starting at column 3 and spanning 4
            ' columns yields 3 + 4 - 1 = 6, so columns 1 to 6 are scanned.
            Col_Cout = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            For j = 1 To Col_Cout
                ' Blank header cells are skipped, so list positions need not match column numbers;
                ' with column 2 blank, column 3's header lands at index 1.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value Is Nothing Then

                Else
                    Col_Name = Nothing
                    ' If converting a cell value throws, the outer Catch ends the loop and keeps
                    ' the headers gathered so far.
                    Col_Name = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value
                    CurrentSheet_Column_Names.Add(Col_Name)
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub RB_Date_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Date.CheckedChanged
        Try

            ' Only the newly checked button acts; the unchecked partner's event fires too but
            ' changes nothing.
            If RB_Date.Checked Then
                DTP_Date_Column_Value.Visible = True
                cb_SelectJVDate.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub RB_Date_ColumnName_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Date_ColumnName.CheckedChanged
        Try
            If RB_Date_ColumnName.Checked Then
                DTP_Date_Column_Value.Visible = False
                cb_SelectJVDate.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub RB_VoucherType_CheckedChanged(sender As Object, e As EventArgs) Handles RB_VoucherType.CheckedChanged
        Try
            If RB_VoucherType.Checked Then
                cb_vchType.Visible = False
                Cbo_Conect2TallyVchType.Visible = True

                ' Choosing fixed mode resets the voucher type to "Journal", overwriting any
                ' earlier choice.
                Cbo_Conect2TallyVchType.Text = "Journal"
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub RB_VoucherType_Column_CheckedChanged(sender As Object, e As EventArgs) Handles RB_VoucherType_Column.CheckedChanged
        Try
            If RB_VoucherType_Column.Checked Then
                cb_vchType.Visible = True
                Cbo_Conect2TallyVchType.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Chk_Dr_Amt_as_CC_DR_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Dr_Amt_as_CC_DR.CheckedChanged
        Try
            If Chk_Dr_Amt_as_CC_DR.Checked Then
                cb_CCDebit.Enabled = False
            ElseIf Not Chk_Dr_Amt_as_CC_DR.Checked Then
                cb_CCDebit.Enabled = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Rb_ServiceJV_SingleRow_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_ServiceJV_SingleRow.CheckedChanged
        Try
            If Rb_ServiceJV_SingleRow.Checked Then
                ' This form stays hidden while the modal dialog runs and closes once that dialog
                ' returns.
                Me.Hide()
                Dim Frm_SaleSingleRow_Obj As New Frm_ServiceConvertData_SingleRow
                Frm_SaleSingleRow_Obj.ShowDialog()
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_SerJVDr_Add_Click(sender As Object, e As EventArgs) Handles btn_SerJVDr_Add.Click
        Try

            Dim CurrentTableName As String
            Try
                ' An empty selection in either combo makes ToString throw before either Add, so
                ' the two lists always grow together.
                CurrentTableName = cb_DrPartyName.SelectedItem.ToString

                Dim Datafield As String = cb_DrAmt.SelectedItem.ToString

                ' Index i of the two lists pairs a party column with its amount column.
                GlobalVariable1.SerJv_dr1.Add(CurrentTableName)
                GlobalVariable1.SerJv_Dr2.Add(Datafield)
            Catch ex As Exception

                CurrentTableName = ""
            End Try

            ' The flag is set even when nothing was added.
            GlobalVariable1.btnAddDr = "True"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_AdditionalLedgers_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AdditionalLedgers_Dr.CheckedChanged
        Try
            If Chk_AdditionalLedgers_Dr.Checked Then
                ' The dialog opens on each check; unchecking opens nothing.
                Dim Frm_ServiceJrnl_AdditionalLedgers_Dr_Obj As New Frm_ServiceJrnl_AdditionalLedgers_Dr
                Frm_ServiceJrnl_AdditionalLedgers_Dr_Obj.ShowDialog()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_AdditionalLedgers_Cr_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AdditionalLedgers_Cr.CheckedChanged
        Try
            If Chk_AdditionalLedgers_Cr.Checked Then
                Dim Frm_ServiceJrnl_AdditionalLedgers_Cr_obj As New Frm_ServiceJrnl_AdditionalLedgers_Cr
                Frm_ServiceJrnl_AdditionalLedgers_Cr_obj.ShowDialog()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RB_Multiple_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Multiple.CheckedChanged
        ' With no Try here, an exception from the dialog reaches the caller.
        If RB_Multiple.Checked Then
            Dim Frm_SelectMultipleBankstatements_Obj As New Frm_SelectMultipleBankstatements
            Frm_SelectMultipleBankstatements_Obj.ShowDialog()
        Else

        End If
    End Sub
End Class
