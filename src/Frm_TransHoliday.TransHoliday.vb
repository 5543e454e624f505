' Requests a holiday-voucher report as XML from the service reached through Response_TallyRequest,
' lists its fields in the form's grid, and writes that grid to a new Excel worksheet as a
' formatted report. TransHoliday runs the whole path in this order: it checks the dates, puts the
' request text into the shared RequestXML and gReSecFld fields, calls Response_TallyRequest, and
' parses the reply into parallel lists. It then fills grid rows, may write an activity-log entry,
' adds and names a sheet, pastes the grid through the clipboard, and deletes, aligns and styles
' columns. Most steps sit inside their own empty Try blocks, so a failing step just leaves its
' cell or format unchanged and the run goes on. Connection errors, an empty reply and parse errors
' end the run with a message, as does any error outside those blocks.
Imports System.Data.OleDb
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_TransHoliday
    Inherits Form

    ''' <summary>
    ''' Reads Dtp_StartDate and Dtp_EndDate, fills Dgv_Display, and works on whichever workbook and
    ''' sheet are active in Excel when it starts. The new report sheet is placed right after that
    ''' active sheet.
    ''' </summary>
    Public Sub TransHoliday()
        ' Screen updating stays off for the whole run. The connection-error handler and the outer
        ' error handler turn it back on before they exit.
        Globals.ThisAddIn.Application.ScreenUpdating = False 'stop screen flickering
        Try
            ' Only the date parts are compared, so a start and end on the same day pass. A start
            ' later than the end stops the run before any request is sent. The surrounding Catch
            ' is empty, so an error while reading the pickers lets the run go on.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            Dim XmlOut As String = Nothing
            ' RequestXML is cleared and then filled before Response_TallyRequest is called. That
            ' call takes no arguments, so this order of shared-field assignment comes before it.
            RequestXML = Nothing
            Try
                ' Builds an Export request of type DATA that names a report by the text in ID.
                ' EXPLODEFLAG is set to Yes and SVEXPORTFORMAT to XML as static variables, and the
                ' reply is parsed below as XML with an ENVELOPE root.
                RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TPrivaLio HolidayVchAudit</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></DESC></BODY></ENVELOPE>"
                ' gReSecFld keeps this request text. It is later copied into ALgReSecFld for the
                ' activity log.
                gReSecFld = RequestXML
                XmlOut = Nothing
                XmlOut = Response_TallyRequest()
                Try
                    ' Removes every question mark from the reply before it is parsed. If the reply
                    ' is Nothing, Replace throws, the empty Catch swallows that, and the Nothing
                    ' check below then ends the run.
                    XmlOut = XmlOut.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Reached when building the request or calling Response_TallyRequest throws. The
                ' progress bar is closed, screen updating is restored, and the run ends before the
                ' grid or workbook is touched.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic a string compared with Nothing by = also matches "", so an empty
            ' response ends the run here as well. The progress bar closes and a message is shown.
            If XmlOut = Nothing Then
                EndProgressBar()
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                Dim doc As New XmlDocument
                ' If the response text fails to parse, GetNewXMLFile(XmlOut) is called and the
                ' file at the path below is loaded instead. If that load also fails, the outer
                ' Catch reports the error and ends the run.
                Try
                    doc.Load(New System.IO.StringReader(XmlOut))
                Catch ex As Exception
                    GetNewXMLFile(XmlOut)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                ' The absolute path /ENVELOPE matches only the document's root element, and only
                ' when that root is named ENVELOPE, so the outer loop runs once or not at all.
                ' Each field below is then taken from the root's direct children with that element
                ' name. A root with any other name gives no rows, which leads to the No Records
                ' Found sheet.
                Dim vouchers As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Each of these strings only holds the text of the node being read at that moment,
                ' and the names do not follow the fields. For example, NeatedLatDate carries
                ' voucher type text and FBTDate carries account text.
                Dim VDate As String = Nothing
                Dim Vch As String = Nothing
                Dim VType As String = Nothing
                Dim VNo As String = Nothing
                Dim NetAmt As String = Nothing
                Dim NeatedActual As String = Nothing
                Dim NeatedLatDate As String = Nothing
                Dim NeatedLedDr As String = Nothing
                Dim NeatedLedCr As String = Nothing
                Dim VchCancel As String = Nothing
                Dim ReceiptDate As String = Nothing
                Dim FBTDate As String = Nothing
                Dim Movcash As String = Nothing
                Dim MOVCashDiffer As String = Nothing
                ' Thirteen lists, one per field, collect values in document order. Entry n of
                ' every list fills grid row n, so the columns stay aligned only when each voucher
                ' supplies every field exactly once.
                Dim ListofdayVchDate As New ArrayList
                Dim ListofdayVchDay As New ArrayList
                Dim ListofdayVchReason As New ArrayList
                Dim TnetsaParticulars As New ArrayList
                Dim TnetsavchmanualSampling As New ArrayList
                Dim dspVchType As New ArrayList
                Dim dspVchNumber As New ArrayList
                Dim TnetsaHoliDayAmt As New ArrayList
                Dim Tnetsavchauditstatus As New ArrayList
                Dim TnetsaAuditNote As New ArrayList
                Dim DspVchExplAccount As New ArrayList
                Dim DspVchExploitValue As New ArrayList
                Dim DspVchExploitCrValue As New ArrayList
                ' Runs once for the ENVELOPE root. Each of the following loops collects one
                ' element name's text into its own list, and all the lists together feed the row
                ' loop at the end of this body.
                For Each vchy As XmlNode In vouchers
                    Dim VchDate As XmlNodeList = vchy.SelectNodes("DSPVCHDATE")

                    For Each NodePDRO As XmlNode In VchDate
                        Try
                            VDate = NodePDRO.InnerText
                            ' Wraps the date as CDate('text'). Later, Excel Replace calls strip
                            ' CDate(' and ') from column A, so a value X displays as X again.
                            ' Changing this wrapper means changing those two Replace calls as
                            ' well.
                            VDate = "CDate('" & VDate & "')"
                            ListofdayVchDate.Add(VDate)
                        Catch ex As Exception
                        End Try

                    Next
                    Dim VchDay As XmlNodeList = vchy.SelectNodes("DSPHOLIDAYVCHDAY")

                    For Each NodePDRO As XmlNode In VchDay
                        Try
                            Vch = NodePDRO.InnerText
                            ListofdayVchDay.Add(Vch)
                        Catch ex As Exception
                        End Try

                    Next
                    Dim VchReason As XmlNodeList = vchy.SelectNodes("DSPHOLIDAYVCHREASON")

                    For Each NodePDRO As XmlNode In VchReason
                        Try
                            VType = NodePDRO.InnerText
                            ListofdayVchReason.Add(VType)
                        Catch ex As Exception
                        End Try

                    Next
                    ' The particulars, manual-sampling, type, number, amount, status, note and
                    ' account fields all follow the same pattern. Nodes whose text cannot be read
                    ' are skipped, which shifts every later entry of that list up by one row.
                    Dim TnetsaHolidayVCHParticulars As XmlNodeList = vchy.SelectNodes("TNETSAHOLIDAYVCHPARTICULARS")
                    For Each NodePDRO As XmlNode In TnetsaHolidayVCHParticulars
                        Try
                            NetAmt = NodePDRO.InnerText
                            TnetsaParticulars.Add(NetAmt)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim tnetsavchamount As XmlNodeList = vchy.SelectNodes("TNETSAVCHMANUALSAMPLING")
                    For Each NodePDRO As XmlNode In tnetsavchamount
                        Try
                            NeatedActual = NodePDRO.InnerText
                            TnetsavchmanualSampling.Add(NeatedActual)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim dspvchtype1 As XmlNodeList = vchy.SelectNodes("DSPVCHTYPE")
                    For Each NodePDRO As XmlNode In dspvchtype1
                        Try
                            NeatedLatDate = NodePDRO.InnerText
                            dspVchType.Add(NeatedLatDate)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim dspvchnumber2 As XmlNodeList = vchy.SelectNodes("DSPVCHNUMBER")
                    For Each NodePDRO As XmlNode In dspvchnumber2
                        Try
                            NeatedLedDr = NodePDRO.InnerText
                            dspVchNumber.Add(NeatedLedDr)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim TnetsaHoliDayVchAmt As XmlNodeList = vchy.SelectNodes("TNETSAHOLIDAYVCHAMOUNT")
                    For Each NodePDRO As XmlNode In TnetsaHoliDayVchAmt
                        Try
                            NeatedLedCr = NodePDRO.InnerText
                            TnetsaHoliDayAmt.Add(NeatedLedCr)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim TnetsavchauditStatusNodes As XmlNodeList = vchy.SelectNodes("TNETSAVCHAUDITSTATUS")
                    For Each NodePDRO As XmlNode In TnetsavchauditStatusNodes
                        Try
                            VchCancel = NodePDRO.InnerText
                            Tnetsavchauditstatus.Add(VchCancel)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim TnetsavchauditNote As XmlNodeList = vchy.SelectNodes("TNETSAVCHAUDITNOTE")
                    For Each NodePDRO As XmlNode In TnetsavchauditNote
                        Try
                            ReceiptDate = NodePDRO.InnerText
                            TnetsaAuditNote.Add(ReceiptDate)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim dspvchexplAccountNodes As XmlNodeList = vchy.SelectNodes("DSPVCHEXPLACCOUNT")
                    For Each NodePDRO As XmlNode In dspvchexplAccountNodes
                        Try
                            FBTDate = NodePDRO.InnerText
                            DspVchExplAccount.Add(FBTDate)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Debit and credit amounts sit one level down, inside DSPVCHEXPLVALUE, rather
                    ' than being direct children like the other fields.
                    Dim DspVchExploit As XmlNodeList = vchy.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLDRAMTEXCELEXPORT")
                    For Each NodePDRO As XmlNode In DspVchExploit
                        Try
                            Movcash = NodePDRO.InnerText
                            DspVchExploitValue.Add(Movcash)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim DspVchExploitCr As XmlNodeList = vchy.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLCRAMTEXCELEXPORT")
                    For Each NodePDRO As XmlNode In DspVchExploitCr
                        Try
                            MOVCashDiffer = NodePDRO.InnerText
                            DspVchExploitCrValue.Add(MOVCashDiffer)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Adds one grid row per DSPVCHDATE element. Each cell is filled from the list
                    ' at the same index inside its own Try. A list shorter than the date list
                    ' therefore leaves that cell empty instead of stopping the row, and entries
                    ' past the date count in longer lists are never shown.
                    For II = 0 To VchDate.Count - 1

                        ' Cell indexes 0 to 13 must follow the column order of Dgv_Display,
                        ' because row 1 of the sheet later takes its headers from that grid in the
                        ' same order.
                        Dgv_Display.Rows.Add()
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ListofdayVchDate.Item(II)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ListofdayVchDay.Item(II)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ListofdayVchReason.Item(II)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = TnetsaParticulars.Item(II)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = TnetsavchmanualSampling.Item(II)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = dspVchType.Item(II)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = dspVchNumber.Item(II)
                        Catch ex As Exception
                        End Try
                        Try

                            ' An amount containing a hyphen goes to cell 7 and any other amount to
                            ' cell 8. For example, "-2500.00" lands in cell 7 and "2500.00" in
                            ' cell 8, leaving the other cell of the pair blank. Item returns
                            ' Object, so Contains is resolved at run time, and a failure there is
                            ' swallowed by the empty Catch.
                            If TnetsaHoliDayAmt.Item(II).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = TnetsaHoliDayAmt.Item(II)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = TnetsaHoliDayAmt.Item(II)
                            End If
                        Catch ex As Exception
                        End Try


                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = Tnetsavchauditstatus.Item(II)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(10).Value = TnetsaAuditNote.Item(II)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(11).Value = DspVchExplAccount.Item(II)
                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(12).Value = DspVchExploitValue.Item(II)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(13).Value = DspVchExploitCrValue.Item(II)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                ' Any parse or grid error ends the run here with a message, before a sheet is
                ' added to the workbook.
                EndProgressBar()
                MessageBox.Show("Transactions on Holidays: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' GFName is shared: it feeds the sheet-name lookup and also becomes the function name
            ' recorded in the activity log.
            GFName = "Trans_Holiday"

            Try
                ' When TCAAT_Rerun_Status is "Yes", logging is skipped. Otherwise the function
                ' name, request fields, active workbook name, sheet name and full path are copied
                ' into the ALg and ActivityLog fields before TCAAT_AddTo_Table(1) is called.
                ' Because this happens before the report sheet is added, the sheet name recorded
                ' is the one that was active when the run began.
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

                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try


            ' With no grid rows, a sheet is still added right after the active sheet, gets a bold
            ' "No Records Found" in A1, and the run exits. If naming or writing fails, the Catch
            ' swallows the error and the formatting steps below run on the new empty sheet.
            If Dgv_Display.RowCount = 0 Then

                Dim oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                Dim FunctionName As String
                FunctionName = GFName

                Try
                    Dim nname = ListOfSheetNames(FunctionName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = nname

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub
                Catch
                End Try
            Else

                ' Worksheets.Add with After set to the active sheet places the report sheet right
                ' after it and makes it active, so every later ActiveSheet call targets the new
                ' sheet. Its name comes from ListOfSheetNames(GFName); if renaming fails, Excel's
                ' default name stays.
                Dim oSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                Dim FunctionName1 As String
                FunctionName1 = GFName

                Try
                    Dim nname = ListOfSheetNames(FunctionName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = nname
                Catch

                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 takes each grid column's HeaderText in grid order, so headers and pasted
                ' values line up column for column.
                For j As Integer = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = Dgv_Display.Columns(j).HeaderText.ToString
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
                ' Copies the grid to the clipboard without headers and pastes it starting at A2,
                ' under the header row. The end of the range comes from
                ' ConvertToLetter(ColumnCount) and RowCount + 1; with 14 columns and 5 rows, the
                ' address is "A2:" & ConvertToLetter(14) & "6". Any text already on the clipboard
                ' is replaced and then cleared.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim Temp As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Temp, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & CType(Dgv_Display.RowCount + 1, String)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste
                Clipboard.Clear()
                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop 'top alignment
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter 'center alignment
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Every column has already been autofitted. Any used column wider than 80 is
                ' capped at 80 and set to wrap text, so long values grow in height instead of
                ' width.
                For k = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select()
                Next
            End If

            Try


                ' Left-aligns B:F and I:K and right-aligns G and L:M; the row-2 ranges only choose
                ' which whole columns get selected. These letters refer to the layout before the
                ' header-based deletions below, so they can land on different fields afterwards.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("I2:K2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("L2:M2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Checks the headers of columns 50 down to 1, right to left, so deleting a column
                ' shifts only columns already checked. Columns headed Sampling, Account, Dr Export
                ' or Cr Export are removed, and a column headed Transaction Value gets the Comma
                ' style. Headers beyond column 50 are never examined.
                For jR As Integer = 50 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, jR).Value = "Sampling" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(jR).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, jR).Value = "Account" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(jR).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, jR).Value = "Dr Export" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(jR).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, jR).Value = "Cr Export" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(jR).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, jR).Value = "Transaction Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(jR).Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Next
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
                ' After those deletions, every hyphen anywhere in a column G cell is removed,
                ' because LookAt is xlPart. For example, -2500.00 becomes 2500.00, so the value
                ' shows without a sign.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
            SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                ' Strips the CDate(' prefix and the ') suffix added when the dates were read,
                ' leaving the plain date text in column A.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
            SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
                SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
            Try
                ' These alignments run after the deletions, so their letters refer to the final
                ' layout and override the earlier settings for columns A, G and H.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select
                ' Turns on AutoFilter for the region around A1, which gives each header cell in
                ' row 1 a filter button.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Columns("G:I").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Try
                ' If A2 through E2 are all empty, every cell of the sheet is cleared and only "No
                ' Records Found" remains in A1. Only those five cells are tested, so a row with
                ' values from column F onward still counts as empty.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()

        Catch ex As Exception

            ' Catches everything the inner blocks let through, including failures in steps with no
            ' Try of their own. It closes the progress bar, shows the message and turns screen
            ' updating back on.
            EndProgressBar()
            MessageBox.Show("Transactions on Holidays: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()

        End Try
    End Sub
End Class
