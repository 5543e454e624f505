' Reads voucher sheets from the active Excel workbook into a table with one column per field,
' splits the rows into vouchers, and uses that split both to find repeated voucher numbers and to
' build one XML import request for the accounting program. ReadVoucherSheet fills columnOf with
' the sheet column of each recognised header. The duplicate check reuses columnOf together with
' each row's ExcelRow to colour cells in the sheet. GroupVouchers depends on the rows staying in
' sheet order, so its input must come straight from ReadVoucherSheet and must not be re-sorted.
' AmountOf and FirstOf supply the numeric and voucher-level values both callers read, while
' MasterNames queries master names over ODBC on its own.
Imports System.Data.Odbc
Imports System.Security
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The voucher sheets that the data-conversion previews write (a header row of Trans Id, Date,
''' LedgerName, VchType, VchNumber, Debit, Credit, Narration, cost-centre and bill columns, then one
''' row per ledger line, the lines of a voucher sharing their Trans Id): reading them, the
''' duplicate voucher number check and their import into the accounting program as vouchers.
''' </summary>
Public Module AccountingVoucherSheets

    ''' <summary>Header names a voucher sheet may use for each field.</summary>
    Private ReadOnly FieldHeaders As New Dictionary(Of String, String()) From {
        {"TransId", {"Trans Id", "TransId", "SlNo"}}, {"Date", {"Date", "Voucher Date", "TrDate"}},
        {"Ledger", {"LedgerName", "Ledger Name", "Led_Name", "Particulars"}}, {"VchType", {"VchType", "Voucher Type"}},
        {"VchNumber", {"VchNumber", "Voucher Number", "Voucher No"}}, {"Debit", {"Debit", "Dr Amount"}}, {"Credit", {"Credit", "Cr Amount"}},
        {"Narration", {"Narration"}}, {"CostCategory", {"Cost Category"}}, {"CostCentre", {"Cost Centre"}},
        {"CCDebit", {"CC Debit"}}, {"CCCredit", {"CC Credit"}}, {"BillType", {"BillType", "Bill Type"}},
        {"BillRef", {"Ref. Name", "Ref Name"}}, {"BillDebit", {"Bill Debit", "BW Debit"}}, {"BillCredit", {"Bill Credit", "BW Credit"}},
        {"CreditPeriod", {"CreditPeriod", "Credit Period"}}, {"Reference", {"Reference No", "Sales Ref No"}}}

    ''' <summary>
    ''' Reads a voucher sheet: one table row per sheet row below the header, with a column per field
    ''' found in the header row (Excel row number in "ExcelRow"). Columns not found stay empty.
    ''' </summary>
    Public Function ReadVoucherSheet(ByVal sheetName As String, Optional ByRef columnOf As Dictionary(Of String, Integer) = Nothing) As DataTable
        Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetName)
        Dim lastRow As Integer = sheet.UsedRange.Rows.Count
        Dim lastCol As Integer = sheet.UsedRange.Columns.Count
        ' columnOf is replaced by a new dictionary, so the caller receives it only through ByRef
        ' and any dictionary passed in is left untouched.
        columnOf = New Dictionary(Of String, Integer)
        For c As Integer = 1 To lastCol
            Dim head As String = Convert.ToString(sheet.Cells(1, c).Value).Trim()
            For Each kv As KeyValuePair(Of String, String()) In FieldHeaders
                ' A field keeps the first column whose trimmed header matches one of its names,
                ' ignoring case. If column 5 reads "voucher no" and column 9 reads "VchNumber",
                ' VchNumber maps to 5.
                If Not columnOf.ContainsKey(kv.Key) AndAlso kv.Value.Any(Function(h) String.Equals(h, head, StringComparison.OrdinalIgnoreCase)) Then columnOf(kv.Key) = c
            Next
        Next
        Dim dt As New DataTable
        dt.Columns.Add("ExcelRow", GetType(Integer))
        ' Every field gets a column even when its header is absent. An unfilled cell holds DBNull,
        ' whose ToString is "", so later code can read dr("CostCentre") and treat it as blank.
        For Each key As String In FieldHeaders.Keys
            dt.Columns.Add(key)
        Next
        ' Row 1 is the header, so data starts at row 2.
        For r As Integer = 2 To lastRow
            Dim dr As DataRow = dt.NewRow()
            dr("ExcelRow") = r
            Dim any As Boolean = False
            For Each kv As KeyValuePair(Of String, Integer) In columnOf
                Dim v As Object = sheet.Cells(r, kv.Value).Value
                ' Real date cells become short-date text in the current culture, so the import
                ' later parses Date from culture-formatted text.
                If TypeOf v Is Date Then
                    dr(kv.Key) = CDate(v).ToShortDateString()
                Else
                    dr(kv.Key) = Convert.ToString(v).Trim()
                End If
                If dr(kv.Key).ToString() <> "" Then any = True
            Next
            ' A row is kept only if some mapped cell is non-blank after trimming. ExcelRow still
            ' holds the true sheet row, so blank rows can be dropped without breaking the cell
            ' colouring.
            If any Then dt.Rows.Add(dr)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Splits the sheet rows into vouchers: consecutive rows with the same Trans Id, or, where no
    ''' Trans Id is given, the same date, voucher type and number.
    ''' </summary>
    Public Function GroupVouchers(ByVal dt As DataTable) As List(Of List(Of DataRow))
        Dim vouchers As New List(Of List(Of DataRow))
        Dim lastKey As String = Nothing
        For Each dr As DataRow In dt.Rows
            Dim key As String = dr("TransId").ToString()
            If key = "" Then key = dr("Date").ToString() & "|" & dr("VchType").ToString() & "|" & dr("VchNumber").ToString()
            ' Only consecutive equal keys join a voucher. Trans Ids 1, 1, 2, 1 give three vouchers
            ' of 2, 1 and 1 rows. With no Trans Id, the key is date|type|number.
            If vouchers.Count = 0 OrElse key <> lastKey Then vouchers.Add(New List(Of DataRow))
            vouchers(vouchers.Count - 1).Add(dr)
            lastKey = key
        Next
        Return vouchers
    End Function

    Public Function AmountOf(ByVal text As Object) As Decimal
        Dim amt As Decimal = 0
        ' A blank, non-numeric or DBNull value yields 0, so a line with no amount counts as zero.
        ' Parsing uses the current culture.
        If Not Decimal.TryParse(Convert.ToString(text), amt) Then amt = 0
        Return amt
    End Function

    ''' <summary>The first non-empty value of a field among the lines of a voucher.</summary>
    Public Function FirstOf(ByVal lines As List(Of DataRow), ByVal field As String) As String
        For Each dr As DataRow In lines
            ' Earlier lines win, so a voucher-level value may come from any line but the first
            ' non-blank one is used.
            If dr(field).ToString() <> "" Then Return dr(field).ToString()
        Next
        Return ""
    End Function

    ''' <summary>
    ''' True when every voucher number is used by one voucher of its type only. Otherwise the
    ''' number cells of the repeated vouchers are coloured and the user is told which they are.
    ''' </summary>
    Public Function NoDuplicateVoucherNumbers(ByVal sheetName As String) As Boolean
        Try
            Dim columnOf As Dictionary(Of String, Integer) = Nothing
            Dim dt As DataTable = ReadVoucherSheet(sheetName, columnOf)
            ' With no number column there is nothing to compare, so the check passes.
            If Not columnOf.ContainsKey("VchNumber") Then Return True
            Dim seen As New Dictionary(Of String, List(Of List(Of DataRow)))
            For Each v As List(Of DataRow) In GroupVouchers(dt)
                Dim number As String = FirstOf(v, "VchNumber")
                ' Vouchers without a number are never reported as repeats.
                If number = "" Then Continue For
                ' The key joins type and number, so "Sales No. 5" and "Payment No. 5" are
                ' distinct. Keys compare case-sensitively.
                Dim key As String = FirstOf(v, "VchType") & " No. " & number
                If Not seen.ContainsKey(key) Then seen(key) = New List(Of List(Of DataRow))
                seen(key).Add(v)
            Next
            ' A key with two or more groups counts as repeated. This includes one Trans Id whose
            ' rows GroupVouchers split into two groups.
            Dim dups As List(Of String) = seen.Where(Function(kv) kv.Value.Count > 1).Select(Function(kv) kv.Key).ToList()
            If dups.Count = 0 Then Return True
            Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetName)
            For Each key As String In dups
                For Each v As List(Of DataRow) In seen(key)
                    For Each dr As DataRow In v
                        ' Every row of each repeated voucher is coloured in the number column,
                        ' even rows whose own number cell is blank.
                        sheet.Cells(CInt(dr("ExcelRow")), columnOf("VchNumber")).Interior.Color = 65535
                    Next
                Next
            Next
            ' At most 20 keys are listed, followed by "..." when there are more.
            MessageBox.Show("The same voucher number is used by more than one voucher:" & vbNewLine & String.Join(vbNewLine, dups.Take(20)) &
                            If(dups.Count > 20, vbNewLine & "...", ""), "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Catch ex As Exception
            ' Any exception while reading or colouring returns True, so the caller goes on as if
            ' no repeats were found.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Imports the vouchers of a voucher sheet (the active sheet when none is named) into the
    ''' accounting program in one Import Data request: each line a ledger entry, debits negative,
    ''' with its cost-centre and bill allocations. The reply's counts and line errors are shown.
    ''' </summary>
    Public Sub PostAccountingVoucherSheet(Optional ByVal sheetName As String = Nothing)
        ' Failures not handled by the inner blocks end the sub with no message.
        Try
            If String.IsNullOrEmpty(sheetName) Then sheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim dt As DataTable = ReadVoucherSheet(sheetName)
            Dim xml As New StringBuilder
            xml.Append("<ENVELOPE><HEADER><TALLYREQUEST>Import Data</TALLYREQUEST></HEADER><BODY><IMPORTDATA><REQUESTDESC><REPORTNAME>Vouchers</REPORTNAME></REQUESTDESC><REQUESTDATA>")
            Dim count As Integer = 0
            For Each v As List(Of DataRow) In GroupVouchers(dt)
                ' Escape also turns quotes into entities, so the same value can sit inside the
                ' VCHTYPE attribute and the element.
                Dim vchType As String = SecurityElement.Escape(FirstOf(v, "VchType"))
                Dim vchDate As String = ""
                Try
                    ' A date that can't be converted leaves DATE empty instead of stopping the
                    ' import.
                    vchDate = GlobalFunctions.CurrentDate_For_Date_format(FirstOf(v, "Date")).ToString("yyyyMMdd")
                Catch ex As Exception
                End Try
                xml.Append("<TALLYMESSAGE xmlns:UDF=""TallyUDF""><VOUCHER VCHTYPE=""" & vchType & """ ACTION=""Create"">")
                xml.Append("<DATE>" & vchDate & "</DATE><VOUCHERTYPENAME>" & vchType & "</VOUCHERTYPENAME>")
                xml.Append("<VOUCHERNUMBER>" & SecurityElement.Escape(FirstOf(v, "VchNumber")) & "</VOUCHERNUMBER>")
                xml.Append("<PARTYLEDGERNAME>" & SecurityElement.Escape(FirstOf(v, "Ledger")) & "</PARTYLEDGERNAME>")
                xml.Append("<REFERENCE>" & SecurityElement.Escape(FirstOf(v, "Reference")) & "</REFERENCE>")
                xml.Append("<NARRATION>" & SecurityElement.Escape(FirstOf(v, "Narration")) & "</NARRATION>")
                For Each dr As DataRow In v
                    ' Lines without a ledger add no entry, but their cells can still have supplied
                    ' voucher-level values through FirstOf.
                    If dr("Ledger").ToString() = "" Then Continue For
                    ' Credit minus debit: debit 500 gives -500 with ISDEEMEDPOSITIVE Yes, and
                    ' credit 100 with debit 300 gives -200.
                    Dim amount As Decimal = AmountOf(dr("Credit")) - AmountOf(dr("Debit"))
                    xml.Append("<ALLLEDGERENTRIES.LIST><LEDGERNAME>" & SecurityElement.Escape(dr("Ledger").ToString()) & "</LEDGERNAME>")
                    xml.Append("<ISDEEMEDPOSITIVE>" & If(amount < 0, "Yes", "No") & "</ISDEEMEDPOSITIVE>")
                    ' Invariant culture keeps "." as the decimal separator whatever the user's
                    ' locale.
                    xml.Append("<AMOUNT>" & amount.ToString(Globalization.CultureInfo.InvariantCulture) & "</AMOUNT>")
                    If dr("CostCentre").ToString() <> "" Then
                        Dim cc As Decimal = AmountOf(dr("CCCredit")) - AmountOf(dr("CCDebit"))
                        ' When the cost-centre amounts net to zero, the allocation takes the whole
                        ' line amount. A debit-500 line with no CC figures allocates -500.
                        If cc = 0 Then cc = amount
                        xml.Append("<CATEGORYALLOCATIONS.LIST><CATEGORY>" & SecurityElement.Escape(If(dr("CostCategory").ToString() = "", "Primary Cost Category", dr("CostCategory").ToString())) & "</CATEGORY>")
                        xml.Append("<COSTCENTREALLOCATIONS.LIST><NAME>" & SecurityElement.Escape(dr("CostCentre").ToString()) & "</NAME><AMOUNT>" & cc.ToString(Globalization.CultureInfo.InvariantCulture) & "</AMOUNT></COSTCENTREALLOCATIONS.LIST></CATEGORYALLOCATIONS.LIST>")
                    End If
                    If dr("BillRef").ToString() <> "" Then
                        Dim bill As Decimal = AmountOf(dr("BillCredit")) - AmountOf(dr("BillDebit"))
                        ' The bill amount follows the same rule, and a missing bill type becomes
                        ' "New Ref".
                        If bill = 0 Then bill = amount
                        xml.Append("<BILLALLOCATIONS.LIST><NAME>" & SecurityElement.Escape(dr("BillRef").ToString()) & "</NAME><BILLTYPE>" & SecurityElement.Escape(If(dr("BillType").ToString() = "", "New Ref", dr("BillType").ToString())) & "</BILLTYPE>")
                        xml.Append("<BILLCREDITPERIOD>" & SecurityElement.Escape(dr("CreditPeriod").ToString()) & "</BILLCREDITPERIOD><AMOUNT>" & bill.ToString(Globalization.CultureInfo.InvariantCulture) & "</AMOUNT></BILLALLOCATIONS.LIST>")
                    End If
                    xml.Append("</ALLLEDGERENTRIES.LIST>")
                Next
                xml.Append("</VOUCHER></TALLYMESSAGE>")
                ' Each voucher counts, even one whose lines all lacked a ledger.
                count += 1
            Next
            xml.Append("</REQUESTDATA></IMPORTDATA></BODY></ENVELOPE>")
            ' Nothing is sent when the sheet gave no voucher.
            If count = 0 Then
                MessageBox.Show("No vouchers found in the sheet to import.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim reply As String
            Try
                ' The request travels through the shared RequestXML, so it must be set before
                ' Response_TallyRequest runs. Any exception in these calls shows the connection
                ' message.
                GlobalVariable1.RequestXML = xml.ToString()
                reply = GlobalVariable1.Response_TallyRequest()
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
                MessageBox.Show("Unable to connect to Tally. Please check that Tally is running.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            ' tagOf returns "" when the tag is absent, and the non-greedy match takes the first
            ' occurrence.
            Dim tagOf = Function(tag As String) Regex.Match(reply, "<" & tag & ">(.*?)</" & tag & ">").Groups(1).Value
            Dim summary As String = "Created : " & tagOf("CREATED") & vbNewLine & "Altered : " & tagOf("ALTERED") & vbNewLine & "Errors : " & tagOf("ERRORS")
            ' Line errors are entity-decoded and capped at 20. Any error switches the message to
            ' the error icon.
            Dim errs As String = String.Join(vbNewLine, Regex.Matches(reply, "<LINEERROR>(.*?)</LINEERROR>").Cast(Of Match)().Select(Function(m) System.Net.WebUtility.HtmlDecode(m.Groups(1).Value)).Take(20))
            MessageBox.Show(summary & If(errs = "", "", vbNewLine & vbNewLine & errs), "Vouchers", MessageBoxButtons.OK,
                            If(errs = "", MessageBoxIcon.Information, MessageBoxIcon.Error))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Names of one kind of master in the accounting program ("Ledger", "VoucherType").</summary>
    Public Function MasterNames(ByVal collection As String) As HashSet(Of String)
        ' The set ignores case, so names differing only in case collapse to one entry and lookups
        ' ignore case as well.
        Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim tconn As OdbcConnection = Nothing
        ' IntPtr.Size 4 means a 32-bit process, and the data source name is chosen to match the
        ' process bitness.
        If IntPtr.Size = 4 Then
            tconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        Else
            tconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Using tconn
            tconn.Open()
            ' The collection name is placed directly into the query text, so it must be a
            ' collection the driver knows, such as "Ledger".
            Dim tcmd As New OdbcCommand("Select $Name From " & collection, tconn)
            Dim tdr As OdbcDataReader = tcmd.ExecuteReader()
            While tdr.Read
                ' Repeated names are absorbed by the HashSet.
                names.Add(tdr(0).ToString())
            End While
        End Using
        Return names
    End Function

End Module
