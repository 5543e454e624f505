Imports System.IO
Imports System.Xml
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks Tally for the vouchers of the period (only those of LedgerName when one is given) and
    ''' returns their VOUCHER nodes, or Nothing when there is no reply.
    ''' </summary>
    Private Function BillWise_GetVouchers(ByVal FromDate As String, ByVal ToDate As String, ByVal LedgerName As String) As XmlNodeList
        Dim ChildOf As String = ""
        If LedgerName <> "" Then
            ChildOf = "<CHILDOF>""" & LedgerName.Replace("&", "&amp;").Replace("""", "") & """</CHILDOF>"
        End If
        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">" + FromDate + "</SVFROMDATE><SVTODATE TYPE=""Date"">" + ToDate + "</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>" + If(LedgerName <> "", "VOUCHERS:LEDGER", "Voucher") + "</TYPE>" + ChildOf + "<FETCH>DATE,VOUCHERTYPENAME,VOUCHERNUMBER,PARTYNAME,ALLLEDGERENTRIES.LIST,NARRATION,ISOPTIONAL</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
        responseFromTallyServer = Nothing
        responseFromTallyServer = Response_TallyRequest()
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        If responseFromTallyServer = Nothing Then
            Return Nothing
        End If
        ' The same cleanup as Optimise_Code4: encoded line breaks and &quot; go, Chr(5) becomes a space.
        responseFromTallyServer = New Regex("&#13;&#10;|&#10;|&#13;|&quot;").Replace(responseFromTallyServer, "").Replace(Chr(5), Space(1))
        Dim doc As New XmlDocument()
        Try
            doc.Load(New StringReader(responseFromTallyServer))
        Catch ex As Exception
            GetNewXMLFile(responseFromTallyServer)
            doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
        End Try
        Return doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
    End Function

    ''' <summary>Amount text of a reply as a number; for "100 = ₹ 800" the part after "=" is read. Negative is debit.</summary>
    Private Function BillWise_Amount(ByVal AmountText As String) As Decimal
        If AmountText Is Nothing Then Return 0
        If AmountText.Contains("=") Then AmountText = AmountText.Split("="c)(1)
        Dim Num As String = Regex.Replace(AmountText, "[^0-9.\-]", "")
        If Num = "" Or Num = "-" Then Return 0
        Return CDec(Val(Num))
    End Function

    Private Function BillWise_Text(ByVal Node As XmlNode, ByVal Name As String) As String
        Dim N As XmlNode = Node.SelectSingleNode(Name)
        If N Is Nothing Then Return ""
        Return N.InnerText
    End Function

    ''' <summary>Tally's yyyyMMdd date text as a date.</summary>
    Private Function BillWise_Date(ByVal DateText As String) As Date
        Return New Date(CInt(DateText.Substring(0, 4)), CInt(DateText.Substring(4, 2)), CInt(DateText.Substring(6, 2)))
    End Function

    ''' <summary>True when the voucher's type is taken on the Transactions tab (All, or ticked in Specific).</summary>
    Private Function BillWise_VchTypeTaken(ByVal VchTypeName As String) As Boolean
        If Rb_SelectedVch.Checked = False Then Return VchTypeName <> "Attendance"
        For Each item In Chk_VoucherType.CheckedItems
            If LCase(item.ToString) = LCase(VchTypeName) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes the ledger entries carrying bill-wise details to Grid (the DGV_Display layout: 8
    ''' voucher columns, 10 groups of bill name, type, debit, credit, credit period and due date,
    ''' then Parent and PrimaryGroup). With Rb_Row_Wise (shown as Column-Wise) a ledger entry keeps
    ''' one row and its bills go across the groups (10 at most); otherwise each bill gets a row
    ''' of its own in the first group. OnlyLedger, when given, keeps that ledger's entries alone.
    ''' </summary>
    Private Sub BillWise_FillGrid(ByVal Grid As DataGridView, ByVal Vouchers As XmlNodeList, ByVal OnlyLedger As String)
        If Vouchers Is Nothing Then Exit Sub
        For Each Vch As XmlNode In Vouchers
            Dim VchTypeName As String = BillWise_Text(Vch, "VOUCHERTYPENAME")
            If BillWise_VchTypeTaken(VchTypeName) = False Then Continue For
            Dim VchDate As Date
            Try
                VchDate = BillWise_Date(BillWise_Text(Vch, "DATE"))
            Catch ex As Exception
                Continue For
            End Try
            Dim VchNo As String = BillWise_Text(Vch, "VOUCHERNUMBER")
            If LCase(BillWise_Text(Vch, "ISOPTIONAL")) = "yes" Then VchNo = "(Optional) " + VchNo
            For Each Entry As XmlNode In Vch.SelectNodes("ALLLEDGERENTRIES.LIST|LEDGERENTRIES.LIST")
                Dim LedName As String = BillWise_Text(Entry, "LEDGERNAME")
                If OnlyLedger <> "" And LCase(LedName) <> LCase(OnlyLedger) Then Continue For
                Dim Bills As XmlNodeList = Entry.SelectNodes("BILLALLOCATIONS.LIST")
                If Bills.Count = 0 Then Continue For
                Dim Amount As Decimal = BillWise_Amount(BillWise_Text(Entry, "AMOUNT"))
                Dim Group As Integer = 0
                Dim FirstBill As Boolean = True
                For Each Bill As XmlNode In Bills
                    If Group = 0 Or Rb_Row_Wise.Checked = False Then
                        ' Later bills of the same entry (one row each) carry the date, ledger,
                        ' type and number as FillFromAbove would fill them, but not the entry's
                        ' amount, party and narration, so the amounts are not counted twice.
                        Grid.Rows.Add()
                        Dim R As DataGridViewRow = Grid.Rows(Grid.RowCount - 1)
                        R.Cells(0).Value = VchDate.ToOADate
                        R.Cells(1).Value = LedName
                        R.Cells(2).Value = VchTypeName
                        R.Cells(3).Value = VchNo
                        If FirstBill Then
                            If Amount < 0 Then R.Cells(4).Value = -Amount Else R.Cells(5).Value = Amount
                            R.Cells(6).Value = BillWise_Text(Vch, "PARTYNAME")
                            R.Cells(7).Value = BillWise_Text(Vch, "NARRATION").Replace("&#13;&#10;", "")
                        End If
                        FirstBill = False
                        Group = 0
                    ElseIf Group >= 10 Then
                        Exit For
                    End If
                    Dim Cells As DataGridViewCellCollection = Grid.Rows(Grid.RowCount - 1).Cells
                    Dim Col As Integer = 8 + Group * 6
                    Dim BillAmount As Decimal = BillWise_Amount(BillWise_Text(Bill, "AMOUNT"))
                    Cells(Col).Value = BillWise_Text(Bill, "NAME")
                    Cells(Col + 1).Value = BillWise_Text(Bill, "BILLTYPE")
                    If BillAmount < 0 Then Cells(Col + 2).Value = -BillAmount Else Cells(Col + 3).Value = BillAmount
                    ' The due date is the voucher date plus the credit period in days, as in Optimise_Code4.
                    Dim CrPeriod As String = BillWise_Text(Bill, "BILLCREDITPERIOD").Replace(" Days", "")
                    Cells(Col + 4).Value = CrPeriod
                    If IsNumeric(CrPeriod) Then Cells(Col + 5).Value = CInt(VchDate.ToOADate) + CInt(CrPeriod)
                    Group = Group + 1
                Next
            Next
        Next
    End Sub

    ''' <summary>Fills Parent and PrimaryGroup (the last two grid columns) from the ledger list, as Optimise_Code5 does.</summary>
    Private Sub BillWise_FillGroups(ByVal Grid As DataGridView, ByVal LedgerCol As Integer)
        Try
            Dim Con As OdbcConnection = New OdbcConnection
            If IntPtr.Size = 4 Then ''32bit
                Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then ''64bit
                Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim tbl As New DataTable
            Con.Open()
            Try
                Dim Tadaptr As OdbcDataAdapter = New OdbcDataAdapter("Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers", Con)
                Tadaptr.Fill(tbl)
            Finally
                Con.Close()
            End Try
            Dim Groups As New Dictionary(Of String, DataRow)
            For Each rows As DataRow In tbl.Rows
                Groups(LCase(rows(0).ToString)) = rows
            Next
            For i As Integer = 0 To Grid.RowCount - 1
                Dim Key As String = LCase(CStr(Grid.Rows(i).Cells(LedgerCol).Value))
                If Groups.ContainsKey(Key) Then
                    Grid.Rows(i).Cells(Grid.ColumnCount - 2).Value = Groups(Key)(1).ToString
                    Grid.Rows(i).Cells(Grid.ColumnCount - 1).Value = Groups(Key)(2).ToString
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the grid to a new sheet after the active one (a free name from ShtName), headers in
    ''' row 1, leaving out the columns named in DropCols, and formats it as the monthly sheets are.
    ''' </summary>
    Private Sub BillWise_WriteSheet(ByVal Grid As DataGridView, ByVal ShtName As String, ByVal DropCols As List(Of String))
        Dim Cols As New List(Of Integer)
        For c As Integer = 0 To Grid.ColumnCount - 1
            If DropCols.Contains(Grid.Columns(c).HeaderText) = False Then Cols.Add(c)
        Next
        Dim Data(Grid.RowCount, Cols.Count - 1) As Object
        For c As Integer = 0 To Cols.Count - 1
            Data(0, c) = Grid.Columns(Cols(c)).HeaderText
            For r As Integer = 0 To Grid.RowCount - 1
                Data(r + 1, c) = Grid.Rows(r).Cells(Cols(c)).Value
            Next
        Next
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        SheetFileName = ListOfSheetNames(ShtName)
        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
        Dim Sht = Globals.ThisAddIn.Application.ActiveSheet
        Sht.Range(Sht.Cells(1, 1), Sht.Cells(Grid.RowCount + 1, Cols.Count)).Value = Data
        Sht.Tab.ColorIndex = 33
        Sht.Rows(1).Font.Bold = True
        Sht.Rows(1).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Sht.Columns("A:A").NumberFormat = "dd-mm-yyyy"
        ChangesColumnAsAccountingFormat()
        For c As Integer = 1 To Cols.Count
            If CStr(Sht.Cells(1, c).Value).StartsWith("DueDate") Then Sht.Columns(c).NumberFormat = "dd-mm-yyyy"
        Next
        Sht.Columns.AutoFit()
        Sht.Rows(2).Select()
        Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
        Sht.Range("A1").Select()
        Try
            ' Bill groups no ledger entry used stay empty and are removed.
            Del_EmpCol()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The DGV_Display columns the Transactions tab leaves out (Include and group options unticked).</summary>
    Private Function BillWise_DroppedColumns() As List(Of String)
        Dim Drop As New List(Of String)
        If Chk_PartyLedgerName.Checked = False Then Drop.Add("PartyLedgerName")
        If Chk_Narration.Checked = False Then Drop.Add("Narration")
        If Chk_Trans_Parent.Checked = False Then Drop.Add("Parent")
        If Chk_Trans_PriGrp.Checked = False Then Drop.Add("PrimaryGroup")
        Return Drop
    End Function

    Private Function BillWise_FromDate() As String
        Return Strings.Format(Input_StrDate.Value, "dd-MMM-yyyy")
    End Function

    Private Function BillWise_ToDate() As String
        Return Strings.Format(Input_EndDate.Value, "dd-MMM-yyyy")
    End Function

    ''' <summary>Transactions tab, Transactions: every ledger entry of the period with bill-wise details, on sheet BillWise_Transactions.</summary>
    Private Sub BillWise_Transactions()
        STartProgressBar()
        DGV_Display.Rows.Clear()
        Dim Vouchers As XmlNodeList
        Try
            Vouchers = BillWise_GetVouchers(BillWise_FromDate(), BillWise_ToDate(), "")
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        BillWise_FillGrid(DGV_Display, Vouchers, "")
        EndProgressBar()
        If DGV_Display.RowCount = 0 Then
            MessageBox.Show("There are no bill-wise transactions for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Chk_Trans_Parent.Checked Or Chk_Trans_PriGrp.Checked Then BillWise_FillGroups(DGV_Display, 1)
        BillWise_WriteSheet(DGV_Display, "BillWise_Transactions", BillWise_DroppedColumns())
    End Sub

    ''' <summary>
    ''' Transactions tab, Vouchers: one row per bill of the period (DGV_LedVch_Summary layout), with
    ''' the other ledgers of the voucher as CorrLedgerName, on sheet BillWise_Vouchers.
    ''' </summary>
    Private Sub BillWise_Vouchers()
        STartProgressBar()
        DGV_LedVch_Summary.Rows.Clear()
        Dim Vouchers As XmlNodeList
        Try
            Vouchers = BillWise_GetVouchers(BillWise_FromDate(), BillWise_ToDate(), "")
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        If Vouchers IsNot Nothing Then
            For Each Vch As XmlNode In Vouchers
                Dim VchTypeName As String = BillWise_Text(Vch, "VOUCHERTYPENAME")
                If BillWise_VchTypeTaken(VchTypeName) = False Then Continue For
                Dim VchDate As Double
                Try
                    VchDate = BillWise_Date(BillWise_Text(Vch, "DATE")).ToOADate
                Catch ex As Exception
                    Continue For
                End Try
                Dim Entries As XmlNodeList = Vch.SelectNodes("ALLLEDGERENTRIES.LIST|LEDGERENTRIES.LIST")
                For Each Entry As XmlNode In Entries
                    Dim LedName As String = BillWise_Text(Entry, "LEDGERNAME")
                    Dim CorrLedgers As New List(Of String)
                    For Each Other As XmlNode In Entries
                        Dim OtherName As String = BillWise_Text(Other, "LEDGERNAME")
                        If OtherName <> LedName And CorrLedgers.Contains(OtherName) = False Then CorrLedgers.Add(OtherName)
                    Next
                    Dim Amount As Decimal = BillWise_Amount(BillWise_Text(Entry, "AMOUNT"))
                    Dim FirstBill As Boolean = True
                    For Each Bill As XmlNode In Entry.SelectNodes("BILLALLOCATIONS.LIST")
                        Dim BillAmount As Decimal = BillWise_Amount(BillWise_Text(Bill, "AMOUNT"))
                        DGV_LedVch_Summary.Rows.Add()
                        Dim Cells As DataGridViewCellCollection = DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells
                        Cells(0).Value = VchDate
                        Cells(1).Value = LedName
                        Cells(2).Value = String.Join(", ", CorrLedgers)
                        Cells(3).Value = VchTypeName
                        Cells(4).Value = BillWise_Text(Vch, "VOUCHERNUMBER")
                        ' The entry's amount goes on its first bill row only, so it is not counted twice.
                        If FirstBill Then
                            If Amount < 0 Then Cells(5).Value = -Amount Else Cells(6).Value = Amount
                        End If
                        FirstBill = False
                        Cells(7).Value = BillWise_Text(Vch, "NARRATION").Replace("&#13;&#10;", "")
                        Cells(8).Value = BillWise_Text(Bill, "BILLTYPE")
                        Cells(9).Value = BillWise_Text(Bill, "NAME")
                        If BillAmount < 0 Then Cells(10).Value = -BillAmount Else Cells(11).Value = BillAmount
                        Cells(12).Value = BillWise_Text(Bill, "BILLCREDITPERIOD").Replace(" Days", "")
                    Next
                Next
            Next
        End If
        EndProgressBar()
        If DGV_LedVch_Summary.RowCount = 0 Then
            MessageBox.Show("There are no bill-wise vouchers for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim Drop As New List(Of String)
        If Chk_Narration.Checked = False Then Drop.Add("Narration")
        BillWise_WriteSheet(DGV_LedVch_Summary, "BillWise_Vouchers", Drop)
    End Sub

    ''' <summary>
    ''' Transactions tab, Ledgers: the bill-wise entries of each ledger ticked in Chk_SelectLedger,
    ''' on one sheet BillWise_Ledgers, or one sheet per ledger with Chk_Ledgerwise. With Chk_OBCB
    ''' (full period only) each ledger starts with its opening balance row (OB) and ends with its
    ''' closing balance row (CB).
    ''' </summary>
    Private Sub BillWise_Ledgers()
        If Chk_SelectLedger.CheckedItems.Count = 0 Then
            MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        STartProgressBar()
        Dim Balances As New Dictionary(Of String, Decimal())
        If Chk_OBCB.Checked Then
            Try
                Dim Con As OdbcConnection = New OdbcConnection
                If IntPtr.Size = 4 Then
                    Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
                Dim tbl As New DataTable
                Con.Open()
                Try
                    Dim da As New OdbcDataAdapter("Select $Name, $OpeningBalance, $_ClosingBalance From ListofAllLedgers", Con)
                    da.Fill(tbl)
                Finally
                    Con.Close()
                End Try
                For Each row As DataRow In tbl.Rows
                    Balances(LCase(row(0).ToString)) = New Decimal() {CDec(Val(row(1).ToString)), CDec(Val(row(2).ToString))}
                Next
            Catch ex As Exception
            End Try
        End If
        DGV_Display.Rows.Clear()
        For Each item In Chk_SelectLedger.CheckedItems
            Dim LedName As String = item.ToString
            Dim Vouchers As XmlNodeList
            Try
                Vouchers = BillWise_GetVouchers(BillWise_FromDate(), BillWise_ToDate(), LedName)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim FirstRow As Integer = DGV_Display.RowCount
            BillWise_FillGrid(DGV_Display, Vouchers, LedName)
            If Chk_OBCB.Checked And Balances.ContainsKey(LCase(LedName)) Then
                ' Balances are read with the ODBC sign: negative is debit.
                Dim OB As Decimal = Balances(LCase(LedName))(0)
                Dim CB As Decimal = Balances(LCase(LedName))(1)
                DGV_Display.Rows.Insert(FirstRow, 1)
                DGV_Display.Rows(FirstRow).Cells(1).Value = LedName
                DGV_Display.Rows(FirstRow).Cells(3).Value = "OB"
                If OB < 0 Then DGV_Display.Rows(FirstRow).Cells(4).Value = -OB Else DGV_Display.Rows(FirstRow).Cells(5).Value = OB
                DGV_Display.Rows.Add()
                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedName
                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = "CB"
                If CB < 0 Then DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = -CB Else DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = CB
            End If
            If Chk_Ledgerwise.Checked And DGV_Display.RowCount > 0 Then
                If Chk_Trans_Parent.Checked Or Chk_Trans_PriGrp.Checked Then BillWise_FillGroups(DGV_Display, 1)
                ' Sheet names are at most 31 characters and take none of : \ / ? * [ ].
                Dim ShtName As String = Regex.Replace(LedName, "[:\\/?*\[\]]", "")
                If ShtName.Length > 28 Then ShtName = ShtName.Substring(0, 28)
                BillWise_WriteSheet(DGV_Display, ShtName, BillWise_DroppedColumns())
                DGV_Display.Rows.Clear()
            End If
        Next
        EndProgressBar()
        If Chk_Ledgerwise.Checked = False Then
            If DGV_Display.RowCount = 0 Then
                MessageBox.Show("There are no bill-wise details for the selected ledgers.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Chk_Trans_Parent.Checked Or Chk_Trans_PriGrp.Checked Then BillWise_FillGroups(DGV_Display, 1)
            BillWise_WriteSheet(DGV_Display, "BillWise_Ledgers", BillWise_DroppedColumns())
        End If
    End Sub

    ''' <summary>
    ''' Month-wise tab with no ledger, group or name option: every voucher of StartingYear to
    ''' EndingYear through Optimise_Code4/5 into DGV_DisplayMonthWise, written to sheet
    ''' Monthly_ShtName as Monthly_LedgerWiseTransactions writes its sheet. ShtReadyToAddStatus
    ''' tells whether a sheet was written.
    ''' </summary>
    Private Sub Monthly_AllTransaction()
        DGV_DisplayMonthWise.Rows.Clear()
        ShtReadyToAddStatus = "No"
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If Rb_Ext_Select1.Checked = True Then
            SelectedVoucher2.Clear()
            For i As Integer = 0 To Chk_Ext_VchType1.Items.Count - 1
                If Chk_Ext_VchType1.GetItemChecked(i) Then
                    SelectedVoucher2.Add(Chk_Ext_VchType1.Items(i).ToString())
                End If
            Next
            If SelectedVoucher2.Count = 0 Then
                MessageBox.Show("Please Select any voucher type to perform.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
        End If
        Try
            BillWise_GetVouchers(StartingYear, EndingYear, "")
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End Try
        Optimise_Code4()
        Optimise_Code5()
        If DGV_DisplayMonthWise.RowCount = 0 Then
            Tr_Bal = "Yes"
            Exit Sub
        End If
        ShtReadyToAddStatus = "Yes"
        Tr_Bal = "No"
        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            Try
                SheetFileName = Monthly_ShtName
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
                SheetFileName = Monthly_ShtName & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            End Try
            Dim Sht = Globals.ThisAddIn.Application.ActiveSheet
            Dim Data(DGV_DisplayMonthWise.RowCount, DGV_DisplayMonthWise.ColumnCount - 1) As Object
            For c As Integer = 0 To DGV_DisplayMonthWise.ColumnCount - 1
                Data(0, c) = DGV_DisplayMonthWise.Columns(c).HeaderText
                For r As Integer = 0 To DGV_DisplayMonthWise.RowCount - 1
                    Data(r + 1, c) = DGV_DisplayMonthWise.Rows(r).Cells(c).Value
                Next
            Next
            Sht.Range(Sht.Cells(1, 1), Sht.Cells(DGV_DisplayMonthWise.RowCount + 1, DGV_DisplayMonthWise.ColumnCount)).Value = Data
            Sht.Tab.ColorIndex = 33
            Sht.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Sht.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Sht.Rows(1).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Sht.Rows(1).Font.Bold = True
            Sht.Columns.AutoFit()
            Sht.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
            Sht.Cells(1, 1).Select()
            Optimise_Code6()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finishes a month sheet (the active sheet): amounts in Comma style and right-aligned, due
    ''' dates as dates, the Party/Narration/Parent/PrimaryGroup columns dropped when their option is
    ''' unticked, and the temporary XML file deleted. Each step has its own Try.
    ''' </summary>
    Private Sub Optimise_Code6()
        Dim Sht = Globals.ThisAddIn.Application.ActiveSheet
        Try
            For c As Integer = Sht.UsedRange.Columns.Count To 1 Step -1
                Dim Head As String = CStr(Sht.Cells(1, c).Value)
                If (Head = "PartyLedgerName" And Chk_PartyName3.Checked = False) Or (Head = "Narration" And Chk_Narration3.Checked = False) Or
                   (Head = "Parent" And Chk_Mon_Parent.Checked = False) Or (Head = "PrimaryGroup" And Chk_Mon_PriGrp.Checked = False) Then
                    Sht.Columns(c).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            For c As Integer = 1 To Sht.UsedRange.Columns.Count
                Dim Head As String = CStr(Sht.Cells(1, c).Value)
                If Head = "Debit" Or Head = "Credit" Or Head.StartsWith("BW_") Then
                    Sht.Columns(c).Style = "Comma"
                    Sht.Columns(c).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ElseIf Head.StartsWith("DueDate") Then
                    Sht.Columns(c).NumberFormat = "m/d/yyyy"
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
            End If
        Catch ex As Exception
        End Try
        Sht.Cells(1, 1).Select()
    End Sub

    ''' <summary>Debit, Credit and the bill amount columns of the active sheet in Accounting format.</summary>
    Private Sub ChangesColumnAsAccountingFormat()
        Dim Sht = Globals.ThisAddIn.Application.ActiveSheet
        For c As Integer = 1 To Sht.UsedRange.Columns.Count
            Dim Head As String = CStr(Sht.Cells(1, c).Value)
            If Head = "Debit" Or Head = "Credit" Or Head.StartsWith("BW_") Then
                Sht.Columns(c).NumberFormat = "_(* #,##0.00_);_(* (#,##0.00);_(* ""-""??_);_(@_)"
            End If
        Next
    End Sub

End Class
