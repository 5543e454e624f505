' Fetches journal vouchers as XML through Response_TallyRequest and flattens each voucher into one
' DGV_JournalColumnar row per ledger entry. It then writes that grid onto a new worksheet in the
' active Excel workbook. Everything happens in one pass: build the request, clean the response
' text, parse it with XmlDocument, fill the grid, normalise the amount columns, log the activity,
' then copy the grid through the clipboard and format the sheet. Excel alerts and screen updating
' are switched off at the start and back on at the normal end. Shared fields such as RequestXML,
' gReSecFld, GFName, pfFolderPath and the ActivityLog values carry state between this method and
' the helpers it calls.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text.RegularExpressions

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub JournalRegisterColumnar()
        ' Alerts and screen updating stay off for the whole import, and the last lines of the
        ' method turn both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        STartProgressBar()
        Dim returnValue As String = Nothing
        RequestXML = Nothing
        Try
            ' The gateway option sends no SVFROMDATE or SVTODATE, so no date range is requested.
            ' The custom option sends the picker dates. If neither button is checked, RequestXML
            ' stays Nothing.
            If Rb_TallyGateway.Checked = True Then
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ElseIf Rb_Custom.Checked = True Then
                ' Dates are built as day/month/year with no zero padding, so day 5 of month 4
                ' becomes 5/4/ followed by the four-digit year.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            End If
            ' gReSecFld keeps the request text so the activity-log block below can copy it into
            ' ALgReSecFld.
            gReSecFld = RequestXML
            returnValue = Nothing
            returnValue = Response_TallyRequest()

            Try
                ' If Response_TallyRequest returned Nothing, this Replace throws. The empty Catch
                ' then leaves returnValue as Nothing, which the check further down handles.
                returnValue = returnValue.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch mainex As Exception
            ' Only failures outside the inner Try blocks, mainly from Response_TallyRequest, reach
            ' this handler, which shows the message and stops the import.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " + mainex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try
        ' In Visual Basic, comparing a String with = Nothing is also true for an empty string. So
        ' both a missing and an empty response end the import here without any message.
        If returnValue = Nothing Then
            EndProgressBar()
            Exit Sub
        End If
        'Remove the trouble causing non-ascii characters from the XML content.
        Try
            Dim input As String = returnValue
            ' Encoded CR/LF pairs, lone CR or LF, and &quot; entities are dropped before parsing,
            ' so names and narration arrive on one line and without quote characters.
            Dim _regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
            Dim result As String = _regex.Replace(input, "")
            returnValue = result
        Catch ex As Exception
        End Try

        Try
            ' Character code 5 is a control character that XML 1.0 does not allow, so it is turned
            ' into a space before parsing. Left in, Load would fail and push the text down the
            ' fallback path.
            returnValue = returnValue.Replace(ChrW(5), " ")
        Catch ex As Exception

        End Try

        Try
            Dim actualReportxml As New XmlDocument()
            Try
                ' If the text cannot be parsed directly, it is handed to GetNewXMLFile and
                ' test_Db.XML under pfFolderPath is loaded instead. That file is deleted near the
                ' end of this method. A failure in the fallback reaches the outer handler, which
                ' shows the message and exits.
                actualReportxml.Load(New StringReader(returnValue))
            Catch ex As Exception
                GetNewXMLFile(returnValue)
                actualReportxml.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End Try
            Dim xmlnodelist1 As XmlNodeList
            ' Each VOUCHER node becomes one grid row per ALLLEDGERENTRIES.LIST child. A voucher
            ' without ledger entries still gets one row, with empty ledger and amount cells.
            xmlnodelist1 = actualReportxml.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
            For Each xn1 As XmlNode In xmlnodelist1
                Dim date1 As String = Nothing
                Dim vchtype As String = Nothing
                Dim vchnum As String = Nothing
                Dim Particulars As String = Nothing
                Dim prtyled As String = Nothing
                Dim narrtn As String = Nothing

                'date
                Try
                    ' A missing child makes SelectSingleNode return Nothing, so .InnerText throws.
                    ' The empty Catch leaves the field as Nothing and its grid cell blank. The
                    ' four reads below behave the same way.
                    date1 = xn1.SelectSingleNode("DATE").InnerText
                Catch ex As Exception

                End Try
                'type
                Try
                    vchtype = xn1.SelectSingleNode("VOUCHERTYPENAME").InnerText
                Catch ex As Exception

                End Try
                'vou no
                Try
                    vchnum = xn1.SelectSingleNode("VOUCHERNUMBER").InnerText
                Catch ex As Exception

                End Try
                'Party Ledger
                Try
                    prtyled = xn1.SelectSingleNode("PARTYLEDGERNAME").InnerText
                Catch ex As Exception

                End Try
                'Narration
                Try
                    narrtn = xn1.SelectSingleNode("NARRATION").InnerText
                Catch ex As Exception

                End Try

                Try
                    ' DATE is read as YYYYMMDD: characters 6-7 are the day, 4-5 the month and 0-3
                    ' the year. The CDate result is overwritten on the next line, so it only
                    ' decides whether the Try or the Catch builds the text. Both give day,
                    ' getMonthName result and year, separated by spaces. A DATE shorter than eight
                    ' characters throws again inside the Catch and ends the whole import through
                    ' the outer handler.
                    If date1 IsNot Nothing AndAlso date1 <> "" Then
                        Particulars = CDate(date1.Substring(6, 2) + "/" + date1.Substring(4, 2) + "/" + date1.Substring(0, 4))
                        Particulars = date1.Substring(6, 2) & " " & getMonthName(date1.Substring(4, 2)) & " " & date1.Substring(0, 4)
                    End If
                Catch ex As Exception
                    Particulars = date1.Substring(6, 2) & " " & getMonthName(date1.Substring(4, 2)) & " " & date1.Substring(0, 4)
                End Try

                ' Grid columns used: 0 date text, 1 ledger, 2 voucher type, 3 voucher number, 4
                ' amounts carrying a minus sign, 5 other amounts, 6 party ledger, 7 narration.
                DGV_JournalColumnar.Rows.Add()
                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(0).Value = Particulars
                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(2).Value = vchtype
                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(3).Value = vchnum
                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(6).Value = prtyled
                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(7).Value = narrtn

                Dim xmlnodelistlgr As XmlNodeList


                xmlnodelistlgr = xn1.SelectNodes("ALLLEDGERENTRIES.LIST")

                ' cnt separates the first ledger entry, which fills the row just added for the
                ' voucher, from later entries, which each add their own row.
                Dim cnt As Integer = 0
                For Each xnlgr As XmlNode In xmlnodelistlgr
                    If cnt = 0 Then
                        Dim ledgrname1 As String = ""
                        Dim amt1 As String = ""

                        ' Both reads share one Try, so a missing LEDGERNAME also skips AMOUNT.
                        ' amt1 then stays empty and lands in column 5 as an empty string.
                        Try
                            ledgrname1 = xnlgr.SelectSingleNode("LEDGERNAME").InnerText
                            amt1 = xnlgr.SelectSingleNode("AMOUNT").InnerText
                        Catch ex As Exception

                        End Try

                        DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(1).Value = ledgrname1
                        ' A minus sign sends the amount to column 4 and anything else to column 5.
                        ' When the text contains "=", the second piece of the split is kept. For
                        ' example, "X = -₹ 500" gives " -₹ 500", and the Replace leaves " 500",
                        ' whose space is stripped in the cleanup pass.
                        If amt1.Contains("-") Then
                            If amt1.Contains("=") Then
                                Dim strArr() As String
                                strArr = amt1.Split("="c)
                                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                            Else
                                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(4).Value = amt1.Replace("-", "")
                            End If
                        Else
                            If amt1.Contains("=") Then
                                Dim strArr() As String
                                strArr = amt1.Split("="c)
                                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(5).Value = strArr(1).Replace(" ₹ ", "")
                            Else
                                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(5).Value = amt1
                            End If
                        End If
                    Else
                        ' Later entries repeat the voucher's date, type, number and party on their
                        ' own row but leave column 7 blank, so narration appears once per voucher.
                        DGV_JournalColumnar.Rows.Add()
                        DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(0).Value = Particulars
                        DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(2).Value = vchtype
                        DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(3).Value = vchnum

                        DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(6).Value = prtyled

                        Dim ledgrname2 As String = ""
                        Dim amt2 As String = ""

                        Try
                            ledgrname2 = xnlgr.SelectSingleNode("LEDGERNAME").InnerText
                            amt2 = xnlgr.SelectSingleNode("AMOUNT").InnerText
                        Catch ex As Exception

                        End Try

                        DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(1).Value = ledgrname2
                        ' Column choice and "=" handling match the first-entry branch.
                        If amt2.Contains("-") Then
                            If amt2.Contains("=") Then
                                Dim strArr() As String
                                strArr = amt2.Split("="c)
                                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                            Else
                                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(4).Value = amt2.Replace("-", "")
                            End If
                        Else
                            If amt2.Contains("=") Then
                                Dim strArr() As String
                                strArr = amt2.Split("="c)
                                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(5).Value = strArr(1).Replace(" ₹ ", "")
                            Else
                                DGV_JournalColumnar.Rows(DGV_JournalColumnar.RowCount - 1).Cells(5).Value = amt2
                            End If
                        End If
                    End If
                    cnt = cnt + 1
                Next
            Next
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try
        Try
            ' Both amount columns are reduced to digits and dots, so " 1,234.50" becomes "1234.50"
            ' and Excel can read it as a number. For Each walks the original string while tmV
            ' shrinks, and each Replace removes every copy of that character at once.
            For i As Integer = 0 To DGV_JournalColumnar.Rows.Count - 1
                If DGV_JournalColumnar.Rows(i).Cells(4).Value IsNot Nothing Then
                    DGV_JournalColumnar.Rows(i).Cells(4).Value = DGV_JournalColumnar.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                    Dim tmV As String = DGV_JournalColumnar.Rows(i).Cells(4).Value
                    ' tmV <> Nothing is also false for an empty string, so empty cells are written
                    ' back unchanged.
                    If tmV <> Nothing Then
                        For Each c As Char In tmV
                            Select Case c
                                Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                Case Else
                                    tmV = tmV.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    DGV_JournalColumnar.Rows(i).Cells(4).Value = tmV
                End If
                If DGV_JournalColumnar.Rows(i).Cells(5).Value IsNot Nothing Then
                    Dim tmV As String = DGV_JournalColumnar.Rows(i).Cells(5).Value
                    If tmV <> Nothing Then
                        For Each c As Char In tmV
                            Select Case c
                                Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                Case Else
                                    tmV = tmV.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    DGV_JournalColumnar.Rows(i).Cells(5).Value = tmV
                End If
            Next
        Catch ex As Exception
        End Try
        ' This alignment only affects the grid on the form; the worksheet gets its own formatting
        ' below.
        DGV_JournalColumnar.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DGV_JournalColumnar.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' GFName is recorded as the function name in the activity log and is the base passed to
        ' ListOfSheetNames for the sheet name.
        GFName = "JournalRegister_Columnar"

        Try
            ' On a rerun, Exit Try skips the whole activity-log block, so no entry is added.
            If TCAAT_Rerun_Status = "Yes" Then
                Exit Try
            End If
            Try
                GetCompanyName()
            Catch ex As Exception

            End Try
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            Try
                ' Each workbook detail is read in its own Try, so a missing workbook or sheet only
                ' leaves that one value unchanged instead of stopping the log.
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
            ALgReintFld = "Journal - Columnar"

            TCAAT_AddTo_Table(1)
        Catch ex As Exception

        End Try

        ' An empty grid closes the form after a message, and no sheet is created.
        If DGV_JournalColumnar.RowCount = 0 Then
            EndProgressBar()
            MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        ' Worksheets.Add, with Before omitted and the active sheet as After, inserts the new sheet
        ' right after it. The new sheet becomes active, and every following ActiveSheet call
        ' relies on that.
        Dim newWorksheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
        Dim shtnm = GFName
        Try
            Dim shtAppend As String = ListOfSheetNames(shtnm)
            ' The sheet is named "Vch_" plus the ListOfSheetNames result. If renaming fails,
            ' Excel's default name is kept.
            Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + shtAppend
        Catch ex As Exception

        End Try

        ' The name is captured here, before HormoniseWorksheetName runs further down.
        JournalRegColumnar_Sht2Delete = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Delimiters()
        Catch ex As Exception

        End Try
        For i As Integer = 0 To DGV_JournalColumnar.Columns.Count - 1
            ' Headers come from the grid's HeaderText, and the data is pasted without headers. So
            ' grid column i lands in sheet column i+1, which makes grid columns 4 and 5 the
            ' sheet's E and F.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_JournalColumnar.Columns(i).HeaderText.ToString
        Next

        Dim newobject2 As Microsoft.Office.Interop.Excel.Worksheet
        newobject2 = Globals.ThisAddIn.Application.ActiveSheet
        newobject2.Range("A1").EntireRow.Font.Bold = True
        DGV_JournalColumnar.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        DGV_JournalColumnar.SelectAll()
        ' The grid travels through the Windows clipboard as Unicode text and is pasted from A2
        ' down to row RowCount+1. The clipboard is cleared afterwards, so whatever the user had on
        ' it is gone.
        Dim dataObj As DataObject = DGV_JournalColumnar.GetClipboardContent()
        Dim data As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
        Clipboard.SetText(data, TextDataFormat.UnicodeText)
        newobject2.Range("A2:" & ConvertToLetter(DGV_JournalColumnar.ColumnCount) & (DGV_JournalColumnar.RowCount + 1)).Select()
        newobject2.Paste()
        Clipboard.Clear()
        releaseObject1(newobject2)
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

        ' Any column still wider than 80 after autofit is capped at 80 and set to wrap text.
        For i As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
        Next

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
            ' Comma style goes on E and F, the two amount columns.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try
        FreezeHeaderRow()
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Try
            ' Columns A, D, E and F are right-aligned; A holds the date text and D the voucher
            ' number.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.Cells(1, 1).select
        Catch ex As Exception

        End Try
        'To delete the columns which has the column name as Primarygroup
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Scanning from column 15 back to 1 keeps each deletion from shifting columns not yet
            ' checked. Any column headed PrimaryGroup, Parent, Narration or PartyName is removed,
            ' so a grid column with one of those header texts does not survive on the sheet.
            For k As Integer = 15 To 1 Step -1
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "PrimaryGroup" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "Parent" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "Narration" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "PartyName" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If
            Next
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.Cells(1, 1).select
        EndProgressBar()
        Try
            ' The fallback XML file is removed whether or not this run used it.
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Selecting A1 before AutoFilter puts filter buttons on the header row of the pasted
            ' block.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception

        End Try
        Try
            ' JournalReg_Columnar runs on the finished sheet; any error it raises is ignored.
            JournalReg_Columnar()
        Catch ex As Exception

        End Try

        Try
            ' If A2 to E2 are all empty, the whole sheet is cleared (A1:XFD1048576 covers every
            ' cell of an .xlsx sheet) and only "No Records Found" stays in A1. The And operator
            ' evaluates every comparison.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            End If
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        ' This normal path restores both settings. The early exits above restore only what they
        ' set back themselves.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
