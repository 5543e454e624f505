' Pulls journal vouchers from an accounting server as XML, flattens them into the
' Dgv_JournalVoucher grid with one row per ledger entry, adds each ledger's parent and primary
' group read over ODBC, and writes the grid to a new Excel worksheet. The request is built from
' the form's radio buttons and date pickers and stored in gReSecFld before Response_TallyRequest
' runs. The response is then cleaned, parsed with XmlDocument and walked voucher by voucher. Once
' the grid is filled, the amount columns are cut down to digits and points, an activity log entry
' may be added, and the grid is pasted through the clipboard into a sheet that is then formatted.
' Most steps swallow their own exceptions so that later steps still run.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Data
Imports System.Data.Odbc
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Reflection

Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' After this runs, the grid columns hold: 0 date, 1 ledger name, 2 voucher type, 3 voucher
    ''' number, 4 amounts that carried a minus sign, 5 the other amounts, 6 party ledger, 7
    ''' narration (first entry only), 8 ledger parent and 9 primary group. The sheet columns E and
    ''' F, which get the Comma style later, are grid columns 4 and 5.
    ''' </summary>
    Private Sub Journal_ExtractNewLogic()

        ' Alerts and redraw are switched off so that the sheet inserts, deletes and pastes below
        ' run without prompts or flicker.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' The check runs only for the custom option, the one that sends dates.
        If Rb_Custom_Ext.Checked = True AndAlso Dtp_StartDate_Ext.Value.Date > Dtp_EndDate_Ext.Value.Date Then
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The progress bar starts only after the date check passes. Every later exit path
        ' (connection error, empty response, parse error, normal end) calls EndProgressBar.
        STartProgressBar()


        Dim TextResponse As String = Nothing
        Dim strKEEP As String


        ' The field is cleared first, so if neither extraction option is checked the request sent
        ' is Nothing rather than the previous run's XML.
        RequestXML = Nothing

        Try

            ' The gateway option sends no SVFROMDATE or SVTODATE, so the export covers whatever
            ' period the server applies by default.
            If Rb_TallyGateway_Ext.Checked = True Then
                RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" + "<ID>Journal Vouchers</ID>" + "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Journal Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


            ElseIf Rb_Custom_Ext.Checked = True Then
                ' Day and month are plain integers, so they are not zero-padded. A start of day 5
                ' in month 4 is sent as 5/4/ followed by the four-digit year.
                RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" + "<ID>Journal Vouchers</ID>" + "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE>" & "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE>" & "</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Journal Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


            End If

            ' gReSecFld holds the request before Response_TallyRequest runs. It is later copied to
            ' ALgReSecFld for the activity log.
            gReSecFld = RequestXML
            TextResponse = Nothing
            TextResponse = Response_TallyRequest()

            Try
                ' Every question mark is stripped from the response, including any inside names or
                ' narration. If the response is Nothing, the exception is swallowed and
                ' TextResponse stays Nothing for the check below.
                TextResponse = TextResponse.Replace("?", "")
            Catch ex As Exception

            End Try

            Try
                ' Failures from HttpReplace are swallowed here, so they never reach the outer
                ' handler that reports a connection error.
                HttpReplace()
            Catch ex As Exception

            End Try


        Catch ex As Exception
            ' On a request failure no sheet is created and no log entry is written. Screen
            ' updating is restored before the message box.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try


        Try
            HttpReplace()
        Catch ex As Exception

        End Try


        ' A Nothing response stops the progress bar and informs the user. No sheet is created and
        ' nothing is logged.
        If TextResponse = Nothing Then
            ' In Visual Basic, comparing a string with Nothing using = is also true for an empty
            ' string, so an empty response lands in this branch too.
            EndProgressBar()
            MessageBox.Show("No response received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Try
                ' The raw response is kept in strKEEP. If the regex step fails, TextResponse keeps
                ' its unfiltered value and parsing still goes ahead.
                strKEEP = TextResponse

                ' Encoded CR and LF characters and &quot; entities are removed before parsing.
                ' Narration text therefore loses its line breaks and double quotes.
                Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim str As String = strKEEP
                Dim strReplaced As String = rgx.Replace(str, "")
                TextResponse = strReplaced

            Catch ex As Exception

            End Try


            Try
                Dim XMLLoad As New XmlDocument

                Try
                    ' The first attempt parses the string in memory. Any XML error sends control
                    ' to the file-based fallback.
                    XMLLoad.Load(New StringReader(TextResponse))
                Catch ex As Exception
                    ' For the fallback, GetNewXMLFile is given the response, and the fixed path
                    ' under pfFolderPath is then loaded. That same path is deleted near the end of
                    ' the method whether or not it was used.
                    GetNewXMLFile(TextResponse)
                    XMLLoad.Load(pfFolderPath & "" & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                ' The absolute path only picks up VOUCHER elements under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE. An empty result leaves the grid at zero rows,
                ' which leads to the empty-sheet branch below.
                Dim nodelist As XmlNodeList = XMLLoad.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")



                ' Each voucher adds at least one grid row, and one more row for each ledger entry
                ' after its first.
                For Each nde As XmlNode In nodelist

                    Dim dateVoucher As String = Nothing
                    Dim voucherType As String = Nothing
                    Dim voucherNumber As String = Nothing
                    Dim vrLedgerName As String = Nothing

                    Dim vrPartyLedgerName As String = Nothing
                    Dim vrNarration As String = Nothing


                    ' SelectSingleNode returns Nothing when the child is absent. Reading InnerText
                    ' then throws, the exception is caught, and the field stays Nothing, so the
                    ' matching grid cell is left empty.
                    Try
                        dateVoucher = nde.SelectSingleNode("DATE").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        voucherType = nde.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        voucherNumber = nde.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        vrPartyLedgerName = nde.SelectSingleNode("PARTYLEDGERNAME").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        vrNarration = nde.SelectSingleNode("NARRATION").InnerText

                    Catch ex As Exception

                    End Try


                    Dim Journal_Date As String = Nothing

                    Try

                        ' DATE is read as yyyyMMdd: Substring(6,2) is the day, Substring(4,2) the
                        ' month and Substring(0,4) the year. Values shorter than 8 characters
                        ' leave Journal_Date as Nothing.
                        If dateVoucher IsNot Nothing AndAlso dateVoucher.Length >= 8 Then
                            Journal_Date = dateVoucher.Substring(6, 2) & "/" & dateVoucher.Substring(4, 2) & "/" & dateVoucher.Substring(0, 4)

                            ' CDate only checks the dd/MM/yyyy string under the current culture.
                            ' Its converted result is overwritten on the next line.
                            Journal_Date = CDate(Journal_Date)

                            ' The displayed form is day, the text getMonthName returns for the MM
                            ' part, and year, separated by spaces.
                            Journal_Date = dateVoucher.Substring(6, 2) & " " & getMonthName(dateVoucher.Substring(4, 2)) & " " & dateVoucher.Substring(0, 4)

                        End If

                    Catch ex As Exception

                        ' This builds the same text as the Try path, so a date that CDate rejects
                        ' is still shown in the day, month name, year form.
                        Journal_Date = dateVoucher.Substring(6, 2) & " " & getMonthName(dateVoucher.Substring(4, 2)) & " " & dateVoucher.Substring(0, 4)

                    End Try

                    ' The voucher's header row is added before its ledger entries are read. The
                    ' first entry's ledger and amount then fill this same row.
                    Dgv_JournalVoucher.Rows.Add()
                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(0).Value = Journal_Date
                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(2).Value = voucherType
                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(3).Value = voucherNumber
                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(6).Value = vrPartyLedgerName
                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(7).Value = vrNarration

                    ' Ledger entries are the ALLLEDGERENTRIES.LIST children. A voucher without any
                    ' keeps a single row that has no ledger name or amount.
                    Dim ledgerList2 As XmlNodeList = nde.SelectNodes("ALLLEDGERENTRIES.LIST")

                    ' IndEntry tells the first entry, which reuses the header row, apart from
                    ' later entries, which each add a new row.
                    Dim IndEntry As Integer = 0

                    For Each nde2 As XmlNode In ledgerList2

                        If IndEntry = 0 Then

                            Dim lName As String = ""
                            Dim lAmount As String = ""

                            Try
                                ' If LEDGERNAME is missing, both values stay empty. If only AMOUNT
                                ' is missing, the name is kept and the amount stays empty, which
                                ' falls through to column 5 as an empty string.
                                lName = nde2.SelectSingleNode("LEDGERNAME").InnerText
                                lAmount = nde2.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try


                            Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(1).Value = lName

                            ' The sign picks the column: any amount text containing "-" goes to
                            ' column 4 and all other text goes to column 5.
                            If lAmount.Contains("-") Then

                                If lAmount.Contains("=") Then

                                    ' Split on "=" keeps only the text between the first and
                                    ' second "=". For example, "x = -₹ 500" gives " -₹ 500", which
                                    ' becomes " 500" after the replace. The leading space is
                                    ' removed later by the digit filter.
                                    Dim strArry() As String = lAmount.Split("=")

                                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(4).Value = strArry(1).Replace("-₹ ", "")


                                Else
                                    ' With no "=", only the minus sign is dropped, so "-1250.00"
                                    ' is stored as "1250.00".
                                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(4).Value = lAmount.Replace("-", "")

                                End If

                            Else
                                If lAmount.Contains("=") Then

                                    Dim strArry() As String = lAmount.Split("=")

                                    ' For example, "x = ₹ 500" splits to " ₹ 500", and removing "
                                    ' ₹ " leaves "500".
                                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(5).Value = strArry(1).Replace(" ₹ ", "")
                                Else
                                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(5).Value = lAmount

                                End If


                            End If

                        Else

                            ' Each later entry repeats the voucher's date, type, number and party.
                            ' The narration is written only on the first row.
                            Dgv_JournalVoucher.Rows.Add()
                            Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(0).Value = Journal_Date
                            Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(2).Value = voucherType
                            Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(3).Value = voucherNumber
                            Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(6).Value = vrPartyLedgerName


                            Dim lName As String = ""
                            Dim lAmount As String = ""

                            Try
                                lName = nde2.SelectSingleNode("LEDGERNAME").InnerText
                                lAmount = nde2.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(1).Value = lName

                            If lAmount.Contains("-") Then

                                If lAmount.Contains("=") Then

                                    Dim strArry() As String = lAmount.Split("=")

                                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(4).Value = strArry(1).Replace("-₹ ", "")
                                Else
                                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(4).Value = lAmount.Replace("-", "")

                                End If

                            Else
                                If lAmount.Contains("=") Then

                                    Dim strArry() As String = lAmount.Split("=")

                                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(5).Value = strArry(1).Replace(" ₹ ", "")
                                Else
                                    Dgv_JournalVoucher.Rows.Item(Dgv_JournalVoucher.RowCount - 1).Cells(5).Value = lAmount

                                End If

                            End If

                        End If

                        ' The counter grows for every entry, so only the entry at index 0 shares
                        ' the voucher's header row.
                        IndEntry = IndEntry + 1
                    Next

                Next

            Catch ex As Exception
                ' A parse failure restores alerts and screen updating, shows the error, and exits
                ' before any ODBC lookup, logging or sheet creation.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub


            End Try


            'Code to update the details of group at ledger level

            Try
                ' This block fills grid columns 8 and 9. Any failure, such as the connection not
                ' opening, is swallowed and leaves those columns empty.
                Dim cn As New System.Data.Odbc.OdbcConnection
                Dim dtProp As New System.Data.DataTable
                Try
                    ' The pointer size shows whether the add-in runs as a 32-bit or 64-bit
                    ' process. The DSN chosen must match that bitness, because ODBC DSNs are
                    ' registered separately for each.
                    If IntPtr.Size = 4 Then   '' For 32-bit
                        cn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then  '' For 64-bit
                        cn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim strQuery As String = ""
                ' The query returns name, parent and primary group for every ledger. These are
                ' used as columns 0, 1 and 2 of dtProp below.
                strQuery = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                ' Open sits outside the inner Try, so a failed open jumps to the outer Catch.
                ' Close and Dispose in the Finally run only after a successful open.
                cn.Open()
                Try
                    Dim da As New System.Data.Odbc.OdbcDataAdapter(strQuery, cn)
                    da.Fill(dtProp)
                Finally
                    cn.Close()
                    cn.Dispose()
                End Try

                ' Every ledger row is compared against every grid row, so the cost grows with
                ' ledgers times grid rows. If two ledger rows have the same name ignoring case,
                ' the later one wins.
                For Each row As DataRow In dtProp.Rows
                    For iLoop = 0 To Dgv_JournalVoucher.RowCount - 1
                        ' Matching ignores case, so a grid name that differs from the ledger list
                        ' only in letter case still gets its parent and group.
                        If LCase(row.Item(0)) = LCase(Dgv_JournalVoucher.Rows(iLoop).Cells(1).Value) Then
                            Dgv_JournalVoucher.Rows(iLoop).Cells(8).Value = row.Item(1)
                            Dgv_JournalVoucher.Rows(iLoop).Cells(9).Value = row.Item(2)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try

            Try

                For i = 0 To Dgv_JournalVoucher.Rows.Count - 1


                    If Dgv_JournalVoucher.Rows(i).Cells(4).Value Is Nothing Then
                    Else

                        ' Any minus sign left in column 4 is dropped before the character filter
                        ' runs.
                        Dgv_JournalVoucher.Rows(i).Cells(4).Value = Dgv_JournalVoucher.Rows(i).Cells(4).Value.ToString().Replace("-", "")

                        Dim stringStorage As String = Dgv_JournalVoucher.Rows(i).Cells(4).Value


                        If stringStorage = Nothing Then
                        Else
                            ' The loop walks the original string while stringStorage is
                            ' reassigned, and each Replace removes every copy of the non-digit.
                            ' For example, "1,250.00" becomes "1250.00", and " 500" becomes "500".
                            For Each ch As Char In stringStorage
                                Select Case ch
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Ignore; it's a number.
                                    Case Else
                                        stringStorage = stringStorage.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If

                        Dgv_JournalVoucher.Rows(i).Cells(4).Value = stringStorage


                    End If


                    If Dgv_JournalVoucher.Rows(i).Cells(5).Value Is Nothing Then
                    Else
                        ' Column 5 goes through the same filter as column 4, except that the
                        ' minus-sign removal is not repeated. A minus sign is still dropped here,
                        ' because it is neither a digit nor a point.
                        Dim stringStorage As String = Dgv_JournalVoucher.Rows(i).Cells(5).Value

                        If stringStorage = Nothing Then
                        Else
                            For Each ch As Char In stringStorage
                                Select Case ch
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Ignore; it's a number.
                                    Case Else
                                        stringStorage = stringStorage.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If

                        Dgv_JournalVoucher.Rows(i).Cells(5).Value = stringStorage


                    End If

                Next

            Catch ex As Exception

            End Try


            ' The right alignment affects only how the grid displays. The sheet alignment is set
            ' separately below.
            Dgv_JournalVoucher.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Dgv_JournalVoucher.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is set before the log block so that ALgReActualFuncName records this
            ' extraction.
            GFName = "JournalRegister_Extract"

            Try
                ' When TCAAT_Rerun_Status is "Yes", no activity log entry is added. Otherwise the
                ' log fields are filled and TCAAT_AddTo_Table(1) records them.
                If TCAAT_Rerun_Status = "Yes" Then

                Else

                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try


                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ' The log's second field is the request XML sent, taken from gReSecFld.
                    ALgReSecFld = gReSecFld

                    ' Each workbook and sheet property is read in its own Try, so a missing active
                    ' workbook leaves that log field unchanged without stopping the log entry.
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

                    ALgReintFld = "Journal - Extract"

                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try


            ' With no grid rows, a sheet is still added and named, but no headers or data are
            ' written. The empty-sheet check further down then writes "No Records Found".
            If Dgv_JournalVoucher.RowCount = 0 Then

                ' The new sheet is inserted right after the active sheet and becomes active. From
                ' here on, every ActiveSheet reference means this new sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim SInput As String = "JournalReg_Vouchers"

                Try
                    Dim FName_Fun As String = Nothing

                    FName_Fun = ListOfSheetNames(SInput)

                    ' The name comes from ListOfSheetNames with base "JournalReg_Vouchers". If
                    ' renaming throws, the sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FName_Fun
                Catch ex As Exception

                End Try


            Else

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim SInput As String = "JournalReg_Vouchers"

                Try
                    Dim FName_Fun As String = Nothing

                    FName_Fun = ListOfSheetNames(SInput)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = FName_Fun
                Catch ex As Exception

                End Try


                ' The new sheet's name is stored in Deleted_ShtName before Delimiters runs.
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Headers are written to row 1 from the grid's HeaderText. This is why the
                ' clipboard copy below leaves headers out.
                For icol = 0 To Dgv_JournalVoucher.Columns.Count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1) = Dgv_JournalVoucher.Columns(icol).HeaderText.ToString()
                Next


                Dim sheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim RangeToCopy As Object = System.Reflection.Missing.Value


                With sheet
                    .Range("A1", RangeToCopy).EntireRow.Font.Bold = True


                    ' GetClipboardContent copies only selected cells, so SelectAll is needed.
                    ' EnableWithoutHeaderText keeps the header row out of the tab-separated text.
                    Dgv_JournalVoucher.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_JournalVoucher.SelectAll()
                    Dim tab_data As String = TryCast(Dgv_JournalVoucher.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(tab_data, TextDataFormat.UnicodeText)

                    ' The target starts at A2 and spans ColumnCount columns and RowCount rows. For
                    ' example, 25 grid rows end the paste on row 26.
                    .Range("A2" & ":" & ConvertToLetter(Dgv_JournalVoucher.ColumnCount) & CStr(Dgv_JournalVoucher.RowCount + 1), RangeToCopy).Select()
                    .Paste()
                    ' The clipboard is cleared right after the paste, so the copied grid text does
                    ' not stay on the user's clipboard.
                    Clipboard.Clear()

                End With


                ' releaseObject1 is given the sheet object used for the paste once that reference
                ' is no longer needed.
                releaseObject1(sheet)


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes everything above it, which is
                ' the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' After autofit, any used column wider than 80 is capped at 80 and set to wrap
                ' text, so long narrations do not stretch the sheet.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

                Next

                ' Sheet columns E and F hold grid columns 4 and 5. The Comma style formats the
                ' digit-only amounts as numbers.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try

                    ' This runs after the earlier left alignment, so columns A, D, E and F end up
                    ' right-aligned.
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

            End If

            ' FreezeHeaderRow runs in both branches, including for the sheet that has no data.
            FreezeHeaderRow()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False


                ' Columns are scanned from 15 down to 1. Deleting a column shifts only the columns
                ' to its right, which have already been checked. Headers beyond column 15 are
                ' never checked.
                For Columnicount = 15 To 1 Step -1

                    ' Narration and PartyName are removed only from the sheet. The grid keeps
                    ' them.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Columnicount).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Columnicount).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Columnicount).Value = "PartyName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Columnicount).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                Next

            Catch ex As Exception

            End Try




            Globals.ThisAddIn.Application.Cells(1, 1).select()
            EndProgressBar()


            Try

                ' The fallback XML file is removed whether or not the fallback load was used in
                ' this run.
                If System.IO.File.Exists(pfFolderPath & "" & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "" & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 toggles filtering on the header row of the new sheet.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try


            Try
                ' Both calls run after the column deletions and the filter, so they act on the
                ' final header layout and sheet.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try


            Try

                ' A sheet whose row 2 is empty in columns A to E is treated as having no data.
                ' This covers the zero-row branch and vouchers that lacked every parsed field.
                ' And, not AndAlso, is used, so all five cells are read.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                    ' A1:XFD1048576 is the full grid of an xlsx worksheet, so any headers are
                    ' cleared before the "No Records Found" text is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit

                End If

            Catch ex As Exception

            End Try

            ' The selection is left on A1 of the new sheet when the method returns.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        End If

    End Sub


End Class
