' Builds a journal-voucher register from Tally in the active Excel workbook. JournalBasic sends an
' XML export request for Journal Vouchers through Response_TallyRequest, parses each VOUCHER in
' the reply and writes one DataGridView row per ledger entry, optionally adding parent and primary
' group from Tally over ODBC. The grid is then copied through the clipboard onto a new worksheet.
' That sheet is formatted and loses the columns whose options are unticked, and it can be sorted
' and handed to the trend-line routines. Excel alerts and screen updating are switched off at the
' start and switched back on before each Exit Sub and at the end.
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Text
Imports System.Text.RegularExpressions
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports WINCER_Tab
Imports WINCER_GRD
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.Win32.TaskScheduler
Imports System.Xml
Imports System.Data.Odbc
Imports Newtonsoft.Json

Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole report in one pass with no return value. Its inputs are the form's radio
    ''' buttons, check boxes and date pickers. Its outputs are the grid, a new worksheet and shared
    ''' fields such as gReSecFld, GFName and the activity-log fields.
    ''' </summary>
    Private Sub JournalBasic()
        ' Both stay off for the whole run. Every Exit Sub below first sets them back to True, so
        ' any new early return must do the same.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' A reversed custom period is rejected before any request is sent; the Active Fin. Year
        ' request sends no dates.
        If Rb_Custom_Vch.Checked = True AndAlso Dtp_StartDate_Vch.Value.Date > Dtp_EndDate_Vch.Value.Date Then 'Job ID : 1858
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        ' Starts only after the date check passes. Each later exit path calls EndProgressBar
        ' before returning.
        STartProgressBar()

        Dim Response As String = Nothing

        ' Cleared so that when neither the gateway nor the custom radio button is checked, Nothing
        ' is recorded in gReSecFld.
        RequestXML = Nothing

        Try
            ' Both requests ask Tally for the Journal Vouchers report in XML. The custom one adds
            ' SVFROMDATE and SVTODATE as day/month/year without zero padding, so the fifth day of
            ' the third month is sent as 5/3 followed by the year.
            If Rb_TallyGateway_Vch.Checked = True Then 'Job ID : 1858
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ElseIf Rb_Custom_Vch.Checked = True Then 'Job ID : 1858
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Vch.Value.Day & "/" & Dtp_StartDate_Vch.Value.Month & "/" & Dtp_StartDate_Vch.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate_Vch.Value.Day & "/" & Dtp_EndDate_Vch.Value.Month & "/" & Dtp_EndDate_Vch.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            End If

            ' The exact request text is kept here and later copied into the activity-log field
            ' ALgReSecFld.
            gReSecFld = RequestXML

            Response = Nothing

            ' An exception from Response_TallyRequest falls to the outer catch, which reports a
            ' connection error and stops.
            Response = Response_TallyRequest()

            Try
                ' Removes every question mark from the reply. If Response is Nothing, the
                ' NullReferenceException is swallowed and the Nothing check further down handles
                ' it.
                Response = Response.Replace("?", "")
            Catch ex As Exception
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        ' In Visual Basic a String compared with = Nothing is also true for an empty string, so
        ' both a null and an empty reply end the run quietly here.
        If Response = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        Try
            Dim original As New String(Response)
            ' Encoded CR/LF and &quot; entities are removed before parsing, so narrations come out
            ' on one line and lose their quotes.
            Dim matchLineBreaksRE As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
            Dim stripped As String = matchLineBreaksRE.Replace([original], "")
            Response = stripped
        Catch ex As Exception
        End Try

        ' Any failure while reading vouchers shows the exception text and stops before anything is
        ' written to Excel. This includes a reply that cannot be parsed even from the file.
        Try
            Dim VoucherXml As New XmlDocument()

            Try
                VoucherXml.Load(New StringReader(Response))
            Catch ex As Exception
                ' If the reply is not well-formed XML, GetNewXMLFile is given the text and
                ' test_Db.XML is then loaded from the WINCER\T_CAAT folder. That file is deleted
                ' near the end of the method.
                GetNewXMLFile(Response)
                VoucherXml.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End Try

            ' Only VOUCHER elements at this exact absolute path are read. Vouchers placed anywhere
            ' else in the reply are ignored.
            Dim VoucherNodeList As XmlNodeList = VoucherXml.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER") 'Job ID: 1841

            For Each VoucherNode As XmlNode In VoucherNodeList
                Dim DateS As String = Nothing
                Dim VchTypeName As String = Nothing
                Dim VoucherNo As String = Nothing
                Dim DateString As String = Nothing
                Dim PartyLdgName As String = Nothing
                Dim narration As String = Nothing

                ' Each field is read in its own Try, so a missing child element leaves only that
                ' value as Nothing and does not drop the voucher.
                Try
                    DateS = VoucherNode.SelectSingleNode("DATE").InnerText
                Catch ex As Exception
                End Try
                Try
                    VchTypeName = VoucherNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                Catch ex As Exception
                End Try
                Try
                    VoucherNo = VoucherNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                Catch ex As Exception
                End Try
                Try
                    PartyLdgName = VoucherNode.SelectSingleNode("PARTYLEDGERNAME").InnerText
                Catch ex As Exception
                End Try
                Try
                    narration = VoucherNode.SelectSingleNode("NARRATION").InnerText
                Catch ex As Exception
                End Try

                Try
                    ' DATE is read as yyyymmdd: characters 7 to 8 are the day, 5 to 6 the month
                    ' (passed to getMonthName) and 1 to 4 the year, joined with spaces. The CDate
                    ' result is overwritten on the next line, so it only decides whether the catch
                    ' runs, and the catch builds the same text.
                    If DateS IsNot Nothing AndAlso DateS.Length >= 8 Then
                        DateString = CDate(DateS.Substring(6, 2) & "/" & DateS.Substring(4, 2) & "/" & DateS.Substring(0, 4))
                        DateString = DateS.Substring(6, 2) & " " & getMonthName(DateS.Substring(4, 2)) & " " & DateS.Substring(0, 4) 'Job ID: 1864
                    End If
                Catch ex As Exception
                    ' A DATE shorter than 8 characters never reaches this block; it leaves the
                    ' date cell empty.
                    DateString = DateS.Substring(6, 2) & " " & getMonthName(DateS.Substring(4, 2)) & " " & DateS.Substring(0, 4) 'Job ID: 1864
                End Try

                ' Grid columns used: 0 date, 1 ledger, 2 voucher type, 3 voucher number, 4 amounts
                ' containing a minus sign, 5 other amounts, 6 party ledger, 7 narration, 8 parent,
                ' 9 primary group. A voucher's first ledger entry fills this same row; a voucher
                ' with no entries keeps a row without ledger or amount.
                DGV_Display_Vch.Rows.Add()
                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = DateString
                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTypeName
                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VoucherNo
                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = PartyLdgName
                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = narration

                ' ALLLEDGERENTRIES.LIST is a literal element name. The dot belongs to the name and
                ' is not an XPath operator.
                Dim LedgerEntries As XmlNodeList = VoucherNode.SelectNodes("ALLLEDGERENTRIES.LIST")

                ' Counts the voucher's ledger entries. At 0 the entry fills the row already added
                ' for the voucher; any higher value adds a new row.
                Dim iValueDisplay As Integer = Nothing
                iValueDisplay = 0

                For Each LedgerEntry As XmlNode In LedgerEntries
                    If iValueDisplay = 0 Then
                        Dim LedgerName As String = ""
                        Dim LedgerAmount As String = ""

                        ' If LEDGERNAME is missing, AMOUNT is never read, so LedgerAmount stays
                        ' empty and an empty value lands in column 5.
                        Try
                            LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                            LedgerAmount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                        Catch ex As Exception
                        End Try

                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = LedgerName 'Ledger Name

                        ' Amounts containing a minus sign go to column 4 with the sign removed,
                        ' others to column 5; for example -1500.00 gives 1500.00 in column 4. When
                        ' the text holds an equals sign, only the part between the first and
                        ' second equals signs is kept, minus the rupee prefix.
                        If LedgerAmount.Contains("-") Then
                            If LedgerAmount.Contains("=") Then
                                Dim str As String = LedgerAmount
                                Dim substrings() As String = str.Split("="c)
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = substrings(1).Replace("-₹ ", "")
                            Else
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                            End If
                        Else
                            If LedgerAmount.Contains("=") Then
                                Dim str As String = LedgerAmount
                                Dim substrings() As String = str.Split("="c)
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = substrings(1).Replace(" ₹ ", "")
                            Else
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = LedgerAmount
                            End If
                        End If
                    Else
                        ' Later entries of the same voucher repeat date, type, number and party on
                        ' a new row but leave narration empty, so narration appears once per
                        ' voucher.
                        DGV_Display_Vch.Rows.Add()
                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = DateString
                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTypeName
                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VoucherNo
                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = PartyLdgName

                        Dim LedgerName As String = ""
                        Dim LedgerAmount As String = ""

                        Try
                            LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                            LedgerAmount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                        Catch ex As Exception
                        End Try

                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = LedgerName 'Ledger Name

                        If LedgerAmount.Contains("-") Then
                            If LedgerAmount.Contains("=") Then
                                Dim str As String = LedgerAmount
                                Dim substrings() As String = str.Split("="c)
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = substrings(1).Replace("-₹ ", "")
                            Else
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                            End If
                        Else
                            If LedgerAmount.Contains("=") Then
                                Dim str As String = LedgerAmount
                                Dim substrings() As String = str.Split("="c)
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = substrings(1).Replace(" ₹ ", "")
                            Else
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = LedgerAmount
                            End If
                        End If
                    End If
                    iValueDisplay = iValueDisplay + 1
                Next
            Next
        Catch ex As Exception
            EndProgressBar()

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        ' Parent and primary group come from Tally's ODBC interface, not from the XML reply. Any
        ' failure here is swallowed and leaves columns 8 and 9 empty.
        If Chk_Trans_Parent_Vch.Checked = True Or Chk_Trans_PriGrp_Vch.Checked = True Then
            Try
                Dim conn As New OdbcConnection()
                Dim dt1 As New DataTable()

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matches the bitness of the hosting Excel process. Both DSNs use port 9000.
                    If IntPtr.Size = 4 Then
                        conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim str As String = ""
                str = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                ' The adapter runs the ledger query on this connection. The Finally block closes
                ' and disposes the connection and adapter even when Fill throws.
                conn.Open()
                Dim adp As New OdbcDataAdapter(str, conn)
                Try
                    adp.Fill(dt1)
                Finally
                    conn.Close()
                    adp.Dispose()
                    conn.Dispose()
                End Try

                ' Each ledger returned by Tally is compared case-insensitively with column 1 of
                ' every grid row. The cost grows with ledgers times rows, and every matching row
                ' receives the parent and primary group.
                For Each dr As DataRow In dt1.Rows
                    For j As Integer = 0 To DGV_Display_Vch.RowCount - 1
                        If LCase(dr(0)) = LCase(DGV_Display_Vch.Rows(j).Cells(1).Value) Then
                            DGV_Display_Vch.Rows(j).Cells(8).Value = dr(1) 'Parent
                            DGV_Display_Vch.Rows(j).Cells(9).Value = dr(2) 'Primary Group
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
        End If

        Try
            ' Reduces both amount columns to digits and dots only; for example 1,234.50 Dr becomes
            ' 1234.50. Cells that are Nothing are left alone.
            For I As Integer = 0 To DGV_Display_Vch.Rows.Count - 1
                If DGV_Display_Vch.Rows(I).Cells(4).Value Is Nothing Then
                Else
                    ' Column 4 first loses any remaining minus sign, which the character filter
                    ' below would also remove.
                    DGV_Display_Vch.Rows(I).Cells(4).Value = DGV_Display_Vch.Rows(I).Cells(4).Value.ToString.Replace("-", "")

                    Dim sValue As String = DGV_Display_Vch.Rows(I).Cells(4).Value

                    If sValue = Nothing Then
                    Else
                        ' For Each walks the string as it was when the loop began, so reassigning
                        ' sValue inside does not disturb the iteration. Each Replace removes all
                        ' copies of a rejected character at once.
                        For Each item In sValue
                            Select Case item
                                Case "0"c To "9"c, "."c
                                Case Else
                                    sValue = sValue.Replace(CStr(item), String.Empty)
                            End Select
                        Next
                    End If

                    DGV_Display_Vch.Rows(I).Cells(4).Value = sValue
                End If

                If DGV_Display_Vch.Rows(I).Cells(5).Value Is Nothing Then
                Else
                    Dim sValue As String = DGV_Display_Vch.Rows(I).Cells(5).Value

                    If sValue = Nothing Then
                    Else
                        For Each item In sValue
                            Select Case item
                                Case "0"c To "9"c, "."c
                                Case Else
                                    sValue = sValue.Replace(CStr(item), String.Empty)
                            End Select
                        Next
                    End If

                    DGV_Display_Vch.Rows(I).Cells(5).Value = sValue
                End If
            Next
        Catch ex As Exception
        End Try

        DGV_Display_Vch.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DGV_Display_Vch.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' GFName names the activity-log entry and, through ListOfSheetNames, the new sheet. If
        ' neither radio button is checked it keeps whatever value it already held.
        If Rb_Details_Vch.Checked = True Then
            GFName = "JournalRegister_Details"
        ElseIf Rb_Summary_Vch.Checked = True Then
            GFName = "JournalRegister_Summary"
        End If

        Try
            ' Logging is skipped on reruns. Otherwise the report name, request text and active
            ' workbook, sheet and path are copied into the log fields before TCAAT_AddTo_Table(1).
            ' This runs before the empty-result check, so a run with no rows is still logged.
            If TCAAT_Rerun_Status = "Yes" Then
            Else
                Try
                    GetCompanyName()
                Catch ex As Exception
                End Try

                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld

                Try
                    ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                Catch ex As Exception
                End Try

                Try
                    ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                End Try

                Try
                    ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Catch ex As Exception
                End Try

                ALgReintFld = "Journal - Vouchers"

                TCAAT_AddTo_Table(1)
            End If
        Catch ex As Exception
        End Try

        ' An empty grid means no VOUCHER was found at the XPath above. The form closes and no
        ' sheet is added.
        If DGV_Display_Vch.RowCount = 0 Then
            EndProgressBar()
            MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Exit Sub
        End If

        ' The second argument of Worksheets.Add is After, so the new sheet goes right after the
        ' active one. It then becomes the ActiveSheet that all following lines write to.
        Dim Newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)) '3840

        Dim SheetName As String = GFName

        ' If renaming fails, the error is ignored and the sheet keeps Excel's default name.
        Try
            Dim SheetNme As String = ListOfSheetNames(SheetName)
            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetNme
        Catch
        End Try

        Try
            Delimiters()
        Catch ex As Exception
        End Try

        ' Row 1 gets the grid's header texts. The column deletion and the empty-sheet check
        ' further down rely on these header strings.
        For c As Integer = 0 To DGV_Display_Vch.Columns.Count - 1
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_Display_Vch.Columns(c).HeaderText.ToString
        Next

        Dim ActiveWrkSht = Globals.ThisAddIn.Application.ActiveSheet
        Dim MissVal = System.Reflection.Missing.Value
        Dim rng = ActiveWrkSht.range("A1", MissVal)

        rng.EntireRow.Font.Bold = True

        ' The rows travel as tab-separated Unicode text without headers, replacing whatever the
        ' user had on the clipboard. The clipboard is cleared after pasting.
        DGV_Display_Vch.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DGV_Display_Vch.SelectAll()
        Dim data As String = TryCast(DGV_Display_Vch.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
        Clipboard.SetText(data, TextDataFormat.UnicodeText)

        ' The target starts at A2 below the headers and ends at row RowCount + 1, so 50 grid rows
        ' end in row 51. ConvertToLetter supplies the last column's letter.
        rng = ActiveWrkSht.Range("A2:" & ConvertToLetter(DGV_Display_Vch.ColumnCount) & DGV_Display_Vch.RowCount + 1, MissVal)
        rng.Select() 'Job ID: 1841
        ActiveWrkSht.Paste()
        Clipboard.Clear()
        rng = Nothing
        releaseObject1(ActiveWrkSht)

        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

        'For formatting 
        For coll As Integer = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1
            ' Columns wider than 80 after autofit are capped at 80 and set to wrap, so long
            ' narrations grow taller instead of wider.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, coll + 1).entirecolumn.select()

            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, coll + 1).entirecolumn.WrapText = True
            End If

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, coll + 1).select() 'Job ID: 1841
        Next

        Try
            ' Columns E and F hold grid columns 4 and 5, the two amount columns, and get the Comma
            ' number style.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try

        FreezeHeaderRow()

        'Job ID : 1858
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Try
            ' Columns A, D, E and F are right-aligned. Application.Cells refers to the active
            ' sheet, which is still the new report sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 1).select()
        Catch ex As Exception
        End Try

        If Rb_Details_Vch.Checked = True Then
        ElseIf Rb_Summary_Vch.Checked = True Then
            Try
                ' Summary mode keeps only rows with a value in column E, the minus-sign amounts,
                ' by deleting each row whose E cell is blank. SpecialCells throws when no blank
                ' cell exists, and the catch absorbs that.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Catch ex As Exception
            End Try
        End If

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' Header cells are checked from column 15 down to 1, so a deletion only shifts columns
            ' already checked; headers past column 15 are never examined. A column is removed when
            ' its header matches the text tied to an unticked option.
            Dim ICount As Integer = 15

            Do Until ICount < 1

                If Chk_Trans_PriGrp_Vch.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ICount).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ICount).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If Chk_Trans_Parent_Vch.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ICount).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ICount).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If Chk_Narration_Vch.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ICount).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ICount).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If Chk_PartyLedgerName_Vch.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ICount).Value = "PartyName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ICount).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                ICount = ICount - 1
            Loop
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.Cells(1, 1).Select()

        EndProgressBar()

        Try
            ' Removes the fallback file written when the reply could not be parsed directly.
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try

        Try
            ' If row 2 is empty in A to E, for example after the summary deletion removed every
            ' data row, the whole sheet is cleared and marked No Records Found.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            End If
        Catch ex As Exception
        End Try

        ' For trend lines the workbook is saved first. The data is then sorted by ledger in column
        ' B and, within each ledger, by date in column A.
        If Chk_Trendlines_Vch.Checked = True Then
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            Dim ActSheetName As String = Nothing
            ActSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim LastRow As Integer = 0

            LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim ColmVar As String = ""

            ' UsedRange.Address is two absolute cell references joined by a colon. The part after
            ' the colon goes through REMOVEALPHA and is put in front of LastRow to close the sort
            ' range.
            ColmVar = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            Dim words As String() = ColmVar.Split(New Char() {":"c})
            Dim word1 As String = ""
            word1 = words(1)
            word1 = REMOVEALPHA(word1)

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & word1 & LastRow & "").Select()

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActSheetName & "").Sort.SortFields.Clear()

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActSheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal) 'Ledger

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActSheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal) 'Date

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActSheetName & "").Sort
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & word1 & LastRow & ""))
                    .Header = Excel.XlYesNoGuess.xlGuess
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try
        End If

        Try
            TL_DeleteColumn()
            ' The status is set to True whether or not trend lines were requested. DB_TrendLines
            ' and the parent and primary-group step run only when the box is ticked.
            TCAAT_TrendlineStatus = "True"
            If Chk_Trendlines_Vch.Checked = True Then
                Try
                    DB_TrendLines()
                    TrendLine_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' Add_ParentAndPrimaryGroup runs when either flag holds the string True after
                    ' DB_TrendLines.
                    If DB_Trendline_ParentStatus = "True" Or DB_Trendline_PrimaryGroupStatus = "True" Then
                        Add_ParentAndPrimaryGroup()
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        ' Close returns and execution continues, so alerts and screen updating are still restored
        ' after the form closes.
        Me.Close()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
