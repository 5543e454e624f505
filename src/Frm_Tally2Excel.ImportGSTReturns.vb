' Pulls one voucher register from Tally as XML for a date range and turns it into GST return lines
' on two new worksheets. Import_Purchase and Import_Sales only choose the register and return name
' and pass them to Import_GSTReturn. Import_GSTReturn builds the request, parses the reply, and
' totals each voucher's entries into a row of Dgv_Purchase1 and into the form's running totals. It
' then copies the grid onto a lines sheet placed after a details sheet. NodeText and NameHas are
' the XML and ledger-name helpers it uses throughout.
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Frm_Tally2Excel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Purchase register of the period as GSTR 2 lines.
    ''' </summary>
    Private Sub Import_Purchase()
        ' ReportId becomes the ID of the Tally request and the Register row, and ReturnName
        ' prefixes both sheet names and fills the Return row.
        Import_GSTReturn("Purchase Vouchers", "GSTR2")
    End Sub

    ''' <summary>
    ''' Sales register of the period as GSTR 1 lines.
    ''' </summary>
    Private Sub Import_Sales()
        Import_GSTReturn("Sales Vouchers", "GSTR1")
    End Sub

    ''' <summary>
    ''' Asks for the vouchers of the register (the active or the custom period, per Purchase_Active)
    ''' and fills Dgv_Purchase1 with one line per voucher: party GSTIN, invoice number, date and
    ''' value, place of supply, taxable value and the IGST, CGST, SGST and cess amounts. A ledger is a
    ''' tax ledger when its name contains the IGSTEqual, CGSTEqual, SGSTEqual or CessEqual text and,
    ''' with LedgerNameSelection "True", it is one of ArySelectLedgerName; the other non-party lines,
    ''' those under the stock lines included, make the taxable value. Writes the master details sheet (MasterDetailsName, summary below row
    ''' 17) and the lines sheet, left active, and the totals the summary reads.
    ''' </summary>
    Private Sub Import_GSTReturn(ByVal ReportId As String, ByVal ReturnName As String)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        ' Unless Purchase_Active is "Custom Period", StartDate1 and EndDate1 replace the picker
        ' dates, but only when they parse as dates; otherwise the pickers stay in use.
        Dim FromDate As Date = Dtp_StartDate.Value.Date, ToDate As Date = Dtp_EndDate.Value.Date
        If Purchase_Active <> "Custom Period" Then
            If IsDate(StartDate1) Then FromDate = CDate(StartDate1)
            If IsDate(EndDate1) Then ToDate = CDate(EndDate1)
        End If
        ' Day and month are sent without leading zeros in day/month/year order, so day 5 of month
        ' 7 goes out as 5/7/ followed by the year.
        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>" & ReportId & "</ID></HEADER>" &
            "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
            "<SVFROMDATE TYPE=""Date"">" & FromDate.Day & "/" & FromDate.Month & "/" & FromDate.Year & "</SVFROMDATE>" &
            "<SVTODATE TYPE=""Date"">" & ToDate.Day & "/" & ToDate.Month & "/" & ToDate.Year & "</SVTODATE>" &
            "</STATICVARIABLES></DESC></BODY></ENVELOPE>"
        Dim Reply As String
        Try
            Reply = Response_TallyRequest()
            HttpReplace()
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' For a String, comparing with Nothing is also true for an empty string, so an empty reply
        ' exits here too.
        If Reply = Nothing Then
            EndProgressBar()
            Exit Sub
        End If
        ' XML 1.0 forbids the control characters 4 and 5, so they are turned into spaces along
        ' with encoded line breaks before parsing; otherwise Load would throw.
        Reply = Regex.Replace(Reply, "&#13;&#10;|&#10;|&#13;|&#4;", " ").Replace(Chr(5), " ")
        Dim XD As New XmlDocument
        Try
            XD.Load(New IO.StringReader(Reply))
        Catch ex As Exception
            ' If this second load also fails, its exception leaves the method, because there is no
            ' outer handler.
            GetNewXMLFile(Reply)
            XD.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
        End Try

        ' Clearing the grid and every counter first keeps a second run from adding to the previous
        ' totals.
        Dgv_Purchase1.Rows.Clear()
        RowCnt1 = 0 : Supplier1 = 0 : NoInvoices1 = 0
        TransVal1 = 0 : TaxVal1 = 0 : IGST1 = 0 : CGST1 = 0 : SGST1 = 0 : Cess1 = 0
        Dim Suppliers As New List(Of String), Invoices As New List(Of String)
        For Each V As XmlNode In XD.SelectNodes("//VOUCHER")
            ' Cancelled and optional vouchers get no grid row and count toward no total.
            If NodeText(V, "ISCANCELLED") = "Yes" Or NodeText(V, "ISOPTIONAL") = "Yes" Then Continue For
            Dim Party As String = NodeText(V, "PARTYLEDGERNAME")
            Dim InvValue As Double = 0, Taxable As Double = 0, Igst As Double = 0, Cgst As Double = 0, Sgst As Double = 0, Cess As Double = 0
            Dim TaxableLedgers As New List(Of String)
            ' Amounts are taken as absolute values, so the debit or credit sign is ignored. For
            ' example, entries of -1180 for the party, 1000 for purchases, and 90 each for CGST
            ' and SGST give InvValue 1180, Taxable 1000, and Cgst and Sgst of 90 each.
            For Each L As XmlNode In V.SelectNodes("ALLLEDGERENTRIES.LIST|LEDGERENTRIES.LIST|ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST|INVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                Dim LedName As String = NodeText(L, "LEDGERNAME")
                Dim Amt As Double = Math.Abs(Val(NodeText(L, "AMOUNT")))
                If LedName = Party Or NodeText(L, "ISPARTYLEDGER") = "Yes" Then
                    InvValue += Amt
                    Continue For
                End If
                ' Checks run in order IGST, CGST, SGST, cess, so a name containing two of the
                ' texts counts only under the first. A ledger that fails IsTax falls through to
                ' the taxable value.
                Dim IsTax As Boolean = LedgerNameSelection <> "True" OrElse ArySelectLedgerName.Contains(LedName)
                If IsTax AndAlso NameHas(LedName, IGSTEqual) Then
                    Igst += Amt
                ElseIf IsTax AndAlso NameHas(LedName, CGSTEqual) Then
                    Cgst += Amt
                ElseIf IsTax AndAlso NameHas(LedName, SGSTEqual) Then
                    Sgst += Amt
                ElseIf IsTax AndAlso NameHas(LedName, CessEqual) Then
                    Cess += Amt
                Else
                    Taxable += Amt
                    If Not TaxableLedgers.Contains(LedName) Then TaxableLedgers.Add(LedName)
                End If
            Next
            Dim Gstin As String = NodeText(V, "PARTYGSTIN")
            Dim InvNo As String = NodeText(V, "VOUCHERNUMBER")
            Dim VDate As String = NodeText(V, "DATE")
            ' An 8-character Tally date is read as year in characters 0-3, month in 4-5 and day in
            ' 6-7, and is rewritten as day-month name-year. Dates of any other length stay as
            ' received.
            If VDate.Length = 8 Then VDate = VDate.Substring(6, 2) & "-" & getMonthName(VDate.Substring(4, 2)) & "-" & VDate.Substring(0, 4)
            Dim Place As String = NodeText(V, "PLACEOFSUPPLY")
            If Place = "" Then Place = NodeText(V, "STATENAME")
            ' Cess is left out of the rate, so 180 of tax on 1000 taxable gives 18. A taxable
            ' value of zero gives 0 instead of an infinite or NaN division.
            Dim Rate As Double = If(Taxable = 0, 0, Math.Round((Igst + Cgst + Sgst) / Taxable * 100, 0))
            ' The argument order must match the grid's column order, because the lines sheet
            ' copies columns by position. A blank GSTIN marks the line B2C.
            Dgv_Purchase1.Rows.Add(Gstin, InvNo, VDate, InvValue, Place, "N", If(Gstin = "", "B2C", "B2B"), Rate, Taxable,
                                   Igst, Cgst, Sgst, Cess, String.Join(", ", TaxableLedgers), NodeText(V, "STATENAME"),
                                   NodeText(V, "VOUCHERTYPENAME"), InvNo, 1, Party)
            RowCnt1 += 1
            ' Suppliers are counted once each by GSTIN, or by party name when the GSTIN is blank.
            ' Invoices are counted by number, so two vouchers with the same number count once.
            Dim Supp As String = If(Gstin = "", Party, Gstin)
            If Not Suppliers.Contains(Supp) Then Suppliers.Add(Supp)
            If Not Invoices.Contains(InvNo) Then Invoices.Add(InvNo)
            TransVal1 += InvValue : TaxVal1 += Taxable
            IGST1 += Igst : CGST1 += Cgst : SGST1 += Sgst : Cess1 += Cess
        Next
        Supplier1 = Suppliers.Count
        NoInvoices1 = Invoices.Count

        ' Master details sheet; Btn_Ok_Click writes the summary table below row 17.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ReturnName & "_Details")
        MasterDetailsName = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' VB array bounds are upper limits, so this is 5 rows by 2 columns and fills A1:B5 in one
        ' write.
        Dim Details(4, 1) As Object
        Details(0, 0) = "Company" : Details(0, 1) = TC_CurrentActCompanyName
        Details(1, 0) = "Return" : Details(1, 1) = ReturnName
        Details(2, 0) = "From" : Details(2, 1) = FromDate
        Details(3, 0) = "To" : Details(3, 1) = ToDate
        Details(4, 0) = "Register" : Details(4, 1) = ReportId
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Resize(5, 2).Value = Details
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:A5").Font.Bold = True

        ' Lines sheet, left active for the formatting in Btn_Ok_Click.
        Dim ColCnt As Integer = Dgv_Purchase1.Columns.Count
        ' The empty new-row placeholder is left out when users may add rows. Row 0 of Arr holds
        ' the headers, so 3 lines and 19 columns fill A1 resized to 4 by 19.
        Dim RowCnt As Integer = Dgv_Purchase1.Rows.Count - If(Dgv_Purchase1.AllowUserToAddRows, 1, 0)
        Dim Arr(RowCnt, ColCnt - 1) As Object
        For c As Integer = 0 To ColCnt - 1
            Arr(0, c) = Dgv_Purchase1.Columns(c).HeaderText
            For r As Integer = 0 To RowCnt - 1
                Arr(r + 1, c) = Dgv_Purchase1.Rows(r).Cells(c).Value
            Next
        Next
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(MasterDetailsName))
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ReturnName & "_AllTrans")
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Sht.Range("A1").Resize(RowCnt + 1, ColCnt).Value = Arr
        Sht.Rows(1).Font.Bold = True
        Sht.Tab.ColorIndex = 33
        Sht.Columns.AutoFit()
        Sht.Range("A1").Select()
        EndProgressBar()
        ' With no rows, both sheets are still created, and the lines sheet holds only headers.
        If RowCnt = 0 Then MessageBox.Show("No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The path is relative to Node. A missing node gives "", so ="Yes" tests come out false and
    ''' Val gives 0.
    ''' </summary>
    Private Function NodeText(ByVal Node As XmlNode, ByVal Path As String) As String
        Dim N As XmlNode = Node.SelectSingleNode(Path)
        Return If(N Is Nothing, "", N.InnerText.Trim())
    End Function

    ''' <summary>
    ''' The match is a case-insensitive substring test. A Part that is Nothing or "" matches no
    ''' ledger, because VB treats "" as equal to Nothing.
    ''' </summary>
    Private Function NameHas(ByVal LedName As String, ByVal Part As String) As Boolean
        Return Part <> Nothing AndAlso LedName.IndexOf(Part, StringComparison.OrdinalIgnoreCase) >= 0
    End Function

End Class
