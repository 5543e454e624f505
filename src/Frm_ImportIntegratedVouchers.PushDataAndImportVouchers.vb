' Builds voucher import XML for an accounting program from an Excel sheet and either posts it to
' the program's local HTTP server or writes it to a file; it also holds the form's option
' handlers. ImportVouchersFromSheet escapes the sheet in place with change_symbol and reads cells
' by heading through SheetHeadings and CellOf. It then groups rows into vouchers, restores the
' sheet with undo_change_symbol, and either saves the text or hands it to TallyPushData.
' TallyPushData turns the server's reply into the shared Message field and shows it. The wrapper
' subs only fix the four option flags, and the handlers withdraw an option when the sheet fails
' its check.
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.Text
Imports System.IO
Partial Public Class Frm_ImportIntegratedVouchers
    Inherits System.Windows.Forms.Form

#Region "New_Code Added on 19 July 2022"
    ''' <summary>
    ''' Posts XMLData to the server and reports the reply in a message box captioned voucherType.
    ''' Message is rebuilt from the reply on each call. exitStatus is set True on the
    ''' unknown-request, error-reply and exception paths. It is left unchanged when the reply has no
    ''' error tags, even if the counters in that reply cannot be read.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String, ByVal voucherType As String)
        Dim request As System.Net.WebRequest = Nothing
        Dim response As System.Net.WebResponse
        Dim responseStream As System.IO.Stream
        Dim responseStatus As String
        Dim responseStreamReader As System.IO.StreamReader
        Dim data As String = Nothing
        Dim responseData As String

        data = XMLData
        request = System.Net.WebRequest.Create("http://localhost:9000")

        CType(request, System.Net.HttpWebRequest).UserAgent = ".NET Framework Example Client"
        request.Method = "POST"
        Dim dataAsString As String = data
        ' ContentLength must be the UTF-8 byte count, not the character count, because names with
        ' non-ASCII letters take more than one byte each.
        Dim dataAsByteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(dataAsString)
        'Set the content type of the data being posted to XML 
        request.ContentType = "application/strXml-www-form-urlencoded"
        ' Set the content length of the string being posted.
        request.ContentLength = dataAsByteArray.Length
        ' Anything thrown from opening the request stream through the unknown-request check ends
        ' in the "Unable to connect" box at the bottom, so the server being down is reported
        ' there.
        Try
            Message = ""
            responseStream = request.GetRequestStream()
            responseStream.Write(dataAsByteArray, 0, dataAsByteArray.Length)
            responseStream.Close()
            ' For HttpWebRequest, a non-success HTTP status throws a WebException here, which also
            ' lands in the connection catch.
            response = request.GetResponse()
            responseStatus = CType(response, System.Net.HttpWebResponse).StatusDescription.ToString
            responseStream = response.GetResponseStream()
            responseStreamReader = New System.IO.StreamReader(responseStream)
            responseData = responseStreamReader.ReadToEnd.ToString
            ' The comparison is exact, trailing CRLF included, so a reply with other line endings
            ' does not match and goes on to be parsed.
            If (responseData) = ("<RESPONSE>Unknown Request, cannot be processed</RESPONSE>" & vbCrLf) Then
                EndPrb()
                exitStatus = True
                Message = "Unknown Request"
                MessageBox.Show(Me, "Unknown Request, cannot be processed.", voucherType, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
            End If

            Dim isError As Integer = 0
            ' InStrRev gives the 1-based position of the last <LINEERROR>, or 0 when there is
            ' none, so only zero versus non-zero matters.
            isError = InStrRev(responseData, "<LINEERROR>")

            Dim APIRes As String = Nothing
            Dim ds As New DataTable
            APIRes = responseData

            ' Any error count above 0 reaches the error branch, with or without a LINEERROR tag.
            Dim DoesError As Boolean = System.Text.RegularExpressions.Regex.IsMatch(APIRes, "<ERRORS>[1-9]")

            Dim Tally_DocxmlDocumentStart As Integer = 1
            Dim Tally_DocxmlDocumentEnd As Integer = 1
            Dim Splitstring As String = Nothing
            Try
                ' Only a reply with neither a LINEERROR tag nor a non-zero ERRORS count takes the
                ' success path.
                If isError = 0 And DoesError = False Then
                    Try
                        Dim Tally_DocxmlDocumentStartT As String = "<DATA>"
                        Dim Tally_DocxmlDocumentEndT As String = "</DATA>"

                        ' IndexOf is 0-based and Mid is 1-based, hence the +1. For
                        ' "<R><DATA>x</DATA>", the start index is 3 and the end index is 10, so
                        ' Mid starts at position 10 with length 10-3-6=1 and returns "x".
                        Tally_DocxmlDocumentStart = APIRes.IndexOf("<DATA>")
                        Tally_DocxmlDocumentEnd = APIRes.IndexOf("</DATA>")
                        Dim respoString As String _
                            = Mid(APIRes, Tally_DocxmlDocumentStart + Tally_DocxmlDocumentStartT.Length + 1,
                                Tally_DocxmlDocumentEnd - Tally_DocxmlDocumentStart - Tally_DocxmlDocumentStartT.Length)

                        Dim CrtIncompdata As DataSet = New DataSet()
                        ' The cut text must form one XML element; the DataSet infers its table
                        ' from it, and Tables(0) must carry the Created, Altered, Combined,
                        ' Ignored and Deleted columns, or dr(...) throws and the catch below
                        ' reports instead.
                        CrtIncompdata.ReadXml(New System.IO.StringReader(respoString))
                        ds = CrtIncompdata.Tables(0)
                        For Each dr As DataRow In ds.Rows
                            ' Counts are compared as text, so only a literal "0" is skipped.
                            ' Created 3 and Altered 0 add just "Created :3".
                            If dr("Created").ToString <> "0" Then
                                Message = Message & "Created :" & dr("Created").ToString & vbCrLf
                            End If
                            If dr("Altered").ToString <> "0" Then
                                Message = Message & "Altered :" & dr("Altered").ToString & vbCrLf
                            End If
                            If dr("Combined").ToString <> "0" Then
                                Message = Message & "Combined :" & dr("Combined").ToString & vbCrLf
                            End If
                            If dr("Ignored").ToString <> "0" Then
                                Message = Message & "Ignored :" & dr("Ignored").ToString & vbCrLf
                            End If
                            If dr("Deleted").ToString <> "0" Then
                                Message = Message & "Deleted :" & dr("Deleted").ToString & vbCrLf
                            End If
                        Next
                        responseStreamReader.Close()
                        responseStream.Close()
                        response.Close()

                        dataAsByteArray = Nothing
                        responseStatus = Nothing
                        responseData = Nothing
                        responseStatus = Nothing

                        responseStream = Nothing

                        ' The progress display is ended before the Excel window is brought
                        ' forward. Failure to find that window is ignored, and TopMost then puts
                        ' this form above Excel so its message box is seen.
                        EndPrb()
                        Try
                            AppActivate("Microsoft excel")
                        Catch err As Exception
                        End Try

                        Try
                            Me.TopMost = True
                            Me.Activate()
                        Catch ert As Exception
                        End Try
                        MessageBox.Show(Me, Message, voucherType, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Catch ex As Exception
                        ' Reached when the result section cannot be cut out or parsed, or lacks a
                        ' counter column. exitStatus is not changed on this path.
                        EndPrb()
                        MessageBox.Show(Me, "Data imported. Please check tally.imp file for details", voucherType, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try

                Else
                    Try
                        Dim account As String = Nothing

                        Dim Tally_Docxml As String = "<DATA>"
                        Dim Tally_Docxml1 As String = "<DESC>"
                        ' Error replies are cut from just after <DATA> up to the first <DESC>. The
                        ' text is wrapped in a new <DATA> root because ReadXml needs a single root
                        ' and the fragment may hold sibling elements.
                        Tally_DocxmlDocumentStart = APIRes.IndexOf("<DATA>")
                        Tally_DocxmlDocumentEnd = APIRes.IndexOf("<DESC>")
                        Dim respoString As String _
                            = Mid(APIRes, Tally_DocxmlDocumentStart + Tally_Docxml.Length + 1,
                                Tally_DocxmlDocumentEnd - Tally_DocxmlDocumentStart - Tally_Docxml.Length)
                        Dim LineErrors As DataSet = New DataSet()
                        LineErrors.ReadXml(New System.IO.StringReader("<DATA>" & vbCrLf & respoString & vbCrLf & "</DATA>"))
                        ds = LineErrors.Tables(0)
                        For Each dr As DataRow In ds.Rows
                            If dr("Created").ToString <> "0" Then
                                Message = Message & "Created :" & dr("Created").ToString & vbCrLf
                            End If
                            If dr("Altered").ToString <> "0" Then
                                Message = Message & "Altered :" & dr("Altered").ToString & vbCrLf
                            End If
                            If dr("Combined").ToString <> "0" Then
                                Message = Message & "Combined :" & dr("Combined").ToString & vbCrLf
                            End If
                            If dr("Ignored").ToString <> "0" Then
                                Message = Message & "Ignored :" & dr("Ignored").ToString & vbCrLf
                            End If
                            If dr("Deleted").ToString <> "0" Then
                                Message = Message & "Deleted :" & dr("Deleted").ToString & vbCrLf
                            End If
                            Try
                                ' dr("LINEERROR") throws when the table has no such column. The
                                ' catch then reads ERRORS instead, and if that column is missing
                                ' too, the exception leaves this loop for the catch at the end of
                                ' the branch.
                                If dr("LINEERROR").ToString <> "" Then
                                    Message = Message & "Error :" & dr("LINEERROR").ToString & vbCrLf
                                    Try
                                        ' The test looks at the whole accumulated Message. Once
                                        ' one row's error holds that text, each later row with a
                                        ' LINEERROR appends the hint again.
                                        If Message.Contains("is Out of Range!") = True Then
                                            Message = Message & "Please change financial year beginning date using ""Alter"" company option, then try to import."
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Catch ex As Exception
                                If dr("ERRORS").ToString <> "" Then
                                    Message = Message & "Error :" & dr("ERRORS").ToString & ",Check tally.imp" & vbCrLf
                                End If
                            End Try
                        Next
                    Catch ex As Exception
                        ' After this box, execution continues to the failure box below, so a parse
                        ' failure here shows two messages.
                        EndPrb()
                        exitStatus = True
                        MessageBox.Show(Me, "Please check tally.imp for details.", voucherType, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                    EndPrb()

                    Try
                        AppActivate("Microsoft excel")
                    Catch err As Exception
                    End Try

                    Try
                        Me.TopMost = True
                        Me.Activate()
                    Catch ert As Exception
                    End Try
                    ' Every reply that reached the error branch sets exitStatus, whether or not
                    ' its details could be read.
                    exitStatus = True
                    MessageBox.Show(Me, "Failed to POST! ," & Message, voucherType, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Catch ex As System.Exception
                ' Catches what escapes the inner Try blocks, such as an exception while showing
                ' the boxes, and shows its text as is.
                EndPrb()
                exitStatus = True
                MessageBox.Show(Me, ex.Message, voucherType, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        Catch ex As System.Exception
            EndPrb()
            exitStatus = True
            MessageBox.Show(Me, "Unable to connect to the tally server", voucherType, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Escapes the named sheet's used range in place so that cell text can be concatenated straight
    ''' into XML. &amp; is replaced first, so the &amp; introduced by &amp;quot; is not escaped a
    ''' second time. &lt; and &gt; become parentheses, and undo_change_symbol does not turn those
    ''' back. Selecting the range requires the named sheet to be the active one.
    ''' </summary>
    Protected Sub change_symbol(ByVal SheetName As String)
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
            .Worksheets(SheetName).UsedRange.Select()
            ' xlPart replaces every occurrence inside a cell's text, so "A & B" becomes "A &amp;
            ' B".
            .Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Excel.XlLookAt.xlPart,
                              SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                             SearchFormat:=False, ReplaceFormat:=False)
            .Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Excel.XlLookAt.xlPart,
                          SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                         SearchFormat:=False, ReplaceFormat:=False)
            .Selection.Replace(What:="<", Replacement:="(", LookAt:=Excel.XlLookAt.xlPart,
             SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
            SearchFormat:=False, ReplaceFormat:=False)
            .Selection.Replace(What:=">", Replacement:=")", LookAt:=Excel.XlLookAt.xlPart,
             SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
            SearchFormat:=False, ReplaceFormat:=False)
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
    End Sub

    ''' <summary>
    ''' &amp;quot; is undone before &amp;amp;, so a cell that held the literal text &amp;quot; before
    ''' escaping keeps it.
    ''' </summary>
    Protected Sub undo_change_symbol(ByVal SheetName As String)
        ' Runs after the XML text has been built. It restores quotes and ampersands only, so
        ' parentheses made from < and > stay in the sheet.
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
            .Worksheets(SheetName).UsedRange.Select()
            .Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=Excel.XlLookAt.xlPart,
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                       SearchFormat:=False, ReplaceFormat:=False)
            .Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Excel.XlLookAt.xlPart,
                              SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                             SearchFormat:=False, ReplaceFormat:=False)
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
    End Sub
#End Region

    ''' <summary>
    ''' The fallback to rb_Accounting runs only when the validation fails. Unchecking this button
    ''' needs no check.
    ''' </summary>
    Private Sub rb_Inventories_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Inventories.CheckedChanged
        If rb_Inventories.Checked = True Then
            If ValidateIfInventoryVouchersSelected() = False Then
                ' Screen updating and alerts are turned back on so the warning box and the sheet
                ' are visible.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(Me, "The current worksheet does not contain inventory data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                rb_Accounting.Checked = True
            Else
            End If
        Else

        End If
    End Sub

    Private Sub chk_CostCentres_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CostCentres.CheckedChanged
        If chk_CostCentres.Checked = True Then

            ' Setting Checked to False below re-raises this handler, which then finds the box
            ' unchecked and does nothing.
            If ValidateIfCostCentreVouchersSelected() = False Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(Me, "The current worksheet does not contain cost centre data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                chk_CostCentres.Checked = False
            Else
            End If
        Else

        End If

    End Sub

    Private Sub chk_BillWise_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BillWise.CheckedChanged
        If chk_BillWise.Checked = True Then

            ' Same pattern as the cost-centre box: a failed check unchecks the box, and the
            ' re-raised event is a no-op.
            If ValidateIfBillWiseVouchersSelected() = False Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(Me, "The current worksheet does not contain bill-wise data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                chk_BillWise.Checked = False
            Else
            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Fills SelCompanies with the name of each company the accounting program reports over ODBC.
    ''' The list is cleared first, so a failure leaves it empty.
    ''' </summary>
    Private Sub CheckSelectedCompanies()
        SelCompanies.Clear()
        Try
            Dim connstring As String = Nothing
            Dim odbcConn As Odbc.OdbcConnection = Nothing
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN chosen must
            ' match the bitness of the process's ODBC driver.
            If IntPtr.Size = 4 Then
                odbcConn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                odbcConn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim mastercmdTxt As String = "Select $Name from Company"
            Try
                Dim mastercmd As New Odbc.OdbcCommand(mastercmdTxt)
                odbcConn.Open()
                mastercmd.Connection = odbcConn
                Dim Masterdr As Odbc.OdbcDataReader = mastercmd.ExecuteReader()
                While (Masterdr.Read())
                    SelCompanies.Add(Masterdr(0).ToString)
                End While

                ' The progress bar is ended on both the success and the failure path.
                EndProgressBar()

                odbcConn.Close()
            Catch ex As Exception
                ' Close is reached even when Open failed, which is how an unreachable program is
                ' reported.
                odbcConn.Close()
                EndProgressBar()
                MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub
            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Declining the confirmation unchecks the box. That re-raises this handler with Checked False,
    ''' which skips the prompt.
    ''' </summary>
    Private Sub chk_AutoNumberVchrs_CheckedChanged(sender As Object, e As EventArgs) Handles chk_AutoNumberVchrs.CheckedChanged
        If chk_AutoNumberVchrs.Checked = True Then
            If MessageBox.Show(Me, "If ""Auto Number Vouchers"" option is selected, then voucher nos. are added sequentially from the last voucher no. available in Tally, for each of the voucher types." & vbCrLf & vbCrLf & " Do you want to continue?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                chk_AutoNumberVchrs.Checked = False
            Else
                chk_AutoNumberVchrs.Checked = True
            End If
        End If
    End Sub
#Region "Voucher import from the voucher template"
    ''' <summary>
    ''' Column number of each row-1 heading of the sheet (first one wins), for the template columns
    ''' such as "Trans Id", "Date", "LedgerName", "VchType", "VchNumber", "Debit", "Credit".
    ''' </summary>
    Private Function SheetHeadings(ByVal SheetName As String) As Dictionary(Of String, Integer)
        ' Lookups ignore case, and when a heading repeats, the leftmost column is kept. The column
        ' count equals the last column only when the used range begins at column A.
        Dim heads As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName)
        Dim lastCol As Integer = ws.UsedRange.Columns.Count
        For c As Integer = 1 To lastCol
            ' Appending "" turns an empty cell's Nothing into an empty string before trimming.
            Dim h As String = CStr(ws.Cells(1, c).Value & "").Trim()
            If h <> "" AndAlso Not heads.ContainsKey(h) Then heads.Add(h, c)
        Next
        Return heads
    End Function

    ''' <summary>Text of the cell under the first of the given headings present; "" if none.</summary>
    Private Function CellOf(ByVal ws As Object, ByVal heads As Dictionary(Of String, Integer), ByVal r As Integer, ByVal ParamArray names() As String) As String
        ' The first listed heading present on the sheet decides, even when its cell is empty. With
        ' both LedgerName and Ledger columns, an empty LedgerName cell returns "" without looking
        ' at Ledger.
        For Each n As String In names
            If heads.ContainsKey(n) Then
                Dim v As Object = ws.Cells(r, heads(n)).Value
                If v Is Nothing Then Return ""
                ' Date cells become yyyyMMdd, and numbers use the invariant culture, so 1234.5
                ' gives "1234.5" whatever the regional decimal separator.
                If TypeOf v Is Date Then Return CDate(v).ToString("yyyyMMdd")
                If TypeOf v Is Double Then Return CDbl(v).ToString(Globalization.CultureInfo.InvariantCulture)
                Return CStr(v).Trim()
            End If
        Next
        Return ""
    End Function

    ''' <summary>A template date (Excel date, serial number or dd-MM-yyyy text) as yyyyMMdd.</summary>
    Private Function VchDate(ByVal s As String) As String
        Dim d As Date
        ' Eight digits are taken as yyyyMMdd already. This check comes before IsNumeric because
        ' such a number read as an OLE serial is beyond FromOADate's range and would throw.
        If s Like "########" Then Return s
        ' Any other number is taken as an Excel date serial.
        If IsNumeric(s) Then Return Date.FromOADate(CDbl(s)).ToString("yyyyMMdd")
        If Date.TryParseExact(s, {"dd-MM-yyyy", "dd/MM/yyyy", "dd-MMM-yyyy", "d-M-yyyy", "d/M/yyyy", "yyyy-MM-dd"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, d) Then Return d.ToString("yyyyMMdd")
        ' IsDate uses the current culture as a last resort. Text that still fails is returned
        ' unchanged and goes into the DATE tag as is.
        If IsDate(s) Then Return CDate(s).ToString("yyyyMMdd")
        Return s
    End Function

    ''' <summary>
    ''' Commas are removed before parsing, so "1,234.50" gives 1234.50. NumberStyles.Any accepts
    ''' "(100)" as -100, and empty or unparsable text yields 0, so a blank Debit or Credit counts as
    ''' zero.
    ''' </summary>
    Private Function Amt(ByVal s As String) As Decimal
        Dim d As Decimal = 0
        Decimal.TryParse(s.Replace(",", ""), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d)
        Return d
    End Function

    ''' <summary>
    ''' Always two decimals with a dot, so -500 gives "-500.00".
    ''' </summary>
    Private Function AmtText(ByVal d As Decimal) As String
        Return d.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Turns the voucher sheet into one Import envelope. Rows with the same Trans Id (or, without
    ''' one, VchNumber), VchType and Date make one voucher; a row naming a ledger adds a ledger entry
    ''' (Debit as negative, Credit as positive amounts), a row naming an item adds an inventory entry
    ''' allocated to "Ledger(For Stock Item)" (with the row's cost centre), and the cost-centre and bill
    ''' columns add allocations to the ledger entry of the row, or of the row above when the row names no
    ''' ledger. The envelope is posted to the accounting program, or saved as an XML file when rb_XML
    ''' is chosen.
    ''' </summary>
    Private Sub ImportVouchersFromSheet(ByVal SheetName As String, ByVal WithInventory As Boolean, ByVal WithCostCentres As Boolean, ByVal WithBillWise As Boolean, ByVal WithAttendance As Boolean)
        ' title serves both as the message-box caption and as the prefix of the saved file name.
        Dim title As String = If(WithAttendance, "Attendance", "Vouchers")
        Try
            WINCER_PF.processThread.Show("Converting " & title & " as XML...Please wait")
            ' Escaping must happen before any cell is read so every value spliced into the XML
            ' below, attributes included, is already escaped. It is undone after the text is built
            ' and again in the catch.
            change_symbol(SheetName)
            Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName)
            Dim heads As Dictionary(Of String, Integer) = SheetHeadings(SheetName)
            ' Row 1 holds the headings, so data starts at row 2. The row count equals the last row
            ' only when the used range begins at row 1.
            Dim lastRow As Integer = ws.UsedRange.Rows.Count
            Dim xml As New System.Text.StringBuilder
            xml.Append("<ENVELOPE>" & vbCrLf & "<HEADER>" & vbCrLf & "<VERSION>1</VERSION>" & vbCrLf & "<TALLYREQUEST>Import</TALLYREQUEST>" & vbCrLf)
            xml.Append("<TYPE>Data</TYPE>" & vbCrLf & "<ID>Vouchers</ID>" & vbCrLf & "</HEADER>" & vbCrLf & "<BODY>" & vbCrLf & "<DESC>" & vbCrLf & "</DESC>" & vbCrLf & "<DATA>" & vbCrLf)

            Dim curKey As String = Nothing
            Dim entryOpen As Boolean = False
            Dim vchCount As Integer = 0
            ' The extra pass at lastRow+1 leaves key as Nothing, which differs from any open
            ' voucher's key, so the last voucher gets closed before the Exit For below.
            For r As Integer = 2 To lastRow + 1
                Dim key As String = Nothing
                If r <= lastRow Then
                    Dim transId As String = CellOf(ws, heads, r, "Trans Id")
                    If transId = "" Then transId = CellOf(ws, heads, r, "VchNumber")
                    key = transId & "|" & CellOf(ws, heads, r, "VchType") & "|" & CellOf(ws, heads, r, "Date")
                    ' "||" means Trans Id, VchNumber, VchType and Date are all empty. Such a row
                    ' is skipped without closing the open voucher, so rows of one key separated by
                    ' blank rows still form one voucher.
                    If key = "||" Then Continue For
                End If
                ' Only consecutive rows group. Rows 2 and 3 with Trans Id "1", the same type and
                ' the same date make one voucher, and a later row with that same key opens a
                ' second one.
                If key <> curKey Then
                    ' Closes the voucher of the rows above and opens the one of this row.
                    If curKey IsNot Nothing Then
                        If entryOpen Then xml.Append("</ALLLEDGERENTRIES.LIST>" & vbCrLf)
                        xml.Append("</VOUCHER>" & vbCrLf & "</TALLYMESSAGE>" & vbCrLf)
                        entryOpen = False
                    End If
                    curKey = key
                    If r > lastRow Then Exit For
                    vchCount += 1
                    ' Voucher-level fields (type, date, number, party, reference, narration,
                    ' optional flag) come from the voucher's first row only.
                    Dim vtype As String = CellOf(ws, heads, r, "VchType")
                    xml.Append("<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf)
                    xml.Append("<VOUCHER VCHTYPE=""" & vtype & """ ACTION=""Create"">" & vbCrLf)
                    xml.Append("<DATE>" & VchDate(CellOf(ws, heads, r, "Date")) & "</DATE>" & vbCrLf)
                    xml.Append("<VOUCHERTYPENAME>" & vtype & "</VOUCHERTYPENAME>" & vbCrLf)
                    xml.Append("<VOUCHERNUMBER>" & CellOf(ws, heads, r, "VchNumber") & "</VOUCHERNUMBER>" & vbCrLf)
                    Dim party As String = CellOf(ws, heads, r, "PartyLedgerName")
                    If party <> "" Then xml.Append("<PARTYLEDGERNAME>" & party & "</PARTYLEDGERNAME>" & vbCrLf)
                    Dim refNo As String = CellOf(ws, heads, r, "Reference No")
                    If refNo <> "" Then xml.Append("<REFERENCE>" & refNo & "</REFERENCE>" & vbCrLf)
                    Dim narr As String = CellOf(ws, heads, r, "Narration")
                    If narr <> "" Then xml.Append("<NARRATION>" & narr & "</NARRATION>" & vbCrLf)
                    ' A checked Chk_ISOptional marks every voucher optional. Otherwise, an IS
                    ' Optional cell of "yes" in any case marks that voucher.
                    If Chk_ISOptional.Checked = True Or CellOf(ws, heads, r, "IS Optional").ToLower = "yes" Then xml.Append("<ISOPTIONAL>Yes</ISOPTIONAL>" & vbCrLf)
                End If

                ' Attendance rows add entries to the current voucher and skip all ledger, item,
                ' bill and cost-centre handling. A row with no Attendance Type adds nothing.
                If WithAttendance Then
                    Dim emp As String = CellOf(ws, heads, r, "Employee Name", "Cost Centre", "LedgerName")
                    Dim attType As String = CellOf(ws, heads, r, "Attendance Type")
                    If attType = "" Then Continue For
                    xml.Append("<ATTENDANCEENTRIES.LIST>" & vbCrLf & "<NAME>" & emp & "</NAME>" & vbCrLf & "<ATTENDANCETYPE>" & attType & "</ATTENDANCETYPE>" & vbCrLf)
                    xml.Append("<ATTDTYPETIMEVALUE>" & CellOf(ws, heads, r, "Attendance Type Time Value") & "</ATTDTYPETIMEVALUE>" & vbCrLf & "</ATTENDANCEENTRIES.LIST>" & vbCrLf)
                    Continue For
                End If

                Dim ledger As String = CellOf(ws, heads, r, "LedgerName", "Ledger Name", "Ledger")
                ' Credit minus Debit: Debit 500 gives -500, written with ISDEEMEDPOSITIVE Yes, and
                ' Credit 500 gives 500.00 with No.
                Dim amount As Decimal = Amt(CellOf(ws, heads, r, "Credit")) - Amt(CellOf(ws, heads, r, "Debit"))
                Dim item As String = If(WithInventory, CellOf(ws, heads, r, "Item Name"), "")
                ' Item Name is read only when WithInventory is set. Otherwise the item column is
                ' ignored and the row is handled as a ledger row.
                If item <> "" Then
                    ' Items go before the ledger entries are reopened, so a ledger entry left open
                    ' is closed first.
                    If entryOpen Then xml.Append("</ALLLEDGERENTRIES.LIST>" & vbCrLf) : entryOpen = False
                    Dim uom As String = CellOf(ws, heads, r, "UOM")
                    ' Quantity 10 with UOM Nos gives "10 Nos" and rate 25 gives "25/Nos". Without
                    ' a UOM, these are "10" and "25".
                    Dim qty As String = (CellOf(ws, heads, r, "Quantity") & " " & uom).Trim()
                    Dim rate As String = CellOf(ws, heads, r, "Rate/ Tax Rate") & If(uom <> "", "/" & uom, "")
                    Dim deemed As String = If(amount < 0, "Yes", "No")
                    Dim stockLedger As String = CellOf(ws, heads, r, "Ledger(For Stock Item)")
                    ' With no stock-ledger column value, the row's own ledger name receives the
                    ' item's accounting allocation.
                    If stockLedger = "" Then stockLedger = ledger
                    xml.Append("<ALLINVENTORYENTRIES.LIST>" & vbCrLf & "<STOCKITEMNAME>" & item & "</STOCKITEMNAME>" & vbCrLf)
                    xml.Append("<ISDEEMEDPOSITIVE>" & deemed & "</ISDEEMEDPOSITIVE>" & vbCrLf & "<RATE>" & rate & "</RATE>" & vbCrLf)
                    xml.Append("<AMOUNT>" & AmtText(amount) & "</AMOUNT>" & vbCrLf & "<ACTUALQTY>" & qty & "</ACTUALQTY>" & vbCrLf & "<BILLEDQTY>" & qty & "</BILLEDQTY>" & vbCrLf)
                    Dim godown As String = CellOf(ws, heads, r, "Godown")
                    If godown <> "" Then xml.Append("<BATCHALLOCATIONS.LIST>" & vbCrLf & "<GODOWNNAME>" & godown & "</GODOWNNAME>" & vbCrLf & "<AMOUNT>" & AmtText(amount) & "</AMOUNT>" & vbCrLf & "<ACTUALQTY>" & qty & "</ACTUALQTY>" & vbCrLf & "</BATCHALLOCATIONS.LIST>" & vbCrLf)
                    xml.Append("<ACCOUNTINGALLOCATIONS.LIST>" & vbCrLf & "<LEDGERNAME>" & stockLedger & "</LEDGERNAME>" & vbCrLf)
                    xml.Append("<ISDEEMEDPOSITIVE>" & deemed & "</ISDEEMEDPOSITIVE>" & vbCrLf & "<AMOUNT>" & AmtText(amount) & "</AMOUNT>" & vbCrLf)
                    If WithCostCentres Then xml.Append(CostCentreXml(ws, heads, r, amount))
                    xml.Append("</ACCOUNTINGALLOCATIONS.LIST>" & vbCrLf)
                    xml.Append("</ALLINVENTORYENTRIES.LIST>" & vbCrLf)
                    ' An item row never opens a ledger entry or a bill allocation, and entryOpen
                    ' stays False. Following rows without a ledger name therefore add nothing
                    ' until a ledger row appears.
                    Continue For
                End If

                ' Each ledger row closes the previous entry and leaves its own open, so rows below
                ' that name no ledger can still add bill and cost-centre allocations to it.
                If ledger <> "" Then
                    If entryOpen Then xml.Append("</ALLLEDGERENTRIES.LIST>" & vbCrLf)
                    xml.Append("<ALLLEDGERENTRIES.LIST>" & vbCrLf & "<LEDGERNAME>" & ledger & "</LEDGERNAME>" & vbCrLf)
                    xml.Append("<ISDEEMEDPOSITIVE>" & If(amount < 0, "Yes", "No") & "</ISDEEMEDPOSITIVE>" & vbCrLf & "<AMOUNT>" & AmtText(amount) & "</AMOUNT>" & vbCrLf)
                    Dim ledNarr As String = CellOf(ws, heads, r, "LedgerWiseNarration")
                    If ledNarr <> "" Then xml.Append("<NARRATION>" & ledNarr & "</NARRATION>" & vbCrLf)
                    Dim transType As String = CellOf(ws, heads, r, "Trans Type(Cheque/Others)", "Transaction Type(Cheque/Others)")
                    Dim instNo As String = CellOf(ws, heads, r, "Inst No", "Cheque No")
                    ' A bank allocation is written when either column is filled, with the
                    ' transaction type defaulting to Cheque and the date taken from the row's
                    ' Date.
                    If transType <> "" Or instNo <> "" Then
                        xml.Append("<BANKALLOCATIONS.LIST>" & vbCrLf & "<DATE>" & VchDate(CellOf(ws, heads, r, "Date")) & "</DATE>" & vbCrLf)
                        Dim valueDate As String = CellOf(ws, heads, r, "Value Date")
                        If valueDate <> "" Then xml.Append("<INSTRUMENTDATE>" & VchDate(valueDate) & "</INSTRUMENTDATE>" & vbCrLf)
                        xml.Append("<TRANSACTIONTYPE>" & If(transType = "", "Cheque", transType) & "</TRANSACTIONTYPE>" & vbCrLf)
                        xml.Append("<INSTRUMENTNUMBER>" & instNo & "</INSTRUMENTNUMBER>" & vbCrLf & "<AMOUNT>" & AmtText(amount) & "</AMOUNT>" & vbCrLf & "</BANKALLOCATIONS.LIST>" & vbCrLf)
                    End If
                    entryOpen = True
                End If
                ' A row with no ledger name and no open entry, for instance the first row of a
                ' voucher or a row after an item, contributes nothing further.
                If Not entryOpen Then Continue For

                If WithBillWise Then
                    Dim refName As String = CellOf(ws, heads, r, "Ref. Name")
                    Dim billType As String = CellOf(ws, heads, r, "BillType")
                    If refName <> "" Or billType <> "" Then
                        ' Bill Credit 300 and an empty Bill Debit give 300.00. When both are empty
                        ' or equal, the entry's own amount is used.
                        Dim billAmt As Decimal = Amt(CellOf(ws, heads, r, "Bill Credit")) - Amt(CellOf(ws, heads, r, "Bill Debit"))
                        xml.Append("<BILLALLOCATIONS.LIST>" & vbCrLf & "<NAME>" & refName & "</NAME>" & vbCrLf & "<BILLTYPE>" & If(billType = "", "New Ref", billType) & "</BILLTYPE>" & vbCrLf)
                        Dim period As String = CellOf(ws, heads, r, "CreditPeriod")
                        If period <> "" Then xml.Append("<BILLCREDITPERIOD>" & period & "</BILLCREDITPERIOD>" & vbCrLf)
                        xml.Append("<AMOUNT>" & AmtText(If(billAmt = 0, amount, billAmt)) & "</AMOUNT>" & vbCrLf & "</BILLALLOCATIONS.LIST>" & vbCrLf)
                    End If
                End If
                ' Cost-centre allocations go inside the open ledger entry, after any bank and bill
                ' allocations written for the same row.
                If WithCostCentres Then xml.Append(CostCentreXml(ws, heads, r, amount))
            Next
            xml.Append("</DATA>" & vbCrLf & "</BODY>" & vbCrLf & "</ENVELOPE>")
            ' The text is complete in the builder, so the sheet can be restored before the file is
            ' written or the data posted.
            undo_change_symbol(SheetName)

            ' vchCount stays 0 when every data row is blank, and then nothing is saved or sent.
            If vchCount = 0 Then
                EndPrb()
                MessageBox.Show(Me, "No Records to import in tally.", title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' asxmldata forces the file path even when rb_XML is off, and it takes the folder from
            ' savepath instead of the text box.
            If rb_XML.Checked = True Or asxmldata = True Then
                Dim folder As String = If(asxmldata, savepath, txt_FolderPath.Text)
                ' The name is unique only to the second. A second run within the same second finds
                ' the file and writes nothing.
                Dim fileName As String = folder & "\" & title & "_" & Date.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not File.Exists(fileName) Then
                    File.WriteAllText(fileName, xml.ToString)
                    EndPrb()
                    MessageBox.Show(Me, title & " are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    EndPrb()
                    MessageBox.Show(Me, "File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                WINCER_PF.processThread.Show("Importing " & title & "...Please wait")
                TallyPushData(xml.ToString, title)
            End If
        Catch ex As Exception
            EndPrb()
            ' Restoring has its own Try so that a failure there cannot replace the original error
            ' shown below.
            Try
                undo_change_symbol(SheetName)
            Catch ex1 As Exception
            End Try
            MessageBox.Show(Me, ex.Message, title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>The cost-centre allocation of the row's Cost Centre, Cost Category, CC Debit and CC Credit
    ''' columns (the entry's amount when both are empty); "" when the row names no cost centre.</summary>
    Private Function CostCentreXml(ByVal ws As Object, ByVal heads As Dictionary(Of String, Integer), ByVal r As Integer, ByVal amount As Decimal) As String
        Dim centre As String = CellOf(ws, heads, r, "Cost Centre")
        If centre = "" Then Return ""
        ' CC Debit 200 with no CC Credit gives -200.00. When the net is zero, the ledger or stock
        ' entry's amount is used instead.
        Dim ccAmt As Decimal = Amt(CellOf(ws, heads, r, "CC Credit")) - Amt(CellOf(ws, heads, r, "CC Debit"))
        Return "<CATEGORYALLOCATIONS.LIST>" & vbCrLf & "<CATEGORY>" & CellOf(ws, heads, r, "Cost Category") & "</CATEGORY>" & vbCrLf &
            "<COSTCENTREALLOCATIONS.LIST>" & vbCrLf & "<NAME>" & centre & "</NAME>" & vbCrLf & "<AMOUNT>" & AmtText(If(ccAmt = 0, amount, ccAmt)) & "</AMOUNT>" & vbCrLf &
            "</COSTCENTREALLOCATIONS.LIST>" & vbCrLf & "</CATEGORYALLOCATIONS.LIST>" & vbCrLf
    End Function

    ''' <summary>
    ''' The flags are passed in the order inventory, cost centres, bill-wise, attendance. Each
    ''' wrapper below differs only in these four values.
    ''' </summary>
    Protected Sub ImportAccVouchers_NEw(ByVal SheetName As String)
        ImportVouchersFromSheet(SheetName, False, False, False, False)
    End Sub

    Protected Sub ImportAccCostcentresBillWise_New(ByVal SheetName As String)
        ImportVouchersFromSheet(SheetName, False, True, True, False)
    End Sub

    Protected Sub ImportAccCostcentres_New(ByVal SheetName As String)
        ImportVouchersFromSheet(SheetName, False, True, False, False)
    End Sub

    Protected Sub ImportAccBillWiseVouchers_New(ByVal SheetName As String)
        ImportVouchersFromSheet(SheetName, False, False, True, False)
    End Sub

    ''' <summary>
    ''' Item rows become inventory entries, but their cost-centre columns are ignored because the
    ''' cost-centre flag is off.
    ''' </summary>
    Protected Sub InventoriesVouchers_New(ByVal SheetName As String)
        ImportVouchersFromSheet(SheetName, True, False, False, False)
    End Sub

    Protected Sub Import_Inventories_CC_BW_Voucher_New(ByVal SheetName As String)
        ImportVouchersFromSheet(SheetName, True, True, True, False)
    End Sub

    Protected Sub Import_Inventories_CC_Voucher_New(ByVal SheetName As String)
        ImportVouchersFromSheet(SheetName, True, True, False, False)
    End Sub

    Protected Sub InventoriesBillWiseVouchers(ByVal SheetName As String)
        ImportVouchersFromSheet(SheetName, True, False, True, False)
    End Sub

    ''' <summary>
    ''' Only the attendance path is used: every ledger, item, bill and cost-centre column is
    ''' ignored, and vouchers are built from attendance entries alone.
    ''' </summary>
    Protected Sub AttendanceVouchers(ByVal SheetName As String)
        ImportVouchersFromSheet(SheetName, False, False, False, True)
    End Sub
#End Region

End Class
