' Builds three master sheets in the active workbook: the open company's particulars and the stock
' price list come from ODBC queries, and outward sales vouchers come from an XML export request.
' Each routine hides screen updates, shows the progress window, and fills an Object array whose
' row 0 holds the headers. It then sets GFName and hands the array to MasterInfo_WriteSheet, which
' adds and formats the sheet. GSTR1_Details depends on the shared RequestXML being set before
' Response_TallyRequest runs. The ODBC routines open their connection through
' MasterInfo_OdbcConnection.
Imports System.IO
Imports System.Xml
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>The ODBC connection of the process bitness, as the other master routines open it.</summary>
    Private Function MasterInfo_OdbcConnection() As OdbcConnection
        ' IntPtr.Size is 4 only in a 32-bit process. ODBC DSNs are registered per bitness, so the
        ' DSN whose driver matches the running Excel is chosen.
        If IntPtr.Size = 4 Then
            Return New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Return New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
    End Function

    ''' <summary>
    ''' Writes Data (row 0 the headers) to a new sheet "Mst_" + SheetName, laid out as the other
    ''' master sheets: bold centred header, frozen first row, autofilter, green tab.
    ''' </summary>
    Private Sub MasterInfo_WriteSheet(ByVal SheetName As String, ByVal Data As Object(,))
        ' Every later step works on ActiveSheet, so Sheets.Add must come first because it makes
        ' the new sheet the active one.
        Dim cn = Globals.ThisAddIn.Application
        cn.ActiveWorkbook.Sheets.Add()
        Try
            cn.ActiveSheet.Name = "Mst_" & SheetName
        Catch ex As Exception
            ' Renaming throws when the workbook already has a sheet of that name. The fallback
            ' appends the current second (0 to 59), e.g. "Mst_CompanyInfo_37".
            cn.ActiveSheet.Name = "Mst_" & SheetName & "_" & Now.Second
        End Try
        Try
            Delimiters()
        Catch ex As Exception
        End Try
        Dim Sht = cn.ActiveSheet
        ' The target range is sized from the array bounds, e.g. a 19 by 2 array fills A1:B19, and
        ' one Value assignment writes every cell. Data needs at least one row and one column.
        Sht.Range(Sht.Cells(1, 1), Sht.Cells(Data.GetLength(0), Data.GetLength(1))).Value = Data
        Sht.Tab.ColorIndex = 4
        Sht.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
        Sht.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Sht.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Sht.Cells(1, 1).EntireRow.Font.Bold = True
        Sht.Columns.AutoFit()
        ' FreezePanes freezes above the selected row, so selecting row 2 keeps only the header row
        ' fixed.
        Sht.Rows(2).Select()
        cn.ActiveWindow.FreezePanes = True
        Try
            cn.Range("A1").Select()
            ' AutoFilter from A1 covers the contiguous block around it, header plus data.
            cn.Selection.AutoFilter()
        Catch ex As Exception
        End Try
        ' Both calls sit in their own Try, so a failure there still leaves the sheet written and
        ' formatted.
        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        Sht.Cells(1, 1).Select()
    End Sub

    ''' <summary>
    ''' General Info, Company Info: the open company's particulars (StatCompanyOperations, as
    ''' GettingActiveFinYearStart reads them) as Particulars/Details rows on sheet Mst_CompanyInfo.
    ''' </summary>
    Public Sub Company_Info()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        WINCER_PF.processThread.Show("Extracting Company Info...Please Wait")
        Dim tbl As New DataTable
        Try
            Dim Con As OdbcConnection = MasterInfo_OdbcConnection()
            Con.Open()
            ' The 18 aliases become the DataTable's column names, and these become the Particulars
            ' labels on the sheet.
            Dim da As New OdbcDataAdapter("Select $Name as [Name],$BasicCompanyFormalName as [Company Name],$Address as [Address],$StateName as [State],$CountryName as [Country],$PINCode as [PIN],$PhoneNumber as [Phone Number],$MobileNumbers as [Mobile Numbers],$EMail as [EMail],$StartingFrom as [Starting From],$BooksFrom as [Books From],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$CompanyNumber as [Company Number in Tally],$_DBName as [Database Name],$StatutoryVersion as [Statutory Version of Tally],$UserAccountIds as [User Account Ids],$ConnectName as [Connect Name] From StatCompanyOperations", Con)
            da.Fill(tbl)
            Con.Close()
        Catch ex As Exception
            ' Any failure while opening or querying ends here, before a sheet is added. It is
            ' reported as the accounting server not being open.
            HttpReplace()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        GFName = "GeneralInfo_CompanyInfo"
        ' The single result row is transposed into two columns. Its 18 fields give a 19 by 2
        ' array, whose row 0 is the Particulars/Details header.
        Dim Data(tbl.Columns.Count, 1) As Object
        Data(0, 0) = "Particulars"
        Data(0, 1) = "Details"
        For c As Integer = 0 To tbl.Columns.Count - 1
            Data(c + 1, 0) = tbl.Columns(c).ColumnName
            ' Only the first row is read. With no rows, or with a DBNull value, the Details cell
            ' is left Nothing and shows as blank.
            If tbl.Rows.Count > 0 AndAlso Not IsDBNull(tbl.Rows(0)(c)) Then Data(c + 1, 1) = tbl.Rows(0)(c)
        Next
        MasterInfo_WriteSheet("CompanyInfo", Data)
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' GST, GSTR1 Details: the outward supplies one row per sales voucher of the current period
    ''' (Sales Vouchers export): invoice, party, GSTIN, place of supply, taxable value and the
    ''' integrated, central and state tax ledgers' amounts, on sheet Mst_GSTR1_Details.
    ''' </summary>
    Sub GSTR1_Details()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        WINCER_PF.processThread.Show("Extracting GSTR-1 Details...Please Wait")
        Dim ResponseXML As String = Nothing
        Try
            ' RequestXML is shared state that Response_TallyRequest sends, so it must be assigned
            ' before the call. The envelope asks for the Sales Vouchers report in XML.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ResponseXML = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' Comparing a String to Nothing with = is also true for an empty string, so both a null
        ' and an empty response end here without a sheet.
        If ResponseXML = Nothing Then
            EndProgressBar()
            Exit Sub
        End If
        ' ChrW(5) is a control character that XML 1.0 does not allow, so it is turned into a space
        ' before parsing.
        ResponseXML = ResponseXML.Replace(ChrW(5), " ")
        Dim Doc As New XmlDocument()
        Try
            Doc.Load(New StringReader(ResponseXML))
        Catch ex As Exception
            ' When parsing from the string fails, GetNewXMLFile is given the response and the file
            ' at this path is loaded instead.
            GetNewXMLFile(ResponseXML)
            Doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
        End Try
        Dim Headers As String() = {"Date", "VoucherType", "InvoiceNo", "PartyName", "PartyGSTIN", "GSTRegistrationType", "PlaceOfSupply", "InvoiceValue", "TaxableValue", "IGST", "CGST", "SGST", "Cess"}
        Dim Rows As New List(Of Object())
        For Each Vch As XmlNode In Doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
            Dim Row(Headers.Length - 1) As Object
            ' Get1 returns "" for a missing child tag, so absent fields become blank cells instead
            ' of null references.
            Dim Get1 = Function(Name As String) If(Vch.SelectSingleNode(Name) Is Nothing, "", Vch.SelectSingleNode(Name).InnerText)
            If LCase(Get1("ISCANCELLED")) = "yes" Then Continue For
            Dim D As String = Get1("DATE")
            ' DATE is read as yyyymmdd, e.g. "20230415" becomes 15 Apr 2023, serial 45031. Any
            ' other length leaves the cell empty.
            If D.Length = 8 Then Row(0) = New Date(CInt(D.Substring(0, 4)), CInt(D.Substring(4, 2)), CInt(D.Substring(6, 2))).ToOADate
            Row(1) = Get1("VOUCHERTYPENAME")
            Row(2) = Get1("VOUCHERNUMBER")
            Row(3) = Get1("PARTYLEDGERNAME")
            Row(4) = Get1("PARTYGSTIN")
            Row(5) = Get1("GSTREGISTRATIONTYPE")
            Row(6) = Get1("PLACEOFSUPPLY")
            Dim Taxable As Decimal = 0, IGST As Decimal = 0, CGST As Decimal = 0, SGST As Decimal = 0, Cess As Decimal = 0, Invoice As Decimal = 0
            ' The union takes ledger entries at both list names plus the accounting allocations
            ' nested under inventory entries, so item-invoice vouchers also contribute their sales
            ' ledgers.
            For Each Entry As XmlNode In Vch.SelectNodes("ALLLEDGERENTRIES.LIST|LEDGERENTRIES.LIST|ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                Dim LedName As String = If(Entry.SelectSingleNode("LEDGERNAME") Is Nothing, "", UCase(Entry.SelectSingleNode("LEDGERNAME").InnerText))
                ' Val reads only the leading number, and a missing AMOUNT counts as 0.
                Dim Amt As Decimal = CDec(Val(If(Entry.SelectSingleNode("AMOUNT") Is Nothing, "0", Entry.SelectSingleNode("AMOUNT").InnerText)))
                ' The order of the tests matters. The party ledger is matched first by exact
                ' upper-case name, and its amount is negated, e.g. -1180 adds 1180 to Invoice. Tax
                ' ledgers are matched next by substring, and every remaining ledger counts as
                ' taxable value.
                If LedName = UCase(CStr(Row(3))) Then
                    Invoice += -Amt
                ElseIf LedName.Contains("IGST") Or LedName.Contains("INTEGRATED") Then
                    IGST += Amt
                ElseIf LedName.Contains("CGST") Or LedName.Contains("CENTRAL TAX") Then
                    CGST += Amt
                ElseIf LedName.Contains("SGST") Or LedName.Contains("UTGST") Or LedName.Contains("STATE TAX") Then
                    SGST += Amt
                ElseIf LedName.Contains("CESS") Then
                    Cess += Amt
                Else
                    Taxable += Amt
                End If
            Next
            Row(7) = Invoice
            Row(8) = Taxable
            Row(9) = IGST
            Row(10) = CGST
            Row(11) = SGST
            Row(12) = Cess
            Rows.Add(Row)
        Next
        GFName = "GSTR1_Details"
        ' The array is sized Rows.Count + 1 by 13, so with no vouchers the sheet holds only the
        ' header row.
        Dim Data(Rows.Count, Headers.Length - 1) As Object
        For c As Integer = 0 To Headers.Length - 1
            Data(0, c) = Headers(c)
            For r As Integer = 0 To Rows.Count - 1
                Data(r + 1, c) = Rows(r)(c)
            Next
        Next
        MasterInfo_WriteSheet("GSTR1_Details", Data)
        Try
            ' Column A holds OLE date serials, so it needs a date format to read as dates. H:M are
            ' the six amount columns, InvoiceValue through Cess.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").NumberFormat = "dd-mm-yyyy"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:M").Style = "Comma"
        Catch ex As Exception
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Inventory, Price List: the stock items' balances from the PriceList table (the fields of the
    ''' Inventory Balances job of the ribbon) on sheet Mst_Inventory_PriceList.
    ''' </summary>
    Public Sub Inventory_PriceList()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        WINCER_PF.processThread.Show("Extracting Price List...Please Wait")
        Dim tbl As New DataTable
        Try
            Dim Con As OdbcConnection = MasterInfo_OdbcConnection()
            Con.Open()
            Dim da As New OdbcDataAdapter("Select $Name as [Name],$Parent as [Parent],$_BaseUnits as [Base Units],$_OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_OpeningValue as [Opening Value],$_InwardValue as [Inward Value],$_OutwardValue as [Outward Value],$_ClosingValue as [Closing Value],$$Alias as [Alias] From PriceList", Con)
            da.Fill(tbl)
            Con.Close()
        Catch ex As Exception
            HttpReplace()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        GFName = "Inventory_PriceList"
        ' Row 0 holds the 10 column aliases and each result row follows one below. DBNull values
        ' stay Nothing, which gives empty cells.
        Dim Data(tbl.Rows.Count, tbl.Columns.Count - 1) As Object
        For c As Integer = 0 To tbl.Columns.Count - 1
            Data(0, c) = tbl.Columns(c).ColumnName
            For r As Integer = 0 To tbl.Rows.Count - 1
                If Not IsDBNull(tbl.Rows(r)(c)) Then Data(r + 1, c) = tbl.Rows(r)(c)
            Next
        Next
        MasterInfo_WriteSheet("Inventory_PriceList", Data)
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:I").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        Catch ex As Exception
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>The index sheet of the master sheets: the workbook index the report forms build through IndexSheet.</summary>
    Private Sub IndexSheet4MasterInfo()
        ' All the work is done by IndexSheet, which this routine calls with no arguments.
        IndexSheet()
    End Sub

    ''' <summary>
    ''' Called first by LM_PAN. Nothing in the form reads a value from it and no other code
    ''' tells what it should fetch, so it does no work.
    ''' </summary>
    Private Sub GetLetCode()
    End Sub

End Class
