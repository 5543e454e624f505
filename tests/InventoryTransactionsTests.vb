''' <summary>
''' Export › Inventory › Transactions: the ribbon opens the form, and its Stock Items tab writes each
''' chosen item's movements (the accounting stand-in's Stock Vouchers) under its opening balance.
''' </summary>
<Collection("Host")>
Public Class InventoryTransactionsTests
    ''' <summary>
    ''' The shared fixture xUnit hands to every class in the "Host" collection; all Excel and form
    ''' work in these tests goes through its Run, Ribbon and Excel members.
    ''' </summary>
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Clicks the ribbon button; once the form is up, steps fill it in on the UI thread.</summary>
    Private Sub RunForm(steps As Action(Of Form))
        ' The timer starts before the click because, if the button shows the form modally,
        ' PerformClick does not return until the form closes, and only ticks pumped by that form's
        ' message loop can fill it in.
        host.Run(
            Sub()
                Dim driver As New Timer With {.Interval = 200}
                AddHandler driver.Tick,
                    Sub()
                        ' Matched by its Name string and Visible, so a hidden instance left in
                        ' OpenForms is passed over and the next tick tries again.
                        Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Name = "Frm_ExportInventoriesVouchersFromTally" AndAlso x.Visible)
                        If f Is Nothing Then Exit Sub
                        ' Stopped before steps run, so a tick that fires while steps pump messages
                        ' cannot find the same form and drive it a second time.
                        driver.Stop()
                        Try
                            steps(f)
                        Finally
                            ' Closes the form even when steps throw, so the click returns and the
                            ' failure surfaces instead of hanging; a form already closed by OK has
                            ' Visible false and is left alone.
                            If f.Visible Then f.Close()
                        End Try
                    End Sub
                driver.Start()
                host.Ribbon.Mnu_TCAAT_InventoryTransactions.PerformClick()
                driver.Dispose()
            End Sub)
    End Sub

    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        ' Searches nested containers such as tab pages too; Single throws when the name is missing
        ' or used twice and the cast throws on another control type, so a renamed control fails
        ' here.
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Row 1 holds headers with Closing_Qty in column 11, row 2 the opening balance, then one row
    ''' per movement, read below as column 3/column 4/column 11.
    ''' </summary>
    <Fact>
    Public Sub StockItemsTabWritesTheItemsMovementsWithRunningClosing()
        RunForm(
            Sub(f)
                Dim tabs = Find(Of TabControl)(f, "TabControl1")
                tabs.SelectedTab = tabs.TabPages("Inventory")
                Find(Of RadioButton)(f, "Rb_Inv_StockItem_New").Checked = True
                Dim items = Find(Of CheckedListBox)(f, "Chlb_inv_StockItem_New")
                ' IndexOf gives -1 for an unlisted item and SetItemChecked then throws
                ' ArgumentOutOfRangeException, so a missing stock item fails at this step.
                items.SetItemChecked(items.Items.IndexOf("LED TV 32 inch"), True)
                Find(Of Button)(f, "cmdOK").PerformClick()
            End Sub)
        host.Run(
            Sub()
                Assert.Contains("InvTrans_StockItem", host.SheetNames())
                Dim ws = host.Excel.ActiveWorkbook.Worksheets("InvTrans_StockItem")
                Assert.Equal("Closing_Qty", CStr(ws.Cells(1, 11).Value))
                Assert.Equal("Opening Balance", CStr(ws.Cells(2, 3).Value))
                Dim rows As New List(Of String)
                ' UsedRange.Rows.Count equals the last used row only while the used range starts
                ' at row 1, which the header row ensures.
                For r As Integer = 3 To ws.UsedRange.Rows.Count
                    rows.Add(CStr(ws.Cells(r, 3).Value) & "/" & CStr(ws.Cells(r, 4).Value) & "/" & CStr(ws.Cells(r, 11).Value))
                Next
                ' Only the first and last movements are compared: Alpha Retail's Sales ends with a
                ' closing quantity of 18, Omega Suppliers' Purchase with 26.
                Assert.Equal("Alpha Retail/Sales/18", rows.First())
                Assert.Equal("Omega Suppliers/Purchase/26", rows.Last())
            End Sub)
    End Sub

    <Fact>
    Public Sub ExtractTabListsTheItemsSoldToALedgerWithAnApostrophe()
        Dim party = "Ram's Traders"
        ' The party's -1200 balances the item entry's 1200, which is 2 Nos at 600.00; the embedded
        ' expressions insert the name as text, so the apostrophe reaches the server as written.
        Dim request = <ENVELOPE><HEADER><TALLYREQUEST>Import Data</TALLYREQUEST></HEADER><BODY><IMPORTDATA><REQUESTDATA><TALLYMESSAGE>
                          <LEDGER NAME=<%= party %> ACTION="Create"><PARENT>Sundry Debtors</PARENT></LEDGER>
                          <VOUCHER ACTION="Create"><DATE>20230601</DATE><VOUCHERTYPENAME>Sales</VOUCHERTYPENAME><PARTYLEDGERNAME><%= party %></PARTYLEDGERNAME>
                              <ALLLEDGERENTRIES.LIST><LEDGERNAME><%= party %></LEDGERNAME><AMOUNT>-1200</AMOUNT></ALLLEDGERENTRIES.LIST>
                              <ALLINVENTORYENTRIES.LIST><STOCKITEMNAME>USB Cable</STOCKITEMNAME><RATE>600.00/Nos</RATE><ACTUALQTY> 2 Nos</ACTUALQTY><AMOUNT>1200</AMOUNT>
                                  <ACCOUNTINGALLOCATIONS.LIST><LEDGERNAME>Sales - Local</LEDGERNAME><AMOUNT>1200</AMOUNT></ACCOUNTINGALLOCATIONS.LIST></ALLINVENTORYENTRIES.LIST></VOUCHER>
                      </TALLYMESSAGE></REQUESTDATA></IMPORTDATA></BODY></ENVELOPE>
        Try
            Using web As New Net.WebClient()
                ' UploadString sends the request with POST.
                web.UploadString("http://localhost:9000", request.ToString())
            End Using
            Dim before As List(Of String) = Nothing
            ' Sheet names are taken before the run so the sheet the export adds can be found by
            ' difference.
            host.Run(Sub() before = host.SheetNames())
            RunForm(
                Sub(f)
                    Dim tabs = Find(Of TabControl)(f, "TabControl1")
                    tabs.SelectedTab = tabs.TabPages("Extract")
                    ' PerformClick raises the option's Click as a user's click would, besides
                    ' checking it.
                    Find(Of RadioButton)(f, "Rb_Ledger").PerformClick()
                    Dim ledgers = Find(Of CheckedListBox)(f, "Chk_SelectLedger")
                    ledgers.SetItemChecked(ledgers.Items.IndexOf(party), True)
                    Find(Of Button)(f, "cmdOK").PerformClick()
                End Sub)
            Dim lines As List(Of Dictionary(Of String, Object)) = Nothing
            ' Single demands exactly one sheet missing from the earlier list.
            host.Run(Sub() lines = Sheets.Rows(host.Excel, host.SheetNames().Single(Function(n) Not before.Contains(n))))
            Assert.Contains(lines, Function(l) CStr(l("LedgerName")) = party)
            Assert.Contains(lines, Function(l) CStr(l("ItemName")) = "USB Cable")
        Finally
            ' In Finally so the reset runs even when the upload or an assertion fails.
            Accounting.StandIn("reset")
        End Try
    End Sub

    ''' <summary>
    ''' The flags are sampled while the form is still open, so a restore done only on close cannot
    ''' hide one left off.
    ''' </summary>
    <Fact>
    Public Sub MonthlyTabLeavesExcelScreenUpdatingAndAlertsOn()
        ' Picking the tab reads the year start from the books; the user may then close the form.
        Dim updating, alerts As Boolean
        RunForm(
            Sub(f)
                Dim tabs = Find(Of TabControl)(f, "TabControl1")
                tabs.SelectedTab = tabs.TabPages("Monthly")
                updating = host.Excel.ScreenUpdating
                alerts = host.Excel.DisplayAlerts
            End Sub)
        Assert.True(updating)
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub CustomPeriodLeavesExcelScreenUpdatingAndAlertsOn()
        ' Choosing a custom period reads the year start and end from the books.
        Dim updating, alerts As Boolean
        RunForm(
            Sub(f)
                Dim tabs = Find(Of TabControl)(f, "TabControl1")
                tabs.SelectedTab = tabs.TabPages("Inventory")
                ' Checking the custom-period option triggers the read; Excel's flags are sampled
                ' right after it returns.
                Find(Of RadioButton)(f, "Rb_Inv_CustomYr_New").Checked = True
                updating = host.Excel.ScreenUpdating
                alerts = host.Excel.DisplayAlerts
            End Sub)
        Assert.True(updating)
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub PickingStockGroupsLeavesExcelRedrawingAndAlertsOn()
        ' The Group option opens the group picker; with Electronics chosen the group's items are read
        ' through a staging sheet, and Excel must redraw and warn again once that is done.
        Dim updating, alerts As Boolean
        RunForm(
            Sub(f)
                Dim tabs = Find(Of TabControl)(f, "TabControl1")
                tabs.SelectedTab = tabs.TabPages("Inventory")
                ' A second timer answers the group picker, started before Checked is set because
                ' that setter may not return until the picker closes.
                Dim picker As New Timer With {.Interval = 200}
                AddHandler picker.Tick,
                    Sub()
                        Dim d = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Name = "Frm_InventoryTransaction_Group" AndAlso x.Visible)
                        If d Is Nothing Then Exit Sub
                        picker.Stop()
                        Dim groups = Find(Of CheckedListBox)(d, "Chk_SelectGroup")
                        groups.SetItemChecked(groups.Items.IndexOf("Electronics"), True)
                        Find(Of Button)(d, "Btn_Ok").PerformClick()
                    End Sub
                picker.Start()
                Find(Of RadioButton)(f, "Rb_Inv_Group_New").Checked = True
                picker.Dispose()
                updating = host.Excel.ScreenUpdating
                alerts = host.Excel.DisplayAlerts
            End Sub)
        Assert.True(updating)
        Assert.True(alerts)
    End Sub

    <Fact>
    Public Sub ExtractTabContainingSearchListsOnlyTheLedgersHoldingTheText()
        Dim found As List(Of String) = Nothing
        RunForm(
            Sub(f)
                Dim tabs = Find(Of TabControl)(f, "TabControl1")
                tabs.SelectedTab = tabs.TabPages("Extract")
                Find(Of RadioButton)(f, "Rb_Containing").PerformClick()
                Find(Of RadioButton)(f, "Rb_All_Ledgers").Checked = True
                Find(Of TextBox)(f, "Txt_Containing").Text = "Cash"
                ' Loading fills Chk_Containing, whose items are copied out while the form is still
                ' open.
                Find(Of Button)(f, "Btn_LoadLedger").PerformClick()
                found = Find(Of CheckedListBox)(f, "Chk_Containing").Items.Cast(Of Object)().Select(Function(x) CStr(x)).ToList()
            End Sub)
        Assert.NotEmpty(found)
        ' ToLower makes the check case-insensitive, so a ledger such as Petty Cash passes.
        Assert.All(found, Sub(n) Assert.Contains("cash", n.ToLower()))
    End Sub
End Class
