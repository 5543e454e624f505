' Turns Tally ledger voucher data into Excel worksheets from a form. Btn_Ok_Click gathers ledger
' names and optional voucher types, calls LedVch_Lines for each ledger over the chosen dates, and
' hands the rows to LedVch_WriteSheet, either one sheet per ledger or one combined sheet.
' LedVch_Lines posts an XML export request and flattens the reply into eight-item rows whose order
' matches Headers. Both helpers are Friend Shared, so they need no form instance. Excel alerts and
' screen updating stay off for the whole run and are turned back on at the end.
Imports System.IO
Imports System.Xml
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerVoucher
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the Ledger Vouchers of the chosen ledgers for the period (Dtp_StartDate to
    ''' Dtp_EndDate): the ledger typed in Txt_Specified (Specific), or those ticked under Ledgers or
    ''' Parent (Selected). Voucher types: All, or those ticked in Chk_Ext_VchType. One sheet
    ''' LedgerVouchers, or one sheet per ledger with Chk_Ledgerwise; Index Sheet adds the index.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Dim Ledgers As New List(Of String)
        If Rb_Specific.Checked = True Then
            ' A blank or whitespace-only entry adds nothing, so the empty-list check below shows
            ' its message.
            If Txt_Specified.Text.Trim <> "" Then Ledgers.Add(Txt_Specified.Text.Trim)
        ElseIf Rb_Group.Checked = True Then
            For Each item In Chk_Grpledger.CheckedItems
                Ledgers.Add(item.ToString)
            Next
        Else
            For Each item In Chk_SelectLedger.CheckedItems
                Ledgers.Add(item.ToString)
            Next
        End If
        If Ledgers.Count = 0 Then
            MessageBox.Show("Please select Ledger name to perform this function", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Nothing means every voucher type is kept. The names are lower-cased because LedVch_Lines
        ' lower-cases each row's type before matching.
        Dim VchTypes As List(Of String) = Nothing
        If Rb_SpecificVch.Checked = True Then
            VchTypes = New List(Of String)
            For Each item In Chk_Ext_VchType.CheckedItems
                VchTypes.Add(LCase(item.ToString))
            Next
            If VchTypes.Count = 0 Then
                MessageBox.Show("Please Select any voucher type to perform.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' Alerts and screen updating stay off until the end of the method. Every path switches
        ' them back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        STartProgressBar()
        Try
            Dim Headers() As String = {"Date", "Ledger Name", "Corr.LedgerName", "Vch Type", "Vch Number", "Debit", "Credit", "Narration"}
            Dim All As New List(Of Object())
            For Each LedName In Ledgers
                Dim Lines As List(Of Object()) = LedVch_Lines(LedName, Dtp_StartDate.Value, Dtp_EndDate.Value, VchTypes)
                If Chk_Ledgerwise.Checked = True Then
                    ' Removes the characters Excel rejects in sheet names. Ledgers with no rows
                    ' get no sheet, and in this mode no "no vouchers" message is shown.
                    If Lines.Count > 0 Then LedVch_WriteSheet(Headers, Lines, Regex.Replace(LedName, "[:\\/?*\[\]]", ""))
                Else
                    All.AddRange(Lines)
                End If
            Next
            If Chk_Ledgerwise.Checked = False Then
                ' This early exit skips the cleanup at the end, so the progress bar and Excel
                ' settings are restored here first.
                If All.Count = 0 Then
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("There are no vouchers for the selected ledgers.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                LedVch_WriteSheet(Headers, All, "LedgerVouchers")
            End If
            If Chk_IndexSheet.Checked = True Then
                IndexSheet()
            End If
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Asks Tally for the Ledger Vouchers report of one ledger and returns a line per voucher: date,
    ''' ledger, the other side's ledger, type, number, debit, credit and narration. VchTypes, when
    ''' given, keeps only those voucher types (lower case). Frm_LedgerVoucherNew uses it too.
    ''' </summary>
    Friend Shared Function LedVch_Lines(ByVal LedName As String, ByVal FromDate As Date, ByVal ToDate As Date, ByVal VchTypes As List(Of String)) As List(Of Object())
        ' The ledger name goes inside an XML element, so & and < are escaped first. The dates fill
        ' SVFROMDATE and SVTODATE. The request is stored in RequestXML before
        ' Response_TallyRequest is called with no argument.
        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & LedName.Replace("&", "&amp;").Replace("<", "&lt;") & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Strings.Format(FromDate, "dd/MM/yyyy") & """</ADD><ADD> SET: SVTODATE :""" & Strings.Format(ToDate, "dd/MM/yyyy") & """</ADD><ADD> SET:ExplodeNarrFlag :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
        Dim Reply As String = Response_TallyRequest()
        Try
            ' Any exception from HttpReplace is ignored so that the reply is still parsed.
            HttpReplace()
        Catch ex As Exception
        End Try
        Dim Lines As New List(Of Object())
        ' In VB, = Nothing is also true for an empty string, so an empty reply gives an empty
        ' list.
        If Reply = Nothing Then Return Lines
        ' Turns encoded line breaks and the character with code 5 into spaces, so that narrations
        ' stay on one line and the XML loads.
        Reply = New Regex("&#13;&#10;|&#10;|&#13;").Replace(Reply, " ").Replace(Chr(5), Space(1))
        Dim doc As New XmlDocument()
        doc.Load(New StringReader(Reply))
        ' The reply is a flat run of fields; each DSPVCHDATE starts the next voucher.
        Dim Line() As Object = Nothing
        For Each Node As XmlNode In doc.DocumentElement.ChildNodes
            Dim Value As String = Node.InnerText.Trim
            Select Case Node.Name
                Case "DSPVCHDATE"
                    ' A row is stored only when the next date arrives. The last row is added after
                    ' the loop. Fields that come before the first date are dropped.
                    If Line IsNot Nothing Then Lines.Add(Line)
                    Line = New Object(7) {}
                    Dim d As Date
                    ' For example, "1-Apr-23" matches d-MMM-yy and is stored as an OLE Automation
                    ' date serial, so Excel shows it as a date. Text that does not parse is kept
                    ' as it is.
                    If Date.TryParseExact(Value, {"d-MMM-yy", "d-MMM-yyyy", "dd-MM-yyyy", "yyyyMMdd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                        Line(0) = d.ToOADate
                    Else
                        Line(0) = Value
                    End If
                    Line(1) = LedName
                Case "DSPVCHLEDACCOUNT" : If Line IsNot Nothing Then Line(2) = Value
                Case "DSPVCHTYPE" : If Line IsNot Nothing Then Line(3) = Value
                ' For example, "(No. :12)" becomes "12".
                Case "DSPEXPLVCHNUMBER" : If Line IsNot Nothing Then Line(4) = Value.Replace("(No. :", "").Replace(")", "").Trim
                ' For example, "1,234.50 Dr" is stripped to "1234.50", and Val gives 1234.5. Abs
                ' keeps it positive. An empty field leaves the cell Nothing.
                Case "DSPVCHDRAMT" : If Line IsNot Nothing And Value <> "" Then Line(5) = Math.Abs(CDec(Val(Regex.Replace(Value, "[^0-9.\-]", ""))))
                Case "DSPVCHCRAMT" : If Line IsNot Nothing And Value <> "" Then Line(6) = Math.Abs(CDec(Val(Regex.Replace(Value, "[^0-9.\-]", ""))))
                Case "VCHLEDNARREXPLOSION" : If Line IsNot Nothing Then Line(7) = Value
            End Select
        Next
        If Line IsNot Nothing Then Lines.Add(Line)
        If VchTypes IsNot Nothing Then
            Lines = Lines.Where(Function(l) VchTypes.Contains(LCase(CStr(l(3))))).ToList()
        End If
        Return Lines
    End Function

    ''' <summary>Writes the lines under Headers to a new sheet after the active one (a free name from ShtName).</summary>
    Friend Shared Sub LedVch_WriteSheet(ByVal Headers() As String, ByVal Lines As List(Of Object()), ByVal ShtName As String)
        ' The array has one header row plus one row per line. With 3 lines and 8 headers it is a
        ' 4-by-8 array. Each line must hold at least Headers.Length items.
        Dim Data(Lines.Count, Headers.Length - 1) As Object
        For c As Integer = 0 To Headers.Length - 1
            Data(0, c) = Headers(c)
            For r As Integer = 0 To Lines.Count - 1
                Data(r + 1, c) = Lines(r)(c)
            Next
        Next
        ' The name is cut to 28 characters so it stays under Excel's 31-character limit for sheet
        ' names.
        If ShtName.Length > 28 Then ShtName = ShtName.Substring(0, 28)
        ' The new sheet is added after the active sheet and becomes the active sheet. The lines
        ' below rely on that.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ShtName)
        Dim Sht = Globals.ThisAddIn.Application.ActiveSheet
        ' The whole array is written in one Range assignment instead of cell by cell.
        Sht.Range(Sht.Cells(1, 1), Sht.Cells(Lines.Count + 1, Headers.Length)).Value = Data
        Sht.Tab.ColorIndex = 33
        Sht.Rows(1).Font.Bold = True
        ' Column A holds the date serials, and columns F and G hold the debit and credit amounts.
        Sht.Columns("A:A").NumberFormat = "dd-mm-yyyy"
        Sht.Columns("F:G").NumberFormat = "_(* #,##0.00_);_(* (#,##0.00);_(* ""-""??_);_(@_)"
        Sht.Columns.AutoFit()
        FreezeHeaderRow()
        Sht.Range("A1").Select()
    End Sub

End Class
