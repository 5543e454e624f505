' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): import requests for
' masters and vouchers, applied to the MariaDB tables and answered with CREATED/ALTERED/ERRORS counts
' (old "Import Data" requests get a RESPONSE, new "Import" requests an ENVELOPE) and a LINEERROR for
' each object refused.
Imports System.Data
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace XmlServer
    ''' <summary>
    ''' Each child element of each TALLYMESSAGE under BODY is applied in its own transaction through
    ''' Master or Voucher and counted, and the counts and refusal messages go both to the log and
    ''' into the reply. Unlike the real program, which imports a master's nested lists, Master keeps
    ''' only simple child elements, ADDRESS.LIST and a .LIST holding a single element, and silently
    ''' skips every other nested element.
    ''' </summary>
    Public Module Importer
        Private ReadOnly Tables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"LEDGER", "tl_ledger"}, {"GROUP", "tl_group"}, {"STOCKITEM", "tl_stockitem"}, {"STOCKGROUP", "tl_stockgroup"},
            {"STOCKCATEGORY", "tl_stockcategory"}, {"COSTCENTRE", "tl_costcentre"}, {"COSTCATEGORY", "tl_costcategory"},
            {"VOUCHERTYPE", "tl_vouchertype"}, {"UNIT", "tl_unit"}, {"GODOWN", "tl_godown"}, {"ATTENDANCETYPE", "tl_attendancetype"}}

        ''' <summary>Where a master's PARENT (or other field) must name an existing master.</summary>
        Private ReadOnly Refs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"LEDGER.$Parent", "tl_group"}, {"GROUP.$Parent", "tl_group"}, {"STOCKITEM.$Parent", "tl_stockgroup"},
            {"STOCKGROUP.$Parent", "tl_stockgroup"}, {"COSTCENTRE.$Parent", "tl_costcentre"}, {"COSTCENTRE.$Category", "tl_costcategory"},
            {"STOCKITEM.$BaseUnits", "tl_unit"}, {"VOUCHERTYPE.$Parent", "tl_vouchertype"}, {"GODOWN.$Parent", "tl_godown"},
            {"ATTENDANCETYPE.$Parent", "tl_attendancetype"}}

        Private Class Counts
            Public Created, Altered, Deleted, Combined, Ignored, Errors, LastVchId As Integer
            Public LineErrors As New List(Of String)
        End Class

        Public Function Apply(r As Req, db As Db) As String
            Dim n As New Counts
            For Each msg As XmlElement In r.Doc.DocumentElement.SelectNodes("BODY//TALLYMESSAGE")
                For Each o As XmlElement In msg.ChildNodes.OfType(Of XmlElement)()
                    Dim err As String = Nothing
                    Try
                        db.Begin()
                        If o.Name = "VOUCHER" Then
                            err = Voucher(o, db, n)
                        ElseIf Tables.ContainsKey(o.Name) Then
                            err = Master(o, db, n, r.V("IMPORTDUPS"))
                        Else
                            n.Ignored += 1
                        End If
                        If err Is Nothing Then db.Commit() Else db.Rollback()
                    Catch ex As Exception
                        If db.Tx IsNot Nothing Then db.Rollback()
                        err = ex.Message
                    End Try
                    If err IsNot Nothing Then n.Errors += 1 : n.LineErrors.Add(err)
                Next
            Next
            WriteLog(r, n)
            Dim body = "<CREATED>" & n.Created & "</CREATED><ALTERED>" & n.Altered & "</ALTERED><DELETED>" & n.Deleted & "</DELETED><LASTVCHID>" & n.LastVchId &
                "</LASTVCHID><LASTMID>0</LASTMID><COMBINED>" & n.Combined & "</COMBINED><IGNORED>" & n.Ignored & "</IGNORED><ERRORS>" & n.Errors &
                "</ERRORS><CANCELLED>0</CANCELLED>"
            Dim errs = String.Concat(n.LineErrors.Select(Function(e) "<LINEERROR>" & Security.SecurityElement.Escape(e) & "</LINEERROR>"))
            If r.Kind = "IMPORT DATA" Then Return "<RESPONSE>" & vbCrLf & body & errs & vbCrLf & "</RESPONSE>" & vbCrLf
            Dim head = "<ENVELOPE>" & vbCrLf & " <HEADER>" & vbCrLf & "  <VERSION>1</VERSION>" & vbCrLf & "  <STATUS>" & If(n.Errors = 0, "1", "0") & "</STATUS>" & vbCrLf & " </HEADER>" & vbCrLf & " <BODY>" & vbCrLf
            Dim result = "  <DATA>" & vbCrLf & errs & "   <IMPORTRESULT>" & body & "</IMPORTRESULT>" & vbCrLf & "  </DATA>" & vbCrLf
            If n.Errors = 0 Then Return head & "  <DESC></DESC>" & vbCrLf & result & " </BODY>" & vbCrLf & "</ENVELOPE>" & vbCrLf
            Return head & result & "  <DESC></DESC>" & vbCrLf & " </BODY>" & vbCrLf & "</ENVELOPE>" & vbCrLf
        End Function

        ''' <summary>Adds the request's counts and errors to the import log, tally.imp in the program's folder
        ''' (this server's own, which $$SysInfo reports as ApplicationPath).</summary>
        Private Sub WriteLog(r As Req, n As Counts)
            Dim lines As New List(Of String) From {
                Now.ToString("d-MMM-yyyy HH:mm:ss", Inv) & "  " & r.Kind & " " & r.Id & If(r.Company = "", "", " into " & r.Company),
                "Created: " & n.Created & "  Altered: " & n.Altered & "  Deleted: " & n.Deleted & "  Combined: " & n.Combined &
                "  Ignored: " & n.Ignored & "  Errors: " & n.Errors}
            lines.AddRange(n.LineErrors.Select(Function(e) "Error: " & e))
            Try
                IO.File.AppendAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tally.imp"), lines)
            Catch ex As Exception
                Console.Error.WriteLine("import log: " & ex.Message)
            End Try
        End Sub

        Public Function Refused(msg As String) As String
            Return "<RESPONSE><CREATED>0</CREATED><ALTERED>0</ALTERED><DELETED>0</DELETED><LASTVCHID>0</LASTVCHID><LASTMID>0</LASTMID><COMBINED>0</COMBINED><IGNORED>0</IGNORED><ERRORS>1</ERRORS><CANCELLED>0</CANCELLED><LINEERROR>" & Security.SecurityElement.Escape(msg) & "</LINEERROR></RESPONSE>"
        End Function

        Private Function Clean(s As String) As String
            Return New String(s.Where(Function(c) c >= " "c).ToArray()).Trim()
        End Function

        Private Function ObjName(o As XmlElement) As String
            Dim s = o.GetAttribute("NAME")
            If Clean(s) = "" Then s = Req.T(o, "NAME")
            If Clean(s) = "" Then s = Req.T(o, "LANGUAGENAME.LIST/NAME.LIST/NAME")
            Return Clean(s)
        End Function

        ''' <summary>An amount as the add-in writes it ("-1500", "1,500.00", "1500 Dr"); Dr comes out negative.</summary>
        Public Function ParseAmount(s As String) As Decimal
            s = Clean(s).Replace(",", "")
            Dim m = Regex.Match(s, "-?\d+(\.\d+)?")
            If Not m.Success Then Return 0
            Dim v = Decimal.Parse(m.Value, CultureInfo.InvariantCulture)
            If Regex.IsMatch(s, "\bDr\b", RegexOptions.IgnoreCase) Then v = -Math.Abs(v)
            If Regex.IsMatch(s, "\bCr\b", RegexOptions.IgnoreCase) Then v = Math.Abs(v)
            Return v
        End Function

        Private Function ParseDate(s As String) As Object
            Dim d = Req.ParseDate(Clean(s), Date.MinValue)
            If d = Date.MinValue Then Return DBNull.Value
            Return d
        End Function

        ''' <summary>A master: its simple child elements go into the table's columns of the same name.</summary>
        Private Function Master(o As XmlElement, db As Db, n As Counts, dups As String) As String
            Dim table = Tables(o.Name)
            Dim name = ObjName(o)
            Dim kind = o.Name.Substring(0, 1) & o.Name.Substring(1).ToLowerInvariant()
            If name = "" Then Return kind & ": no name given"
            Dim action = o.GetAttribute("ACTION").Trim().ToUpperInvariant()
            Dim exists = CInt(db.Scalar("SELECT COUNT(*) FROM " & table & " WHERE `$Name` = ?", name)) > 0
            If action = "DELETE" Then
                If Not exists Then Return kind & " '" & name & "' does not exist!"
                db.Exec("DELETE FROM " & table & " WHERE `$Name` = ?", name)
                n.Deleted += 1
                Return Nothing
            End If
            If action = "ALTER" AndAlso Not exists Then Return kind & " '" & name & "' does not exist!"
            Dim cols = db.Query("SELECT * FROM " & table & " LIMIT 0").Columns
            Dim values As New Dictionary(Of String, Object)
            For Each c As XmlElement In o.ChildNodes.OfType(Of XmlElement)()
                Dim col As DataColumn = Nothing
                If c.Name = "ADDRESS.LIST" Then
                    Dim lines = c.SelectNodes("ADDRESS").Cast(Of XmlNode)().Select(Function(a) Clean(a.InnerText)).ToList()
                    If cols.Contains("$Address1") Then
                        For i = 0 To Math.Min(lines.Count, 3) - 1 : values("$Address" & (i + 1)) = lines(i) : Next
                    ElseIf cols.Contains("$Address") Then
                        values("$Address") = String.Join(", ", lines)
                    End If
                    Continue For
                End If
                Dim field = c.Name
                If field.EndsWith(".LIST") AndAlso c.ChildNodes.OfType(Of XmlElement)().Count = 1 Then
                    field = c.FirstChild.Name
                ElseIf c.ChildNodes.OfType(Of XmlElement)().Any() Then
                    Continue For
                End If
                If field = "NAME" OrElse field = "OLDNAME" Then Continue For
                If cols.Contains("$" & field) Then col = cols("$" & field)
                If col Is Nothing Then Continue For
                Dim text = Clean(If(field = c.Name, c.InnerText, c.FirstChild.InnerText))
                If col.DataType Is GetType(Decimal) OrElse col.DataType Is GetType(Integer) OrElse col.DataType Is GetType(Double) Then
                    values(col.ColumnName) = ParseAmount(text)
                ElseIf col.DataType Is GetType(Date) Then
                    values(col.ColumnName) = ParseDate(text)
                Else
                    values(col.ColumnName) = text
                End If
            Next
            For Each kv In values.ToList()
                Dim refTable As String = Nothing
                If Refs.TryGetValue(o.Name & "." & kv.Key, refTable) AndAlso TypeOf kv.Value Is String AndAlso CStr(kv.Value) <> "" AndAlso
                        Not CStr(kv.Value).Equals("Primary", StringComparison.OrdinalIgnoreCase) AndAlso
                        CInt(db.Scalar("SELECT COUNT(*) FROM " & refTable & " WHERE `$Name` = ?", kv.Value)) = 0 Then
                    Return kind & " '" & name & "': " & kv.Key.TrimStart("$"c) & " '" & CStr(kv.Value) & "' does not exist!"
                End If
                If kv.Key = "$Parent" AndAlso CStr(kv.Value).Equals("Primary", StringComparison.OrdinalIgnoreCase) Then values(kv.Key) = ""
            Next
            If o.Name = "LEDGER" AndAlso Not exists AndAlso Not values.ContainsKey("$Parent") Then Return "Ledger '" & name & "': no group given"
            Dim newName = Clean(Req.T(o, "NAME"))
            If exists Then
                If newName <> "" AndAlso newName <> name AndAlso action = "ALTER" Then values("$Name") = newName
                If values.Count > 0 Then
                    db.Exec("UPDATE " & table & " SET " & String.Join(", ", values.Keys.Select(Function(k) "`" & k & "` = ?")) & " WHERE `$Name` = ?",
                        values.Values.Concat({CObj(name)}).ToArray())
                End If
                If action = "ALTER" Then n.Altered += 1 Else n.Combined += 1
            Else
                values("$Name") = name
                db.Exec("INSERT INTO " & table & " (" & String.Join(", ", values.Keys.Select(Function(k) "`" & k & "`")) & ") VALUES (" &
                    String.Join(", ", values.Keys.Select(Function(k) "?")) & ")", values.Values.ToArray())
                n.Created += 1
            End If
            Return Nothing
        End Function

        Private Function Exists(db As Db, table As String, name As String) As Boolean
            Return CInt(db.Scalar("SELECT COUNT(*) FROM " & table & " WHERE `$Name` = ?", name)) > 0
        End Function

        ''' <summary>A voucher with its ledger, bill, cost-centre, stock and attendance lines; refused unless its
        ''' ledgers, items, employees, attendance types and voucher type exist and its lines add up to zero.</summary>
        Private Function Voucher(o As XmlElement, db As Db, n As Counts) As String
            Dim vtype = Clean(Req.T(o, "VOUCHERTYPENAME"))
            Dim d = ParseDate(Req.T(o, "DATE"))
            If vtype = "" OrElse Not Exists(db, "tl_vouchertype", vtype) Then Return "Voucher Type '" & vtype & "' does not exist!"
            If IsDBNull(d) Then Return "Voucher date '" & Req.T(o, "DATE") & "' is not valid"
            Dim action = o.GetAttribute("ACTION").Trim().ToUpperInvariant()
            Dim number = Clean(Req.T(o, "VOUCHERNUMBER"))
            ' An altered voucher is deleted with all its entry rows and inserted again further
            ' down, so it comes back with a new $MasterID, whereas the real program keeps a
            ' voucher's master ID when it is altered and changes only its alter ID.
            If action = "DELETE" OrElse action = "ALTER" Then
                Dim id = db.Scalar("SELECT `$MasterID` FROM tl_voucher WHERE `$VoucherTypeName` = ? AND `$VoucherNumber` = ? AND `$Date` = ?", vtype, number, d)
                If id Is Nothing Then Return "Voucher " & vtype & " No. " & number & " does not exist!"
                For Each t In {"tl_ledgerentry", "tl_inventoryentry", "tl_billentry", "tl_costentry", "tl_attendanceentry"}
                    db.Exec("DELETE FROM " & t & " WHERE `$VoucherID` = ?", id)
                Next
                db.Exec("DELETE FROM tl_voucher WHERE `$MasterID` = ?", id)
                If action = "DELETE" Then n.Deleted += 1 : Return Nothing
            End If
            Dim lines As New List(Of Tuple(Of String, Decimal, XmlElement))
            Dim stock As New List(Of Tuple(Of XmlElement, String, Decimal))
            For Each l As XmlElement In o.SelectNodes("ALLLEDGERENTRIES.LIST|LEDGERENTRIES.LIST")
                lines.Add(Tuple.Create(Clean(Req.T(l, "LEDGERNAME")), ParseAmount(Req.T(l, "AMOUNT")), l))
            Next
            For Each i As XmlElement In o.SelectNodes("ALLINVENTORYENTRIES.LIST|INVENTORYENTRIES.LIST|INVENTORYENTRIESIN.LIST|INVENTORYENTRIESOUT.LIST")
                Dim alloc = CType(i.SelectSingleNode("ACCOUNTINGALLOCATIONS.LIST"), XmlElement)
                Dim led = If(alloc Is Nothing, "", Clean(Req.T(alloc, "LEDGERNAME")))
                stock.Add(Tuple.Create(i, led, ParseAmount(Req.T(i, "AMOUNT"))))
                If alloc IsNot Nothing Then lines.Add(Tuple.Create(led, ParseAmount(Req.T(alloc, "AMOUNT")), alloc))
            Next
            Dim attendance = o.SelectNodes("ATTENDANCEENTRIES.LIST").Cast(Of XmlElement)().ToList()
            If lines.Count = 0 AndAlso stock.Count = 0 AndAlso attendance.Count = 0 Then Return "Voucher " & vtype & " No. " & number & ": no entries"
            For Each a In attendance
                If Not Exists(db, "tl_costcentre", Clean(Req.T(a, "NAME"))) Then Return "Employee '" & Clean(Req.T(a, "NAME")) & "' does not exist!"
                If Not Exists(db, "tl_attendancetype", Clean(Req.T(a, "ATTENDANCETYPE"))) Then Return "Attendance Type '" & Clean(Req.T(a, "ATTENDANCETYPE")) & "' does not exist!"
            Next
            For Each l In lines
                If l.Item1 = "" OrElse Not Exists(db, "tl_ledger", l.Item1) Then Return "Ledger '" & l.Item1 & "' does not exist!"
            Next
            For Each s In stock
                Dim item = Clean(Req.T(s.Item1, "STOCKITEMNAME"))
                If Not Exists(db, "tl_stockitem", item) Then Return "Stock Item '" & item & "' does not exist!"
            Next
            If lines.Sum(Function(l) l.Item2) <> 0 Then Return "Voucher " & vtype & " No. " & number & ": Voucher totals do not match! Dr: " &
                (-lines.Where(Function(l) l.Item2 < 0).Sum(Function(l) l.Item2)).ToString("0.00", Inv) & " Cr: " & lines.Where(Function(l) l.Item2 > 0).Sum(Function(l) l.Item2).ToString("0.00", Inv)
            If number = "" Then number = CStr(CInt(If(db.Scalar("SELECT COUNT(*) FROM tl_voucher WHERE `$VoucherTypeName` = ?", vtype), 0)) + 1)
            Dim party = Clean(Req.T(o, "PARTYLEDGERNAME"))
            If party = "" Then party = Clean(Req.T(o, "PARTYNAME"))
            If party <> "" AndAlso Not Exists(db, "tl_ledger", party) Then party = ""
            db.Exec("INSERT INTO tl_voucher (`$Date`, `$VoucherTypeName`, `$VoucherNumber`, `$PartyLedgerName`, `$Narration`, `$Reference`, `$InstrumentNumber`," &
                " `$BasicPurchaseOrderNo`, `$PartyGSTIN`, `$PlaceOfSupply`, `$IsInvoice`, `$IsOptional`, `$EnteredBy`, `$GUID`) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                d, vtype, number, party, Clean(Req.T(o, "NARRATION")), Clean(Req.T(o, "REFERENCE")), Clean(Req.T(o, "ALLLEDGERENTRIES.LIST/BANKALLOCATIONS.LIST/INSTRUMENTNUMBER")),
                Clean(Req.T(o, "BASICPURCHASEORDERNO")), Clean(Req.T(o, "PARTYGSTIN")), Clean(Req.T(o, "PLACEOFSUPPLY")),
                If(stock.Count > 0, "Yes", "No"), If(Req.T(o, "ISOPTIONAL") = "Yes", "Yes", "No"), "import", Guid.NewGuid().ToString())
            Dim vid = CInt(db.Scalar("SELECT LAST_INSERT_ID()"))
            db.Exec("UPDATE tl_voucher SET `$AlterID` = ? WHERE `$MasterID` = ?", vid, vid)
            Dim no = 0
            For Each l In lines
                no += 1
                db.Exec("INSERT INTO tl_ledgerentry (`$VoucherID`, `$LineNo`, `$LedgerName`, `$Amount`) VALUES (?, ?, ?, ?)", vid, no, l.Item1, l.Item2)
                For Each b As XmlElement In l.Item3.SelectNodes("BILLALLOCATIONS.LIST")
                    db.Exec("INSERT INTO tl_billentry (`$VoucherID`, `$LedgerName`, `$BillType`, `$Name`, `$Amount`, `$CreditPeriod`) VALUES (?, ?, ?, ?, ?, ?)",
                        vid, l.Item1, Clean(Req.T(b, "BILLTYPE")).IfEmpty("New Ref"), Clean(Req.T(b, "NAME")), ParseAmount(Req.T(b, "AMOUNT")), CInt(ParseAmount(Req.T(b, "BILLCREDITPERIOD"))))
                Next
                For Each c As XmlElement In l.Item3.SelectNodes("CATEGORYALLOCATIONS.LIST/COSTCENTREALLOCATIONS.LIST")
                    db.Exec("INSERT INTO tl_costentry (`$VoucherID`, `$LedgerName`, `$Category`, `$CostCentre`, `$Amount`) VALUES (?, ?, ?, ?, ?)",
                        vid, l.Item1, Clean(Req.T(c.ParentNode, "CATEGORY")).IfEmpty("Primary Cost Category"), Clean(Req.T(c, "NAME")), ParseAmount(Req.T(c, "AMOUNT")))
                Next
            Next
            no = 0
            For Each s In stock
                no += 1
                Dim i = s.Item1
                Dim q = ParseAmount(Req.T(i, "ACTUALQTY"))
                Dim bq = If(Req.T(i, "BILLEDQTY") = "", q, ParseAmount(Req.T(i, "BILLEDQTY")))
                Dim deemed = Req.T(i, "ISDEEMEDPOSITIVE")
                If deemed = "" Then deemed = If(s.Item3 < 0 OrElse i.Name = "INVENTORYENTRIESIN.LIST", "Yes", "No")
                db.Exec("INSERT INTO tl_inventoryentry (`$VoucherID`, `$LineNo`, `$StockItemName`, `$GodownName`, `$LedgerName`, `$IsDeemedPositive`, `$ActualQty`, `$BilledQty`, `$Rate`, `$Amount`)" &
                    " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", vid, no, Clean(Req.T(i, "STOCKITEMNAME")), Clean(Req.T(i, "BATCHALLOCATIONS.LIST/GODOWNNAME")).IfEmpty("Main Location"),
                    s.Item2, deemed, Math.Abs(q), Math.Abs(bq), Math.Abs(ParseAmount(Req.T(i, "RATE"))), s.Item3)
            Next
            For Each a In attendance
                db.Exec("INSERT INTO tl_attendanceentry (`$VoucherID`, `$Name`, `$AttendanceType`, `$Value`) VALUES (?, ?, ?, ?)",
                    vid, Clean(Req.T(a, "NAME")), Clean(Req.T(a, "ATTENDANCETYPE")), ParseAmount(Req.T(a, "ATTDTYPETIMEVALUE")))
            Next
            If action = "ALTER" Then n.Altered += 1 Else n.Created += 1
            n.LastVchId = vid
            Return Nothing
        End Function
    End Module
End Namespace
