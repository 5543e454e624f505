' Builds the ledger-voucher form without showing it and drives it by calling its private Load and
' click handlers through reflection, with the form as sender and EventArgs.Empty. Each test runs
' on the UI thread inside host.Run while host.Answering is held open, reads the controls or the
' sheet the OK handler writes, and disposes the form itself. Dates are compared as Date values, so
' the checks do not rest on the text format of the cells.
Imports System.Reflection

''' <summary>Export › Accounting › DayBook › Ledger Vouchers, in India's regional format (dd-MM-yyyy) unless a test sets another.</summary>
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
                    ' GetMethod returns Nothing for a misspelled name, making Invoke throw; an
                    ' exception inside the handler arrives wrapped in TargetInvocationException.
                    Dim handler = Sub(name As String) GetType(T_CAAT.Frm_LedgerVoucherFinal).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form, EventArgs.Empty})
                    handler("Frm_LedgerVoucherFinal_Load")
                    ' Sets every item, so any ledger Load left ticked is cleared and only Omega
                    ' Suppliers stays checked.
                    For i As Integer = 0 To form.Chk_SelectLedger1.Items.Count - 1
                        form.Chk_SelectLedger1.SetItemChecked(i, CStr(form.Chk_SelectLedger1.Items(i)) = "Omega Suppliers")
                    Next
                    form.Chk_Ledgerwise1.Checked = True
                    form.Chk_OBCB.Checked = True
                    handler("Btn_Ok_Click")
                    Dim ws = host.Excel.ActiveWorkbook.Worksheets("Omega Suppliers")
                    ' Row 2 is the opening row: its date in column A and the OB mark in column D.
                    opening = ws.Range("A2").Value : mark = ws.Range("D2").Value
                    form.Dispose()
                End Sub)
        End Using
        Assert.Equal("OB", CStr(mark))
        Assert.Equal(New Date(2023, 4, 1), CDate(opening))
    End Sub

    <Fact>
    Public Sub OpensOnTheFirstDayOfTheBooksUnderAMonthFirstRegionalFormat()
        Dim start As Date
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim culture = Threading.Thread.CurrentThread.CurrentCulture
                    ' A month-first culture, put back in Finally because the UI thread is shared
                    ' with later tests.
                    Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                    Dim form As New T_CAAT.Frm_LedgerVoucherFinal()
                    Try
                        GetType(T_CAAT.Frm_LedgerVoucherFinal).GetMethod("Frm_LedgerVoucherFinal_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form, EventArgs.Empty})
                        start = form.Input_StrDate.Value.Date
                    Finally
                        Threading.Thread.CurrentThread.CurrentCulture = culture
                        form.Dispose()
                    End Try
                End Sub)
        End Using
        Assert.Equal(New Date(2023, 4, 1), start)
    End Sub

    <Fact>
    Public Sub ContainingSearchTakesAQuoteInTheText()
        Dim found As New List(Of List(Of String))
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim form As New T_CAAT.Frm_LedgerVoucherFinal()
                    Dim handler = Sub(name As String) GetType(T_CAAT.Frm_LedgerVoucherFinal).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form, EventArgs.Empty})
                    handler("Frm_LedgerVoucherFinal_Load")
                    form.Rb_All_Ledgers.Checked = True
                    ' The apostrophe search runs first; the Cash search after it shows the form
                    ' still loads ledgers.
                    For Each search In {"Director's", "Cash"}
                        form.Txt_Containing.Text = search
                        handler("Btn_LoadLedger_Click")
                        found.Add(form.Chk_Containing.Items.Cast(Of Object)().Select(Function(x) CStr(x)).ToList())
                    Next
                    form.Dispose()
                End Sub)
            ' Checked inside Using: neither search may raise any message.
            Assert.Empty(answers.Texts)
        End Using
        Assert.Empty(found(0))
        Assert.NotEmpty(found(1))
        Assert.All(found(1), Sub(n) Assert.Contains("cash", n.ToLower()))
    End Sub
End Class
