Imports System.IO
Imports System.Xml

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cash Trans - Vouchers: every voucher of the period that moves a cash-in-hand ledger, one row
    ''' for each of its other ledger lines, on the sheet CashTransactions_Vch that
    ''' Extract_CashTransactionSummary reads (Particulars, Debit, Credit).
    ''' </summary>
    Private Sub CashTransactions()
        Dim Cash As List(Of String) = OdbcNames("Select $Name From ListofAllLedgers Where $_PrimaryGroup = 'Cash-in-Hand'")
        RegisterVouchers("CashTransactions_Vch", "Debit", "Credit", Function(VchType, Ledgers) Ledgers.Any(Function(l) Cash.Contains(l)),
                         Function(Ledger) Not Cash.Contains(Ledger))
    End Sub

    ''' <summary>
    ''' Sales Reg. - Vouchers: every ledger line of the period's vouchers of a sales type, the sales
    ''' lines under their stock items included, on the sheet SalesReg_Vouchers that Extract_OnlySales
    ''' reads (Particulars, DebitAmount, CreditAmount).
    ''' </summary>
    Private Sub Sales_ExtractNewLogic()
        Dim SalesTypes As List(Of String) = OdbcNames("Select $Name From VoucherType Where $Parent = 'Sales'")
        SalesTypes.Add("Sales")
        RegisterVouchers("SalesReg_Vouchers", "DebitAmount", "CreditAmount", Function(VchType, Ledgers) SalesTypes.Contains(VchType),
                         Function(Ledger) True)
    End Sub

    ''' <summary>
    ''' The vouchers of the period (Rb_Custom: Dtp_StartDate to Dtp_EndDate) that TakeVoucher accepts,
    ''' one row (Date, Particulars, VchType, VchNo, debit, credit) for each ledger line TakeLine
    ''' accepts, on a new sheet. The workbook is saved, as the summaries read the saved file.
    ''' </summary>
    Private Sub RegisterVouchers(ByVal SheetName As String, ByVal DebitHead As String, ByVal CreditHead As String,
                                 ByVal TakeVoucher As Func(Of String, List(Of String), Boolean), ByVal TakeLine As Func(Of String, Boolean))
        Dim Period As String = ""
        If Rb_Custom.Checked = True Then
            Period = "<SVFROMDATE TYPE=""Date"">" & Strings.Format(Dtp_StartDate.Value, "dd-MMM-yyyy") & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Strings.Format(Dtp_EndDate.Value, "dd-MMM-yyyy") & "</SVTODATE>"
        End If
        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES>" & Period & "<EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>Voucher</TYPE><FETCH>DATE,VOUCHERTYPENAME,VOUCHERNUMBER,ALLLEDGERENTRIES.LIST,ALLINVENTORYENTRIES.LIST</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
        Dim Reply As String = Response_TallyRequest()
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        Dim Doc As New XmlDocument
        Doc.Load(New StringReader(Reply.Replace(Chr(5), " ")))
        Dim Lines As New List(Of Object())
        For Each Vch As XmlNode In Doc.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
            Dim Entries As XmlNodeList = Vch.SelectNodes("ALLLEDGERENTRIES.LIST|ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
            Dim Ledgers As List(Of String) = Entries.Cast(Of XmlNode)().Select(Function(e) e.SelectSingleNode("LEDGERNAME").InnerText).ToList()
            If TakeVoucher(Vch.SelectSingleNode("VOUCHERTYPENAME").InnerText, Ledgers) = False Then Continue For
            Dim VchDate As String = Vch.SelectSingleNode("DATE").InnerText
            For Each Entry As XmlNode In Entries
                If TakeLine(Entry.SelectSingleNode("LEDGERNAME").InnerText) = False Then Continue For
                ' Negative amounts are debits, as in every reply of Tally.
                Dim Amount As Decimal = CDec(Val(Entry.SelectSingleNode("AMOUNT").InnerText))
                Lines.Add(New Object() {New Date(CInt(VchDate.Substring(0, 4)), CInt(VchDate.Substring(4, 2)), CInt(VchDate.Substring(6, 2))).ToOADate,
                                        Entry.SelectSingleNode("LEDGERNAME").InnerText, Vch.SelectSingleNode("VOUCHERTYPENAME").InnerText,
                                        Vch.SelectSingleNode("VOUCHERNUMBER").InnerText, If(Amount < 0, CObj(-Amount), Nothing), If(Amount > 0, CObj(Amount), Nothing)})
            Next
        Next
        Dim Data(Lines.Count, 5) As Object
        Dim Heads() As String = {"Date", "Particulars", "VchType", "VchNo", DebitHead, CreditHead}
        For c As Integer = 0 To 5
            Data(0, c) = Heads(c)
            For r As Integer = 0 To Lines.Count - 1
                Data(r + 1, c) = Lines(r)(c)
            Next
        Next
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveSheet)
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(SheetName)
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Sht.Range(Sht.Cells(1, 1), Sht.Cells(Lines.Count + 1, 6)).Value = Data
        Sht.Rows(1).Font.Bold = True
        Sht.Columns("A:A").NumberFormat = "dd-mm-yyyy"
        Sht.Columns("E:F").Style = "Comma"
        Sht.Columns.AutoFit()
        FreezeHeaderRow()
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
    End Sub

    ''' <summary>The first column of an ODBC query on the company's collections.</summary>
    Private Function OdbcNames(ByVal Query As String) As List(Of String)
        Return TallyQuery(Query).Rows.Cast(Of DataRow)().Select(Function(Row) Row(0).ToString).ToList()
    End Function

End Class
