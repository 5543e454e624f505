''' <summary>Export › Accounting › DayBook › Transactions: the day book of the period for the chosen ledgers.</summary>
<Collection("Host")>
Public Class DayBookTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub TransactionsOfOneLedgerAddUpToItsMovementInTheYear()
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    Dim driver As New Timer With {.Interval = 200}
                    AddHandler driver.Tick,
                        Sub()
                            Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Name = "DayBook_Ledger" AndAlso x.Visible)
                            If f Is Nothing Then Exit Sub
                            driver.Stop()
                            Try
                                Find(Of DateTimePicker)(f, "Dtp_StartDate").Value = New Date(2023, 4, 1)
                                Find(Of DateTimePicker)(f, "Dtp_EndDate").Value = New Date(2024, 3, 31)
                                Dim ledgers = Find(Of CheckedListBox)(f, "Chk_SelectLedger")
                                ledgers.SetItemChecked(ledgers.Items.IndexOf("Cash"), True)
                                Find(Of Button)(f, "cmdOK").PerformClick()
                            Finally
                                If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                            End Try
                        End Sub
                    driver.Start()
                    host.Ribbon.Mnu_TCAAT_DBTransactions.PerformClick()
                    driver.Dispose()
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim added As String = Nothing
        host.Run(Sub() added = host.SheetNames().Except(before).Single())
        Assert.StartsWith("DayBook_Transactions", added)
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(Sub() lines = Sheets.Rows(host.Excel, added))
        Assert.NotEmpty(lines)
        Assert.All(lines, Sub(l) Assert.Equal("Cash", CStr(l("Ledger Name"))))
        ' Credit less debit of the year is the ledger's movement (credit positive over ODBC).
        Dim cash = Accounting.Query("Select $OpeningBalance, $_ClosingBalance from Ledger Where $Name = 'Cash'").Rows(0)
        Dim movement As Decimal = CDec(cash(1)) - CDec(cash(0))
        Assert.Equal(movement, lines.Sum(Function(l) Sheets.Amount(l, "Credit") - Sheets.Amount(l, "Debit")))
    End Sub

    ''' <summary>No caller opens these forms; the test creates one, shows it, fills it in and clicks Ok on the UI thread.</summary>
    Private Function RunShown(f As Form, steps As Action(Of Form)) As String
        Dim before As List(Of String) = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    before = host.SheetNames()
                    f.Show()
                    Try
                        steps(f)
                    Finally
                        If Not f.IsDisposed Then f.Close()
                    End Try
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        Dim added As String = Nothing
        host.Run(
            Sub()
                Dim news = host.SheetNames().Except(before).ToList()
                Assert.True(news.Count = 1, String.Join(" | ", news))
                added = news(0)
            End Sub)
        Return added
    End Function

    <Fact>
    Public Sub GroupSummaryListsTheGroupsWithAClosingBalance()
        Dim added = RunShown(New T_CAAT.Frm_GroupSummary(),
            Sub(f)
                Find(Of CheckBox)(f, "Chk_IndexSheet").Checked = False
                Find(Of CheckBox)(f, "Chk_Cb_Greater").Checked = True
                Find(Of Button)(f, "Btn_Ok").PerformClick()
            End Sub)
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(
            Sub()
                Assert.StartsWith("Grp_ClosingBal_NonZero", added)
                lines = Sheets.Rows(host.Excel, added)
            End Sub)
        Dim groups = Accounting.Query("Select $Name, $_ClosingBalance from Groups").Rows.Cast(Of DataRow)().
            Where(Function(r) Not IsDBNull(r(1)) AndAlso CDec(r(1)) <> 0).ToDictionary(Function(r) CStr(r(0)), Function(r) CDec(r(1)))
        Assert.NotEmpty(groups)
        Assert.Equal(groups.Keys.OrderBy(Function(n) n), lines.Select(Function(l) CStr(l("Name"))).OrderBy(Function(n) n))
        Assert.All(lines, Sub(l) Assert.Equal(groups(CStr(l("Name"))), Sheets.Amount(l, "Closing Balance")))
    End Sub

    <Fact>
    Public Sub LedgerVouchersOfASpecificLedgerAddUpToItsMovement()
        Dim added = RunShown(New T_CAAT.Frm_LedgerVoucher(),
            Sub(f)
                Find(Of DateTimePicker)(f, "Dtp_StartDate").Value = New Date(2023, 4, 1)
                Find(Of DateTimePicker)(f, "Dtp_EndDate").Value = New Date(2024, 3, 31)
                Find(Of RadioButton)(f, "Rb_Ext_All").Checked = True
                Find(Of RadioButton)(f, "Rb_Specific").Checked = True
                Find(Of TextBox)(f, "Txt_Specified").Text = "Cash"
                Find(Of Button)(f, "Btn_Ok").PerformClick()
            End Sub)
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(
            Sub()
                Assert.StartsWith("LedgerVouchers", added)
                lines = Sheets.Rows(host.Excel, added)
            End Sub)
        Assert.NotEmpty(lines)
        Assert.All(lines, Sub(l) Assert.Equal("Cash", CStr(l("Ledger Name"))))
        Dim cash = Accounting.Query("Select $OpeningBalance, $_ClosingBalance from Ledger Where $Name = 'Cash'").Rows(0)
        Assert.Equal(CDec(cash(1)) - CDec(cash(0)), lines.Sum(Function(l) Sheets.Amount(l, "Credit") - Sheets.Amount(l, "Debit")))
    End Sub

    <Fact>
    Public Sub LedgerVouchersNewRunFromOpeningToClosingBalance()
        Dim added = RunShown(New T_CAAT.Frm_LedgerVoucherNew(),
            Sub(f)
                Find(Of TextBox)(f, "Txt_StartingPeriod").Text = "01-04-2023"
                Find(Of TextBox)(f, "Txt_EndingPeriod").Text = "31-03-2024"
                Find(Of RadioButton)(f, "Rb_Ext_All").Checked = True
                Find(Of RadioButton)(f, "Rb_Ledger").Checked = True
                Dim ledgers = Find(Of CheckedListBox)(f, "Chk_SelectLedger")
                If ledgers.Items.IndexOf("Cash") < 0 Then ledgers.Items.Add("Cash")
                ledgers.SetItemChecked(ledgers.Items.IndexOf("Cash"), True)
                Find(Of CheckBox)(f, "Chk_OBCB").Checked = True
                Find(Of Button)(f, "Btn_Ok").PerformClick()
            End Sub)
        Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
        host.Run(
            Sub()
                Assert.StartsWith("LedgerVouchers", added)
                lines = Sheets.Rows(host.Excel, added)
            End Sub)
        Dim cash = Accounting.Query("Select $OpeningBalance, $_ClosingBalance from Ledger Where $Name = 'Cash'").Rows(0)
        Dim ob = lines.First()
        Dim cb = lines.Last()
        Assert.Equal("OB", CStr(ob("Vch Type")))
        Assert.Equal("CB", CStr(cb("Vch Type")))
        Assert.Equal(CDec(cash(0)), Sheets.Amount(ob, "Credit") - Sheets.Amount(ob, "Debit"))
        Assert.Equal(CDec(cash(1)), Sheets.Amount(cb, "Credit") - Sheets.Amount(cb, "Debit"))
        Dim vouchers = lines.Skip(1).Take(lines.Count - 2).ToList()
        Assert.NotEmpty(vouchers)
        Assert.Equal(CDec(cash(1)) - CDec(cash(0)), vouchers.Sum(Function(l) Sheets.Amount(l, "Credit") - Sheets.Amount(l, "Debit")))
    End Sub
End Class
