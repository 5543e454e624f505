Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The voucher collection of the period (only the vouchers of LedgerName when one is given), as
    ''' CostCentre_Transaction and the Optimise_Code parsers read it: VOUCHER nodes with their
    ''' ALLLEDGERENTRIES.LIST and the cost-centre allocations under them.
    ''' </summary>
    Private Function CC_VoucherRequest(ByVal FromDate As Date, ByVal ToDate As Date, ByVal LedgerName As String) As String
        Dim ChildOf As String = ""
        If LedgerName <> "" Then
            ChildOf = "<CHILDOF>""" & LedgerName.Replace("&", "&amp;").Replace("""", "") & """</CHILDOF>"
        End If
        Return "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Cost Centre Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">" & Strings.Format(FromDate, "dd-MMM-yyyy") & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Strings.Format(ToDate, "dd-MMM-yyyy") & "</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Cost Centre Vouchers"" ISMODIFY=""No""><TYPE>" & If(LedgerName <> "", "VOUCHERS:LEDGER", "Voucher") & "</TYPE>" & ChildOf & "<FETCH>DATE,VOUCHERTYPENAME,VOUCHERNUMBER,PARTYLEDGERNAME,NARRATION,ALLLEDGERENTRIES.LIST,ALLINVENTORYENTRIES.LIST</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
    End Function

    ''' <summary>Sends the request and leaves the reply in responseFromTallyServer (Nothing when there is none).</summary>
    Private Sub CC_Request(ByVal FromDate As Date, ByVal ToDate As Date, ByVal LedgerName As String)
        RequestXML = CC_VoucherRequest(FromDate, ToDate, LedgerName)
        responseFromTallyServer = Nothing
        responseFromTallyServer = Response_TallyRequest()
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The VOUCHER nodes of responseFromTallyServer, or an empty list when the reply cannot be read.</summary>
    Private Function CC_Vouchers() As XmlNodeList
        Dim doc As New XmlDocument()
        If responseFromTallyServer = Nothing Then
            doc.LoadXml("<ENVELOPE/>")
            Return doc.SelectNodes("/ENVELOPE/VOUCHER")
        End If
        responseFromTallyServer = New Regex("&#13;&#10;|&#10;|&#13;|&quot;").Replace(responseFromTallyServer, "").Replace(Chr(5), Space(1))
        Try
            doc.Load(New StringReader(responseFromTallyServer))
        Catch ex As Exception
            GetNewXMLFile(responseFromTallyServer)
            doc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
        End Try
        Return doc.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
    End Function

    Private Function CC_Text(ByVal Node As XmlNode, ByVal Name As String) As String
        Dim n As XmlNode = Node.SelectSingleNode(Name)
        If n Is Nothing Then Return ""
        Return n.InnerText.Trim()
    End Function

    ''' <summary>The index of the first column of Grid headed by one of the names, or -1.</summary>
    Private Function CC_Col(ByVal Grid As DataGridView, ByVal ParamArray Headers() As String) As Integer
        For Each h As String In Headers
            For c As Integer = 0 To Grid.ColumnCount - 1
                If Grid.Columns(c).HeaderText = h Then Return c
            Next
        Next
        Return -1
    End Function

    ''' <summary>Puts an amount of the reply in its debit (negative) or credit cell, as a plain number.</summary>
    Private Sub CC_Amount(ByVal Row As DataGridViewRow, ByVal DrCol As Integer, ByVal CrCol As Integer, ByVal AmountText As String)
        If AmountText.Contains("=") Then AmountText = AmountText.Substring(AmountText.LastIndexOf("=") + 1)
        Dim Amt As Double = Val(New Regex("[^0-9.\-]").Replace(AmountText, ""))
        If Amt < 0 And DrCol >= 0 Then
            Row.Cells(DrCol).Value = -Amt
        ElseIf Amt > 0 And CrCol >= 0 Then
            Row.Cells(CrCol).Value = Amt
        End If
    End Sub

    ''' <summary>
    ''' Appends one row per ledger line of the vouchers to Grid, each value in the column its header
    ''' names (the grids of this form head them Date, Ledger Name, VoucherType, VoucherNumber, Debit,
    ''' Credit, Party Ledger Name, Narration and, per cost centre, CategoryN, CostCentreN, DebitN and
    ''' CreditN, in varying orders). Ledgers limits the lines to those ledgers (none: every line).
    ''' OnlyWithCC keeps only lines carrying cost centres; WholeVoucher keeps every line of a voucher
    ''' that has a kept line. Centres limits the allocations to those categories or cost centres.
    ''' </summary>
    Private Sub CC_FillGrid(ByVal Grid As DataGridView, ByVal Vouchers As XmlNodeList, ByVal Ledgers As ArrayList, ByVal OnlyWithCC As Boolean, ByVal WholeVoucher As Boolean, ByVal Centres As ArrayList)
        Dim DateCol As Integer = CC_Col(Grid, "Date")
        Dim LedCol As Integer = CC_Col(Grid, "Ledger Name", "LedgerName")
        Dim TypeCol As Integer = CC_Col(Grid, "VoucherType", "Vch Type", "Voucher Type")
        Dim NoCol As Integer = CC_Col(Grid, "VoucherNumber", "Vch Number", "Voucher Number")
        Dim DrCol As Integer = CC_Col(Grid, "Debit")
        Dim CrCol As Integer = CC_Col(Grid, "Credit")
        Dim PartyCol As Integer = CC_Col(Grid, "Party Ledger Name", "PartyLedgerName")
        Dim NarrCol As Integer = CC_Col(Grid, "Narration")
        For Each Vch As XmlNode In Vouchers
            If CC_Text(Vch, "ISOPTIONAL") = "Yes" Or CC_Text(Vch, "ISCANCELLED") = "Yes" Then Continue For
            Dim Lines As New List(Of XmlNode)
            For Each L As XmlNode In Vch.SelectNodes("ALLLEDGERENTRIES.LIST|LEDGERENTRIES.LIST|ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                Lines.Add(L)
            Next
            Dim Kept As New List(Of XmlNode)
            For Each L As XmlNode In Lines
                Dim Allocs As Integer = 0
                For Each A As XmlNode In L.SelectNodes("CATEGORYALLOCATIONS.LIST/COSTCENTREALLOCATIONS.LIST")
                    If Centres Is Nothing OrElse Centres.Contains(CC_Text(A, "NAME")) OrElse Centres.Contains(CC_Text(A.ParentNode, "CATEGORY")) Then Allocs += 1
                Next
                If Ledgers IsNot Nothing AndAlso Ledgers.Count > 0 AndAlso Ledgers.Contains(CC_Text(L, "LEDGERNAME")) = False Then Continue For
                If (OnlyWithCC Or Centres IsNot Nothing) AndAlso Allocs = 0 Then Continue For
                Kept.Add(L)
            Next
            If Kept.Count = 0 Then Continue For
            If WholeVoucher Then Kept = Lines
            Dim VchDate As String = CC_Text(Vch, "DATE")
            Try
                VchDate = Date.ParseExact(VchDate, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture).ToString("dd-MM-yyyy")
            Catch ex As Exception
            End Try
            For Each L As XmlNode In Kept
                Dim Row As DataGridViewRow = Grid.Rows(Grid.Rows.Add())
                If DateCol >= 0 Then Row.Cells(DateCol).Value = VchDate
                If LedCol >= 0 Then Row.Cells(LedCol).Value = CC_Text(L, "LEDGERNAME")
                If TypeCol >= 0 Then Row.Cells(TypeCol).Value = CC_Text(Vch, "VOUCHERTYPENAME")
                If NoCol >= 0 Then Row.Cells(NoCol).Value = CC_Text(Vch, "VOUCHERNUMBER")
                CC_Amount(Row, DrCol, CrCol, CC_Text(L, "AMOUNT"))
                If PartyCol >= 0 Then Row.Cells(PartyCol).Value = CC_Text(Vch, "PARTYLEDGERNAME")
                If NarrCol >= 0 Then Row.Cells(NarrCol).Value = CC_Text(Vch, "NARRATION")
                Dim g As Integer = 1
                For Each A As XmlNode In L.SelectNodes("CATEGORYALLOCATIONS.LIST/COSTCENTREALLOCATIONS.LIST")
                    If Centres IsNot Nothing AndAlso Centres.Contains(CC_Text(A, "NAME")) = False AndAlso Centres.Contains(CC_Text(A.ParentNode, "CATEGORY")) = False Then Continue For
                    Dim CatCol As Integer = CC_Col(Grid, "Category" & g)
                    If CatCol < 0 Then Exit For
                    Row.Cells(CatCol).Value = CC_Text(A.ParentNode, "CATEGORY")
                    Dim CentreCol As Integer = CC_Col(Grid, "CostCentre" & g, "Cost Centre" & g)
                    If CentreCol >= 0 Then Row.Cells(CentreCol).Value = CC_Text(A, "NAME")
                    CC_Amount(Row, CC_Col(Grid, "Debit" & g, "CC_Debit" & g), CC_Col(Grid, "Credit" & g, "CC_Credit" & g), CC_Text(A, "AMOUNT"))
                    g += 1
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the visible columns of Grid (header row first) to a new sheet after the active one,
    ''' named ShtName (made unique), formats it as the form's other report sheets and leaves it active.
    ''' Party and narration columns are left out when their Include box is unticked.
    ''' </summary>
    Private Sub CC_WriteSheet(ByVal Grid As DataGridView, ByVal ShtName As String, ByVal WithParty As Boolean, ByVal WithNarration As Boolean)
        Dim Cols As New List(Of Integer)
        For c As Integer = 0 To Grid.ColumnCount - 1
            If Grid.Columns(c).Visible = False Then Continue For
            Dim Head As String = Grid.Columns(c).HeaderText
            If (Head = "Party Ledger Name" Or Head = "PartyLedgerName") And WithParty = False Then Continue For
            If Head = "Narration" And WithNarration = False Then Continue For
            Cols.Add(c)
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
        Sht.Columns.AutoFit()
        Sht.Range("A1").Select()
    End Sub

    ''' <summary>Input tab, Transactions: the period's vouchers through CostCentre_Transaction, which reads its request from gReSecFld.</summary>
    Private Sub Transaction_CostCentre()
        gReSecFld = CC_VoucherRequest(Dtp_StartDate.Value, Dtp_EndDate.Value, "")
        CostCentre_Transaction()
    End Sub

    ''' <summary>Input tab, Vouchers: every line of the period's vouchers that carry cost centres, on sheet CC_Vouchers.</summary>
    Private Sub Vouchers_CostCentre()
        If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        DataGridView1.Rows.Clear()
        Try
            CC_Request(Dtp_StartDate.Value, Dtp_EndDate.Value, "")
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        CC_FillGrid(DataGridView1, CC_Vouchers(), Nothing, True, True, Nothing)
        If DataGridView1.RowCount = 0 Then
            EndProgressBar()
            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        CC_WriteSheet(DataGridView1, "CC_Vouchers", Chk_PartyLedgerName.Checked, Chk_Narration.Checked)
        Del_EmpCol()
        Add_Filter()
        FreezeHeaderRow()
    End Sub

    ''' <summary>Input tab, Ledgers: the ledger lines of the period that carry cost centres, on sheet CC_Ledgers.</summary>
    Private Sub CostCentre_Ledgers()
        If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        DGV_CCLedgers.Rows.Clear()
        Try
            CC_Request(Dtp_StartDate.Value, Dtp_EndDate.Value, "")
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        CC_FillGrid(DGV_CCLedgers, CC_Vouchers(), Nothing, True, False, Nothing)
        If DGV_CCLedgers.RowCount = 0 Then
            EndProgressBar()
            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        CC_WriteSheet(DGV_CCLedgers, "CC_Ledgers", Chk_PartyLedgerName.Checked, Chk_Narration.Checked)
        Del_EmpCol()
        Add_Filter()
        FreezeHeaderRow()
    End Sub

    ''' <summary>
    ''' Extract tab: the lines of the chosen ledgers (Ary_CostCentre) in the period, into
    ''' DGV_DisplayExt and a new sheet CC_Extract, left active for cmdOK's de-duplication.
    ''' WholeVoucher adds the other lines of their vouchers (CC_Extract_Vch).
    ''' </summary>
    Private Sub CC_ExtractLedgers(ByVal WholeVoucher As Boolean, ByVal ShtName As String)
        DGV_DisplayExt.Rows.Clear()
        Dim Ledgers As New ArrayList(Ary_CostCentre)
        If Ledgers.Count = 0 Then Ledgers.Add("")
        For Each Led As Object In Ledgers
            Try
                CC_Request(Ext_StrDate.Value, Ext_EndDate.Value, Led.ToString())
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            CC_FillGrid(DGV_DisplayExt, CC_Vouchers(), If(Led.ToString() = "", Nothing, New ArrayList({Led.ToString()})), WholeVoucher, WholeVoucher, Nothing)
        Next
        If DGV_DisplayExt.RowCount = 0 Then Exit Sub
        CC_WriteSheet(DGV_DisplayExt, ShtName, True, True)
    End Sub

    Private Sub CostCentre_Extraction()
        CC_ExtractLedgers(False, "CC_Extract")
    End Sub

    Private Sub CostCentre_Extraction_Vch()
        CC_ExtractLedgers(True, "CC_Extract_Vch")
    End Sub

    ''' <summary>
    ''' Cost-centre tab: the lines of CC_Ext_StrDate to CC_Ext_EndDate allocated to the chosen
    ''' categories or cost centres (Ary_SelectedCostCentreList), on sheet CC_CostCentres.
    ''' </summary>
    Private Sub CostCentre_Tab()
        CC_DGV_DisplayExt.Rows.Clear()
        Try
            CC_Request(CC_Ext_StrDate.Value, CC_Ext_EndDate.Value, "")
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        CC_FillGrid(CC_DGV_DisplayExt, CC_Vouchers(), Nothing, True, False, If(Ary_SelectedCostCentreList.Count = 0, Nothing, Ary_SelectedCostCentreList))
        EndProgressBar()
        If CC_DGV_DisplayExt.RowCount = 0 Then
            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        CC_WriteSheet(CC_DGV_DisplayExt, "CC_CostCentres", True, True)
        Del_EmpCol()
        Add_Filter()
        FreezeHeaderRow()
    End Sub

    ''' <summary>
    ''' One month of the monthly tab: the vouchers of that month of the financial year in
    ''' M_CC_Txt_FinYear for each chosen ledger (M_Ary_CostCentre; none: all vouchers), parsed by the
    ''' month's Optimise_Code set into M_DGV_DisplayExt, written to a sheet named after the month
    ''' and finished by the set's last routine. Months go two by two over the six sets; the fifth set
    ''' has no cleaning routine of its own and uses the sixth one's, which does the same work.
    ''' </summary>
    Private Sub MonthCostCentre(ByVal MonthNo As Integer)
        Dim Yr As Integer = CInt(Val(M_CC_Txt_FinYear.Text)) + If(MonthNo < 4, 1, 0)
        Dim FromDate As New Date(Yr, MonthNo, 1)
        Dim ToDate As Date = FromDate.AddMonths(1).AddDays(-1)
        Dim SetNo As Integer = ((MonthNo + 8) Mod 12) \ 2
        M_DGV_DisplayExt.Rows.Clear()
        Ary_TransWithoutCC_Month.Clear()
        Dim Ledgers As New ArrayList(M_Ary_CostCentre)
        If Ledgers.Count = 0 Then Ledgers.Add("")
        For Each Led As Object In Ledgers
            Ledger = Led.ToString()
            Try
                CC_Request(FromDate, ToDate, Ledger)
            Catch ex As Exception
                MessageBox.Show("No response received from Tally", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            If responseFromTallyServer = Nothing Then Continue For
            Select Case SetNo
                Case 0 : Optimise_Code1()
                Case 1 : Optimise_Code4()
                Case 2 : Optimise_Code7()
                Case 3 : Optimise_Code10()
                Case 4 : Optimise_Code13()
                Case Else : Optimise_Code16()
            End Select
        Next
        Select Case SetNo
            Case 0 : Optimise_Code2()
            Case 1 : Optimise_Code5()
            Case 2 : Optimise_Code8()
            Case 3 : Optimise_Code11()
            Case Else : Optimise_Code17()
        End Select
        If M_DGV_DisplayExt.RowCount = 0 Then Exit Sub
        CC_WriteSheet(M_DGV_DisplayExt, MonthName(MonthNo, True) & "_" & Yr, True, True)
        Select Case SetNo
            Case 0 : Optimise_Code3()
            Case 1 : Optimise_Code6()
            Case 2 : Optimise_Code9()
            Case 3 : Optimise_Code12()
            Case 4 : Optimise_Code15()
            Case Else : Optimise_Code18()
        End Select
    End Sub

    Private Sub CostCentre_Apr()
        MonthCostCentre(4)
    End Sub
    Private Sub CostCentre_May()
        MonthCostCentre(5)
    End Sub
    Private Sub CostCentre_Jun()
        MonthCostCentre(6)
    End Sub
    Private Sub CostCentre_Jul()
        MonthCostCentre(7)
    End Sub
    Private Sub CostCentre_Aug()
        MonthCostCentre(8)
    End Sub
    Private Sub CostCentre_Sep()
        MonthCostCentre(9)
    End Sub
    Private Sub CostCentre_Oct()
        MonthCostCentre(10)
    End Sub
    Private Sub CostCentre_Nov()
        MonthCostCentre(11)
    End Sub
    Private Sub CostCentre_Dec()
        MonthCostCentre(12)
    End Sub
    Private Sub CostCentre_Jan()
        MonthCostCentre(1)
    End Sub
    Private Sub CostCentre_Feb()
        MonthCostCentre(2)
    End Sub
    Private Sub CostCentre_Mar()
        MonthCostCentre(3)
    End Sub

End Class
