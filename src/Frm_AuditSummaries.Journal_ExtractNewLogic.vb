' Fetches journal vouchers from an accounting server as XML, lays each ledger entry out as one row
' in a grid, and then copies that grid onto a new Excel worksheet. The method builds the export
' request in RequestXML, gets the reply through Response_TallyRequest, cleans and parses it, and
' fills Dgv_JournalVoucher with date, particulars, voucher type, number and a debit or credit
' amount. The grid is then pasted through the clipboard into a sheet named with a "Vch_" prefix
' and formatted. An activity-log entry is recorded unless TCAAT_Rerun_Status is "Yes". The method
' ends either with a formatted table or a sheet that says "No Records Found".
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Math
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

#Region "Tally Odbc Connection"
    Private Sub Journal_ExtractNewLogic()
        Dim ResultDoc As String = Nothing
        ' If neither radio button is checked, RequestXML stays Nothing when Response_TallyRequest
        ' is called.
        RequestXML = Nothing

        Try

            ' The gateway option sends the export request with no date range.
            If Rb_TallyGateway.Checked = True Then
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ElseIf Rb_Custom.Checked = True Then
                ' The custom option adds SVFROMDATE and SVTODATE from the two date pickers,
                ' written as day/month/year without zero padding.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            End If

            ResultDoc = Nothing

            ResultDoc = Response_TallyRequest()
            Try
                ' Removes every "?" from the reply. If the reply is Nothing, Replace throws, the
                ' empty catch leaves it Nothing, and the later Nothing check only ends the
                ' progress bar.
                ResultDoc = ResultDoc.Replace("?", "")
            Catch ex As Exception
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' A failure while building or sending the request lands here: screen updating is
            ' restored, the error is shown, and nothing is written to the workbook.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        If ResultDoc = Nothing Then
            EndProgressBar()
        Else

            Try
                Dim RX10 As String = ResultDoc
                ' Strips encoded CR, LF and quote entities so that multi-line text inside elements
                ' collapses before parsing.
                Dim RegexObj10 As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim RX10Ans As String = RegexObj10.Replace(RX10, "")
                ResultDoc = RX10Ans
            Catch ex As Exception
            End Try

            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before the document is loaded.
                ResultDoc = ResultDoc.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim XNE11 As New System.Xml.XmlDocument

                Try
                    XNE11.Load(New System.IO.StringReader(ResultDoc))
                Catch ex As Exception
                    ' When the string will not parse, GetNewXMLFile is given the text and the
                    ' document is read from test_Db.XML under pfFolderPath instead. That file is
                    ' deleted near the end of this method.
                    GetNewXMLFile(ResultDoc)
                    XNE11.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Try
                    ' Six columns fix the cell indices used below: 0 date, 1 ledger name, 2
                    ' voucher type, 3 voucher number, 4 debit, 5 credit.
                    Dgv_JournalVoucher.ColumnCount = 6
                    Dgv_JournalVoucher.Columns(0).Name = "Date"
                    Dgv_JournalVoucher.Columns(1).Name = "Particulars"
                    Dgv_JournalVoucher.Columns(2).Name = "Vch_Type"
                    Dgv_JournalVoucher.Columns(3).Name = "VchNo"
                    Dgv_JournalVoucher.Columns(4).Name = "DebitAmount"
                    Dgv_JournalVoucher.Columns(5).Name = "CreditAmount"
                Catch ex As Exception
                End Try

                ' Every VOUCHER element under the absolute TALLYMESSAGE path becomes at least one
                ' grid row.
                Dim XNE11ListNo As System.Xml.XmlNodeList = XNE11.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                For Each XN11NodeNo As System.Xml.XmlNode In XNE11ListNo
                    Dim StrLDGName As String
                    Dim StrLDGAmount As String
                    Dim StrVDate As String = Nothing
                    Dim StrVch_Type As String = Nothing
                    Dim StrVchNo As String = Nothing
                    Dim StrVG_UniqueNo As String = Nothing

                    Try
                        ' A missing child element makes SelectSingleNode return Nothing, so
                        ' InnerText throws and the field stays Nothing. The same pattern holds for
                        ' the type and number below.
                        StrVDate = XN11NodeNo.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        StrVch_Type = XN11NodeNo.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        StrVchNo = XN11NodeNo.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ' DATE is read as yyyyMMdd. Characters 6-7 give the day, 4-5 the month
                        ' code passed to getMonthName, and 0-3 the year, joined with spaces as the
                        ' shown date text.
                        If StrVDate IsNot Nothing AndAlso StrVDate <> "" Then
                            StrVG_UniqueNo = CDate(StrVDate.Substring(6, 2) & "/" & StrVDate.Substring(4, 2) & "/" & StrVDate.Substring(0, 4))
                            StrVG_UniqueNo = StrVDate.Substring(6, 2) & " " & getMonthName(StrVDate.Substring(4, 2)) & " " & StrVDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        StrVG_UniqueNo = StrVDate.Substring(6, 2) & " " & getMonthName(StrVDate.Substring(4, 2)) & " " & StrVDate.Substring(0, 4)
                    End Try

                    ' This row is created before the ledger loop so that the first ledger entry
                    ' can fill it.
                    Dgv_JournalVoucher.Rows.Add()
                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(0).Value = StrVG_UniqueNo
                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(2).Value = StrVch_Type
                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(3).Value = StrVchNo

                    Dim XNE11List1No As System.Xml.XmlNodeList = XN11NodeNo.SelectNodes("ALLLEDGERENTRIES.LIST")
                    Dim Count As Integer = 0

                    For Each XN11Node1No As System.Xml.XmlNode In XNE11List1No

                        ' The first ledger entry fills the voucher's own row, and each later entry
                        ' adds a row repeating date, type and number. A voucher with three entries
                        ' gives three rows.
                        If Count = 0 Then
                            StrLDGName = "" : StrLDGAmount = ""
                            Try
                                ' If LEDGERNAME is missing, both values stay empty. If only AMOUNT
                                ' is missing, the name is kept and the amount stays empty, which
                                ' then falls to the credit branch.
                                StrLDGName = XN11Node1No.SelectSingleNode("LEDGERNAME").InnerText
                                StrLDGAmount = XN11Node1No.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(1).Value = StrLDGName
                            ' The sign picks the column: text with "-" goes to debit (cell 4),
                            ' anything else to credit (cell 5). For example, "-1500.00" becomes a
                            ' debit of "1500.00", and "2500.00" becomes a credit of "2500.00".
                            If StrLDGAmount.Contains("-") Then
                                If StrLDGAmount.Contains("=") Then
                                    ' When the amount carries an "=", only the text between the
                                    ' first and second "=" is kept, with the rupee marker removed.
                                    Dim AML() As String = StrLDGAmount.Split("=")
                                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(4).Value = AML(1).Replace("-₹ ", "")
                                Else
                                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(4).Value = StrLDGAmount.Replace("-", "")
                                End If
                            Else
                                If StrLDGAmount.Contains("=") Then
                                    Dim AML() As String = StrLDGAmount.Split("=")
                                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(5).Value = AML(1).Replace(" ₹ ", "")
                                Else
                                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(5).Value = StrLDGAmount
                                End If
                            End If

                        Else
                            ' Each further ledger entry of the same voucher starts its own row,
                            ' with the voucher fields copied again.
                            Dgv_JournalVoucher.Rows.Add()
                            Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(0).Value = StrVG_UniqueNo
                            Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(2).Value = StrVch_Type
                            Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(3).Value = StrVchNo

                            Dim StrLDGName1 As String = ""
                            Dim StrLDGAmount1 As String = ""
                            Try
                                StrLDGName1 = XN11Node1No.SelectSingleNode("LEDGERNAME").InnerText

                                StrLDGAmount1 = XN11Node1No.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(1).Value = StrLDGName1
                            ' Same sign and "=" handling as for the first entry.
                            If StrLDGAmount1.Contains("-") Then
                                If StrLDGAmount1.Contains("=") Then
                                    Dim AML1() As String = StrLDGAmount1.Split("=")
                                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(4).Value = AML1(1).Replace("-₹ ", "")
                                Else
                                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(4).Value = StrLDGAmount1.Replace("-", "")
                                End If
                            Else
                                If StrLDGAmount1.Contains("=") Then
                                    Dim AML1() As String = StrLDGAmount1.Split("=")
                                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(5).Value = AML1(1).Replace(" ₹ ", "")
                                Else
                                    Dgv_JournalVoucher.Rows(Dgv_JournalVoucher.RowCount - 1).Cells(5).Value = StrLDGAmount1
                                End If
                            End If

                        End If

                        Count += 1
                    Next

                Next

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            Try

                ' Second pass over every row: debit and credit text is reduced to digits and dots
                ' only, so "1,500.00" becomes "1500.00". Each Replace removes every copy of that
                ' character, and the loop walks the string as it was before the change.
                For I = 0 To Dgv_JournalVoucher.Rows.Count - 1 Step +1
                    If Dgv_JournalVoucher.Rows(I).Cells(4).Value IsNot Nothing Then
                        Dgv_JournalVoucher.Rows(I).Cells(4).Value = Dgv_JournalVoucher.Rows(I).Cells(4).Value.ToString.Replace("-", "")
                        Dim stt As String = Dgv_JournalVoucher.Rows(I).Cells(4).Value
                        If stt <> Nothing Then
                            For Each c As Char In stt
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        stt = stt.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        Dgv_JournalVoucher.Rows(I).Cells(4).Value = stt

                    End If
                    ' Credit cells get the same digit-and-dot filter, without the explicit "-"
                    ' removal done for debits.
                    If Dgv_JournalVoucher.Rows(I).Cells(5).Value IsNot Nothing Then
                        Dim Crs As String = Dgv_JournalVoucher.Rows(I).Cells(5).Value

                        If Crs <> Nothing Then
                            For Each CC As Char In Crs
                                Select Case CC
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        Crs = Crs.Replace(CC, String.Empty)
                                End Select
                            Next
                        End If

                        Dgv_JournalVoucher.Rows(I).Cells(5).Value = Crs

                    End If
                Next

            Catch ex As Exception
            End Try

            Dgv_JournalVoucher.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Dgv_JournalVoucher.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName names this extract for the activity log and related globals.
            GFName = "JournalRegister_Extract"

            Try
                ' A rerun skips logging entirely. Otherwise the log globals are filled from the
                ' active workbook and sheet before TCAAT_AddTo_Table(1) records the run.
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

                    ALgReintFld = "Journal - Extract"
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try

            ' Both branches add a worksheet after the active one, which Excel then makes active,
            ' and name it "Vch_" plus the value from ListOfSheetNames. Only a non-empty grid is
            ' copied onto it.
            If Dgv_JournalVoucher.RowCount = 0 Then
                Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim FileName As String = "JournalReg_Vouchers"
                Try
                    Dim GetShtNames As String = ListOfSheetNames(FileName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & GetShtNames
                Catch ex As Exception
                End Try
            Else

                Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim FileName As String = "JournalReg_Vouchers"
                Try
                    Dim GetShtNames As String = ListOfSheetNames(FileName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & GetShtNames
                Catch ex As Exception
                End Try

                '--- Table Creation
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    ' Delimiters is called before any data is pasted onto the new sheet.
                    Delimiters()
                Catch ex As Exception
                End Try

                ' Row 1 gets the grid's header texts, and the data starts at row 2.
                For ColHdr As Integer = 0 To Dgv_JournalVoucher.Columns.Count - 1 Step +1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColHdr + 1) = Dgv_JournalVoucher.Columns(ColHdr).HeaderText.ToString()
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    Dim copied As String
                    ' The grid is copied to the clipboard without headers and pasted from A2. The
                    ' target range ends at the column letter from ConvertToLetter and at row
                    ' RowCount+1, so 40 grid rows fill rows 2 to 41.
                    Dgv_JournalVoucher.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_JournalVoucher.SelectAll()
                    copied = TryCast(Dgv_JournalVoucher.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(copied, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(Dgv_JournalVoucher.ColumnCount) & Dgv_JournalVoucher.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' Releases the worksheet COM reference taken for the paste block.
                releaseObject1(xlWorkSheet)

                ' The selection of row 2 before FreezePanes keeps the header row fixed while
                ' scrolling.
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

                ' Any used column wider than 80 is capped at 80 and set to wrap text.
                For c As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step +1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.select()

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).select()

                Next

                Try
                    ' E and F hold debit and credit, so they get the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Try

                    ' Application.Cells refers to the active sheet, so columns A, D, E and F of
                    ' the new sheet are right-aligned.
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
            Globals.ThisAddIn.Application.Cells(1, 1).select()

            ' The temporary XML file is deleted whether or not the fallback load used it.
            EndProgressBar()

            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                ' AutoFilter is applied to the region around A1, which is the pasted table.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Try
                ' HormoniseColName and HormoniseWorksheetName run after the table is in place.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                ' If the first five cells of row 2 are empty, the whole sheet is cleared, "No
                ' Records Found" is written, and NoRecordFoundStatus is set. The method then
                ' returns before the header rewrite below.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    NoRecordFoundStatus = "True" : Exit Sub
                End If
            Catch ex As Exception
            End Try

            ' Row 1 ends with these six fixed header names, whatever earlier steps wrote there.
            ' Column C becomes "VchType".
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Date"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Particulars"

                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "VchType"

                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "VchNo"

                Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "DebitAmount"

                Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CreditAmount"

            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        End If

    End Sub
#End Region
End Class
