Imports System.Reflection

''' <summary>Export › Accounting › DayBook › Ledger Vouchers, in India's regional format (dd-MM-yyyy).</summary>
<Collection("Host")>
Public Class LedgerVouchersTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub OpeningBalanceRowIsDatedTheFirstDayOfTheBooks()
        Dim opening As Object = Nothing, mark As Object = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    ' Its Load stops once the form shows under Mono's X11 WinForms, so the form's
                    ' Load and OK handlers run here on the form unshown.
                    Dim form As New T_CAAT.Frm_LedgerVoucherFinal()
                    Dim handler = Sub(name As String) GetType(T_CAAT.Frm_LedgerVoucherFinal).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form, EventArgs.Empty})
                    handler("Frm_LedgerVoucherFinal_Load")
                    For i As Integer = 0 To form.Chk_SelectLedger1.Items.Count - 1
                        form.Chk_SelectLedger1.SetItemChecked(i, CStr(form.Chk_SelectLedger1.Items(i)) = "Omega Suppliers")
                    Next
                    form.Chk_Ledgerwise1.Checked = True
                    form.Chk_OBCB.Checked = True
                    handler("Btn_Ok_Click")
                    Dim ws = host.Excel.ActiveWorkbook.Worksheets("Omega Suppliers")
                    opening = ws.Range("A2").Value : mark = ws.Range("D2").Value
                    form.Dispose()
                End Sub)
        End Using
        Assert.Equal("OB", CStr(mark))
        Assert.Equal(New Date(2023, 4, 1), CDate(opening))
    End Sub
End Class
