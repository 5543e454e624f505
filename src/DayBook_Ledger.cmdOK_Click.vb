' Builds a Day Book worksheet from one period of accounting vouchers fetched over XML. cmdOK_Click
' checks the filter input and gets the voucher nodes from DayBook_GetVouchers. It reads
' voucher-type parents, and ledger groups when a group is chosen, over ODBC. It then keeps each
' ledger entry that passes DayBook_VchTypeTaken and the ledger filters, turning amounts into Debit
' or Credit cells through DayBook_Amount. The rows are written in one block to a new sheet placed
' after the active one.
Imports System.IO
Imports System.Xml
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class DayBook_Ledger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the Day Book of the period to a new sheet DayBook_Transactions: one row per ledger
    ''' entry (the DGV_Display columns), for the voucher types ticked in Chk_VoucherType (none or
    ''' ALL takes every type) and the ledgers the filter chooses: Equals / Not Equals the ledgers
    ''' ticked in Chk_SelectLedger (none ticked takes every ledger), the other filters on the text
    ''' of Txt_ContainOption, and, when a group is chosen in ComboBox1, only that group's ledgers.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Screen updating and alerts are switched back on at the end of both the success path and
        ' the error path, and also on the no-rows exit.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim Filter As String = ""
        If Cbo_Filter.SelectedItem IsNot Nothing Then Filter = Cbo_Filter.SelectedItem.ToString
        ' Only the text filters need Txt_ContainOption; Equals, Not Equals and no filter work from
        ' the ticked ledgers instead.
        If Filter <> "Equals" And Filter <> "Not Equals" And Filter <> "" And Txt_ContainOption.Text.Trim = "" Then
            MessageBox.Show("Please enter the text to filter the ledger names.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Txt_ContainOption.Focus()
            Exit Sub
        End If

        STartProgressBar()
        Dim Vouchers As XmlNodeList
        Try
            Vouchers = DayBook_GetVouchers(Strings.Format(Dtp_StartDate.Value, "dd-MMM-yyyy"), Strings.Format(Dtp_EndDate.Value, "dd-MMM-yyyy"))
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            ' The base type (parent) of each voucher type, and the parent and primary group of
            ' each ledger, over ODBC as the other forms read them.
            Dim VchBase As New Dictionary(Of String, String)
            ' Key is the lower-cased ledger name; the value holds its parent and its primary
            ' group, in that order. It is filled only when a group is chosen.
            Dim LedGroups As New Dictionary(Of String, String())
            Try
                Dim Con As OdbcConnection = New OdbcConnection
                ' The DSN is picked by process bitness, since a 4-byte pointer means a 32-bit
                ' process.
                If IntPtr.Size = 4 Then ''32bit
                    Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then ''64bit
                    Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
                Con.Open()
                Dim tbl As New DataTable
                Dim Tadaptr As OdbcDataAdapter = New OdbcDataAdapter("Select $Name,$Parent from VoucherType", Con)
                Tadaptr.Fill(tbl)
                For Each rows As DataRow In tbl.Rows
                    ' Keys are lower-cased so the lookup of voucher type names below ignores case.
                    ' A repeated name keeps the last row's parent.
                    VchBase(LCase(rows(0).ToString)) = LCase(rows(1).ToString)
                Next
                If ComboBox1.Text.Trim <> "" Then
                    Dim tbl2 As New DataTable
                    Tadaptr = New OdbcDataAdapter("Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers", Con)
                    Tadaptr.Fill(tbl2)
                    For Each rows As DataRow In tbl2.Rows
                        LedGroups(LCase(rows(0).ToString)) = New String() {LCase(rows(1).ToString), LCase(rows(2).ToString)}
                    Next
                End If
                Con.Close()
            Catch ex As Exception
            End Try

            Dim Picked As New List(Of String)
            For Each item In Chk_SelectLedger.CheckedItems
                Picked.Add(LCase(item.ToString))
            Next
            Dim Group As String = LCase(ComboBox1.Text.Trim)
            Dim Text As String = LCase(Txt_ContainOption.Text.Trim)

            Dim Lines As New List(Of Object())
            If Vouchers IsNot Nothing Then
                For Each Vch As XmlNode In Vouchers
                    Dim VchTypeName As String = DayBook_Text(Vch, "VOUCHERTYPENAME")
                    Dim Base As String = LCase(VchTypeName)
                    ' A type with no parent entry, which includes every type when the ODBC read
                    ' failed, is checked under its own name.
                    If VchBase.ContainsKey(Base) Then Base = VchBase(Base)
                    If DayBook_VchTypeTaken(Base) = False Then Continue For
                    Dim VchDate As Date
                    Try
                        ' DATE is read as yyyyMMdd text: four digits of year, then two of month,
                        ' then two of day. Short or non-numeric text throws, and that voucher is
                        ' skipped.
                        VchDate = New Date(CInt(DayBook_Text(Vch, "DATE").Substring(0, 4)), CInt(DayBook_Text(Vch, "DATE").Substring(4, 2)), CInt(DayBook_Text(Vch, "DATE").Substring(6, 2)))
                    Catch ex As Exception
                        Continue For
                    End Try
                    ' An invoice's sales or purchase line sits under its stock items, once for each item.
                    Dim VchLines As New Dictionary(Of String, Object())
                    ' The union covers plain ledger entries and the accounting allocations nested
                    ' under an invoice's inventory entries.
                    For Each Entry As XmlNode In Vch.SelectNodes("ALLLEDGERENTRIES.LIST|LEDGERENTRIES.LIST|ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        Dim LedName As String = DayBook_Text(Entry, "LEDGERNAME")
                        Dim Key As String = LCase(LedName)
                        Dim Taken As Boolean
                        Select Case Filter
                            Case "Containing" : Taken = Key.Contains(Text)
                            Case "Starting With" : Taken = Key.StartsWith(Text)
                            Case "Ending With" : Taken = Key.EndsWith(Text)
                            ' With nothing ticked, Not Equals takes every ledger.
                            Case "Not Equals" : Taken = Picked.Contains(Key) = False
                            Case "Not Containing" : Taken = Key.Contains(Text) = False
                            Case "Not Starting With" : Taken = Key.StartsWith(Text) = False
                            Case "Not Ending With" : Taken = Key.EndsWith(Text) = False
                            ' Equals and an empty filter land here, and an empty tick list takes
                            ' every ledger.
                            Case Else : Taken = Picked.Count = 0 OrElse Picked.Contains(Key)
                        End Select
                        If Taken And Group <> "" Then
                            ' The ledger passes when its parent or its primary group equals the
                            ' chosen group. If the ledger list could not be read, no ledger
                            ' passes.
                            Taken = LedGroups.ContainsKey(Key) AndAlso (LedGroups(Key)(0) = Group Or LedGroups(Key)(1) = Group)
                        End If
                        If Taken = False Then Continue For
                        ' Negative amounts are debits, as in every reply of Tally.
                        Dim Amount As Decimal = DayBook_Amount(DayBook_Text(Entry, "AMOUNT"))
                        ' A repeated allocation for a ledger already written in this voucher is
                        ' folded into that row. For example, a row with Credit 500 plus an
                        ' allocation of 300 gives 300 + 500 − 0 = 800, shown as Credit 800. An
                        ' allocation of −700 gives −200, shown as Debit 200. Line is the same
                        ' array held in Lines, so the change reaches the output.
                        If Entry.Name = "ACCOUNTINGALLOCATIONS.LIST" AndAlso VchLines.ContainsKey(Key) Then
                            Dim Line As Object() = VchLines(Key)
                            Amount += CDec(If(Line(5), 0D)) - CDec(If(Line(4), 0D))
                            Line(4) = If(Amount < 0, CObj(-Amount), Nothing) : Line(5) = If(Amount > 0, CObj(Amount), Nothing)
                            Continue For
                        End If
                        ' The element order must follow the DGV_Display columns. The date is
                        ' stored as an OLE Automation number so the sheet can format it.
                        Lines.Add(New Object() {VchDate.ToOADate, LedName, VchTypeName, DayBook_Text(Vch, "VOUCHERNUMBER"),
                                               If(Amount < 0, CObj(-Amount), Nothing), If(Amount > 0, CObj(Amount), Nothing),
                                               DayBook_Text(Vch, "PARTYNAME"), DayBook_Text(Vch, "NARRATION").Replace("&#13;&#10;", "")})
                        ' Only the newest row per ledger is remembered, so a later allocation
                        ' merges into that row.
                        VchLines(Key) = Lines(Lines.Count - 1)
                    Next
                Next
            End If

            If Lines.Count = 0 Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("There are no transactions for the selected options.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Headers are the DGV_Display columns: Date, Ledger Name, Vch Type, Vch Number, Debit,
            ' Credit, Party Ledger Name, Narration.
            Dim Data(Lines.Count, DGV_Display.ColumnCount - 1) As Object
            For c As Integer = 0 To DGV_Display.ColumnCount - 1
                Data(0, c) = DGV_Display.Columns(c).HeaderText
                For r As Integer = 0 To Lines.Count - 1
                    Data(r + 1, c) = Lines(r)(c)
                Next
            Next
            ' The new sheet is inserted after the active sheet and becomes the active one, which
            ' the next lines rely on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("DayBook_Transactions")
            Dim Sht = Globals.ThisAddIn.Application.ActiveSheet
            ' A single assignment of the 2-D array writes every cell in one call, instead of one
            ' cell at a time.
            Sht.Range(Sht.Cells(1, 1), Sht.Cells(Lines.Count + 1, DGV_Display.ColumnCount)).Value = Data
            Sht.Tab.ColorIndex = 33
            Sht.Rows(1).Font.Bold = True
            Sht.Columns("A:A").NumberFormat = "dd-mm-yyyy"
            ' Accounting format shows zero as a dash. Empty Debit or Credit cells stay blank.
            Sht.Columns("E:F").NumberFormat = "_(* #,##0.00_);_(* (#,##0.00);_(* ""-""??_);_(@_)"
            Sht.Columns.AutoFit()
            FreezeHeaderRow()
            Sht.Range("A1").Select()
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        ' The form closes after success and after a reported error alike.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>Asks Tally for every voucher of the period and returns their VOUCHER nodes, or Nothing when there is no reply.</summary>
    Private Function DayBook_GetVouchers(ByVal FromDate As String, ByVal ToDate As String) As XmlNodeList
        ' Response_TallyRequest takes no argument, so the request reaches it through the shared
        ' RequestXML field, which must be set first. EXPLODEFLAG asks for the nested entry lists
        ' named in FETCH.
        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">" + FromDate + "</SVFROMDATE><SVTODATE TYPE=""Date"">" + ToDate + "</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>Voucher</TYPE><FETCH>DATE,VOUCHERTYPENAME,VOUCHERNUMBER,PARTYNAME,ALLLEDGERENTRIES.LIST,ALLINVENTORYENTRIES.LIST,NARRATION</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
        Dim Reply As String = Response_TallyRequest()
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        ' An empty reply also equals Nothing. The caller then finds no vouchers and reports that
        ' there are no transactions.
        If Reply = Nothing Then
            Return Nothing
        End If
        ' Line-break and quote entities are dropped. Chr(5) is replaced with a space because XML
        ' 1.0 does not allow that control character.
        Reply = New Regex("&#13;&#10;|&#10;|&#13;|&quot;").Replace(Reply, "").Replace(Chr(5), Space(1))
        Dim doc As New XmlDocument()
        Try
            doc.Load(New StringReader(Reply))
        Catch ex As Exception
            ' When the reply cannot be parsed, it is handed to GetNewXMLFile and the file
            ' test_Db.XML under pfFolderPath is loaded in its place.
            GetNewXMLFile(Reply)
            doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
        End Try
        Return doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
    End Function

    ''' <summary>
    ''' True when a voucher of this base type is taken: no tick or ALL takes every type but
    ''' Attendance; OTHER VOUCHER TYPES takes the types not listed in Chk_VoucherType.
    ''' </summary>
    Private Function DayBook_VchTypeTaken(ByVal Base As String) As Boolean
        ' Item 0 is ALL and the last item is OTHER VOUCHER TYPES; the items between them are named
        ' base types.
        If Chk_VoucherType.CheckedItems.Count = 0 Or Chk_VoucherType.GetItemChecked(0) Then Return Base <> "attendance"
        Dim Listed As Boolean = False
        For i As Integer = 1 To Chk_VoucherType.Items.Count - 2
            If LCase(Chk_VoucherType.Items(i).ToString) = Base Then
                Listed = True
                If Chk_VoucherType.GetItemChecked(i) Then Return True
            End If
        Next
        ' A listed but unticked type has already fallen through to here and gets False. An
        ' unlisted type is taken only when the last item is ticked.
        Return Listed = False And Chk_VoucherType.GetItemChecked(Chk_VoucherType.Items.Count - 1) And Base <> "attendance"
    End Function

    ''' <summary>Amount text of a reply as a number; for "100 = ₹ 800" the part after "=" is read.</summary>
    Private Function DayBook_Amount(ByVal AmountText As String) As Decimal
        If AmountText.Contains("=") Then AmountText = AmountText.Split("="c)(1)
        ' Commas, currency signs and spaces are stripped. For example, "-1,250.50" becomes
        ' "-1250.50", which reads as −1250.5.
        Dim Num As String = Regex.Replace(AmountText, "[^0-9.\-]", "")
        If Num = "" Or Num = "-" Then Return 0
        ' Val stops at the first character it cannot read, so "1.2.3" gives 1.2.
        Return CDec(Val(Num))
    End Function

    Private Function DayBook_Text(ByVal Node As XmlNode, ByVal Name As String) As String
        ' Name is a child element path relative to Node. A missing element gives "", so callers
        ' never receive Nothing.
        Dim N As XmlNode = Node.SelectSingleNode(Name)
        If N Is Nothing Then Return ""
        Return N.InnerText
    End Function

End Class
