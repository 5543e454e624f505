Imports Microsoft.Office.Interop

Partial Public Class Frm_VoucherType
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One sheet per ticked box: the voucher types numbered manually or automatically, those that
    ''' affect stock or not, those with no vouchers or some, and All Voucher Types lists every
    ''' type, with the default columns or the ones chosen in Display Fields.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Box, field tested, comparison, value compared with, sheet name.
        Dim Filters As Object(,) = {{Chk_Manual, "$NumberingMethod", "=", "Manual", "VchType_Manual"}, {Chk_Automatic, "$NumberingMethod", "=", "Automatic", "VchType_Automatic"},
                                    {Chk_Yes, "$AffectsStock", "=", "Yes", "VchType_AffectsStock"}, {Chk_No, "$AffectsStock", "=", "No", "VchType_NoStock"},
                                    {Chk_Equal, "$_TotalVouchers", "=", 0, "VchType_Vouchers_Eq0"}, {Chk_Greater, "$_TotalVouchers", "<>", 0, "VchType_Vouchers_NotEq0"},
                                    {Chk_AllVoucherTypes, Nothing, Nothing, Nothing, "VchType_All"}}
        Dim SheetsMade As Integer = 0
        If Rb_Display_Flds.Checked = True AndAlso TCAAT_DisplayFldList.Count = 0 Then
            MessageBox.Show("Please select the fields to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            For i As Integer = 0 To Filters.GetUpperBound(0)
                If CType(Filters(i, 0), CheckBox).Checked = False Then Continue For
                Dim Condition As String = Nothing
                If Filters(i, 1) IsNot Nothing Then Condition = Filters(i, 1) & " " & Filters(i, 2) & " ?"
                If Voucher_Types(Condition, Filters(i, 3), Filters(i, 4)) = False Then Exit Sub
                SheetsMade += 1
            Next
            If SheetsMade = 0 Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Please select at least one option.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Chk_IndexSheet.Checked = True Then
                Try
                    IndexSheet()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        If SheetsMade > 0 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the voucher types meeting Condition (all types when Nothing; its one "?" is Value)
    ''' from the accounting system's ODBC source onto a new sheet named SheetName, and logs the
    ''' run. Returns False when the accounting system cannot be reached.
    ''' </summary>
    Private Function Voucher_Types(Condition As String, Value As Object, SheetName As String) As Boolean
        Dim FieldDetails As String = Nothing
        If Rb_Display_Flds.Checked = True Then
            FieldDetails = String.Join(",", TCAAT_DisplayFldList.ToArray())
        Else
            FieldDetails = "$Name as [Name], $Parent as [Parent], $MailingName as [Mailing Name], $NumberingMethod as [Numbering Method], " &
                           "$PreventDuplicates as [Prevent Duplicates], $LastNumber as [Last Number], $AffectsStock as [Affects Stock], $AsMfgJrnl as [As Mfg Journal], " &
                           "$IsTaxInvoice as [Is Tax Invoice], $UseForExciseTraderInvoice as [UseForExciseTraderInvoice], $UseForExcise as [Use For Excise], " &
                           "$BeginningNumber as [Beginning Number], $_TotalVouchers as [Total Vouchers], $_CancelledVouchers as [Cancelled Vouchers]"
        End If
        STartProgressBar()
        If Not QueryMaster_ToNewSheet("Select " & FieldDetails & " from VoucherType" & If(Condition = Nothing, "", " where " & Condition),
                                      If(Condition = Nothing, {}, {Value}), SheetName) Then Return False
        Format_QueryMasterSheet(New String() {})

        'TCAAT Activity log code
        Try
            EmptyAuditLogVariables()
            GFName = "Voucher Types"
            GetCompanyName()
            ALgReActualFuncName = "Voucher Types"
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = If(Condition = Nothing, "All", Condition.Replace("?", CStr(Value)))
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ALgReintFld = "Voucher Types"
            TCAAT_AddTo_Table(1)
        Catch ex As Exception
        End Try
        'log code ends
        Return True
    End Function

End Class
