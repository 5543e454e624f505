' Pulls a holiday-voucher audit report from Tally as XML, copies it into the
' DGV_TransactionsOnHoliday grid, then moves the grid into a new Excel worksheet and reshapes it
' there. The request is stored in the shared RequestXML and gReSecFld fields, and its date range
' comes from gReMinVal and gReMaxVal. The response is parsed into parallel lists of field values,
' which are matched by position to build grid rows. The grid is pasted into the sheet through the
' clipboard. Later steps delete helper columns by header text, strip parse markers, and apply
' number styles, so they rely on the new sheet staying active and on the column layout each
' earlier step leaves behind.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

#Region "Macro12 - TransactionsOnHolidays"

    ''' <summary>
    ''' Runs the whole report in one pass: request, parse, grid, worksheet, formatting. The two
    ''' error handlers end the progress bar and show a message box; the handler for the parse stage
    ''' ends the progress bar and rethrows to the outer one.
    ''' </summary>
    Private Sub TransactionOnHoliday()
        ' Screen updating is switched off for the many Select calls below. It is set back to True
        ' only in the two error handlers.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim RespXML As String
            RespXML = Nothing
            ' RequestXML is a shared field, so it is reset here. That way a request left over from
            ' an earlier run is never reused if neither radio button is checked.
            RequestXML = Nothing

            Try
                ' Both radio-button branches build the same request text. If neither button is
                ' checked, RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    ' The range runs from 1 April of gReMinVal to 31 March of gReMaxVal, with each
                    ' date wrapped in double quotes by Chr(34). Consecutive values therefore cover
                    ' one April-to-March year.
                    RequestXML = "<ENVELOPE>" & "<HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA HolidayVchAudit</ID></HEADER>" & "<BODY>" & "<DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & gReMinVal & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & gReMaxVal & Chr(34) & "</ADD></STATICVARIABLES></DESC>" & "</BODY>" & "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE>" & "<HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA HolidayVchAudit</ID></HEADER>" & "<BODY>" & "<DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & gReMinVal & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & gReMaxVal & Chr(34) & "</ADD></STATICVARIABLES></DESC>" & "</BODY>" & "</ENVELOPE>"
                End If
                ' The request is copied into gReSecFld before Response_TallyRequest runs. That
                ' call takes no arguments.
                gReSecFld = RequestXML
                RespXML = Nothing

                RespXML = Response_TallyRequest()
                Try
                    ' Every "?" character is removed from the response before parsing, including
                    ' any inside field values. If the response is Nothing, Replace throws, the
                    ' error is swallowed, and the empty check below catches it.
                    RespXML = RespXML.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    ' HttpReplace runs here and again after this block, and its errors are ignored
                    ' both times.
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' On a connection failure the progress bar is closed, the message is shown, and
                ' screen updating is restored before leaving.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' For a String, comparing with Nothing is also true for "", so an empty response also
            ' exits with a message.
            If RespXML = Nothing Then
                EndProgressBar()
                MessageBox.Show("Transactions on Holidays: No data received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                Dim Doc As XmlDocument
                Doc = New XmlDocument()
                Try
                    ' The response is parsed straight from memory first. If that fails,
                    ' GetNewXMLFile is given the text and the document is reloaded from the fixed
                    ' test_Db.XML path under pfFolderPath. A second failure goes to the handler at
                    ' the end of this block.
                    Doc.Load(New StringReader(RespXML))
                Catch ex As Exception
                    GetNewXMLFile(RespXML)
                    Doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' This absolute path only matches a root element named ENVELOPE. With any other
                ' root the list is empty, the loop is skipped, and the grid stays as it was.
                Dim RN As XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")

                ' The Dsp variables are scratch strings. Each Li list is its own ArrayList
                ' instance, because As New on a multi-name Dim creates one object per name.
                Dim DspDate, DspVchDayTxt, DspVchReasonTxt, DspVchPartTxt, DspVchManualSamplTxt, DspVchTypeTxt, DspVchNoTxt, DspVchAmtTxt, DspVchStatusTxt, DspVchAuditNoteTxt, DspAccTxt, DspDrAmtTxt, DspCrAmtTxt As String
                Dim LiDate, LiVchDayTxt, LiVchReasonTxt, LiVchPartTxt, LiVchManualSamplTxt, LiVchTypeTxt, LiVchNoTxt, LiVchAmtTxt, LiVchStatusTxt, LiVchAuditNoteTxt, LiAccTxt, LiDrAmtTxt, LiCrAmtTxt As New ArrayList


                For Each RNo As XmlNode In RN

                    ' These selections return direct children of ENVELOPE. The two Dr/Cr paths
                    ' instead reach one level down, under DSPVCHEXPLVALUE.
                    Dim NListDspDate As XmlNodeList = RNo.SelectNodes("DSPVCHDATE")
                    Dim NListDspVchDayTxt As XmlNodeList = RNo.SelectNodes("DSPHOLIDAYVCHDAY")
                    Dim NListDspVchReasonTxt As XmlNodeList = RNo.SelectNodes("DSPHOLIDAYVCHREASON")
                    Dim NListDspVchPartTxt As XmlNodeList = RNo.SelectNodes("TNETSAHOLIDAYVCHPARTICULARS")
                    Dim NListDspVchManualSamplTxt As XmlNodeList = RNo.SelectNodes("TNETSAVCHMANUALSAMPLING")
                    Dim NListDspVchTypeTxt As XmlNodeList = RNo.SelectNodes("DSPVCHTYPE")
                    Dim NListDspVchNoTxt As XmlNodeList = RNo.SelectNodes("DSPVCHNUMBER")
                    Dim NListDspVchAmtTxt As XmlNodeList = RNo.SelectNodes("TNETSAHOLIDAYVCHAMOUNT")
                    Dim NListDspVchStatusTxt As XmlNodeList = RNo.SelectNodes("TNETSAVCHAUDITSTATUS")
                    Dim NListDspVchAuditNoteTxt As XmlNodeList = RNo.SelectNodes("TNETSAVCHAUDITNOTE")
                    Dim NListDspAccTxt As XmlNodeList = RNo.SelectNodes("DSPVCHEXPLACCOUNT")
                    Dim NListDspDrAmtTxt As XmlNodeList = RNo.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLDRAMTEXCELEXPORT")
                    Dim NListDspCrAmtTxt As XmlNodeList = RNo.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLCRAMTEXCELEXPORT")

                    ' Each date is wrapped as CDate('...') text here. The wrapper is stripped
                    ' again from sheet column A after the paste.
                    For Each NListDspVcDt As XmlNode In NListDspDate
                        Try
                            DspDate = NListDspVcDt.InnerText
                            DspDate = "CDate('" & DspDate & "')"
                            LiDate.Add(DspDate)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Each remaining field is copied the same way: one list entry per matching
                    ' node, in document order.
                    For Each VchDay As XmlNode In NListDspVchDayTxt
                        Try
                            DspVchDayTxt = VchDay.InnerText
                            LiVchDayTxt.Add(DspVchDayTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each VchReasonTxt As XmlNode In NListDspVchReasonTxt
                        Try
                            DspVchReasonTxt = VchReasonTxt.InnerText
                            LiVchReasonTxt.Add(DspVchReasonTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each VchPartTxt As XmlNode In NListDspVchPartTxt
                        Try
                            DspVchPartTxt = VchPartTxt.InnerText
                            LiVchPartTxt.Add(DspVchPartTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each VchManualSamplTxt As XmlNode In NListDspVchManualSamplTxt
                        Try
                            DspVchManualSamplTxt = VchManualSamplTxt.InnerText
                            LiVchManualSamplTxt.Add(DspVchManualSamplTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each VchTypeTxt As XmlNode In NListDspVchTypeTxt
                        Try
                            DspVchTypeTxt = VchTypeTxt.InnerText
                            LiVchTypeTxt.Add(DspVchTypeTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each VchNoTxt As XmlNode In NListDspVchNoTxt
                        Try
                            DspVchNoTxt = VchNoTxt.InnerText
                            LiVchNoTxt.Add(DspVchNoTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each VchAmtTxt As XmlNode In NListDspVchAmtTxt
                        Try
                            DspVchAmtTxt = VchAmtTxt.InnerText
                            LiVchAmtTxt.Add(DspVchAmtTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each VchStatusTxt As XmlNode In NListDspVchStatusTxt
                        Try
                            DspVchStatusTxt = VchStatusTxt.InnerText
                            LiVchStatusTxt.Add(DspVchStatusTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each VchAuditNoteTxt As XmlNode In NListDspVchAuditNoteTxt
                        Try
                            DspVchAuditNoteTxt = VchAuditNoteTxt.InnerText
                            LiVchAuditNoteTxt.Add(DspVchAuditNoteTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each AccTxt As XmlNode In NListDspAccTxt
                        Try
                            DspAccTxt = AccTxt.InnerText
                            LiAccTxt.Add(DspAccTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each DrAmtTxt As XmlNode In NListDspDrAmtTxt
                        Try
                            DspDrAmtTxt = DrAmtTxt.InnerText
                            LiDrAmtTxt.Add(DspDrAmtTxt)
                        Catch ex As Exception
                        End Try
                    Next
                    For Each CrAmtTxt As XmlNode In NListDspCrAmtTxt
                        Try
                            DspCrAmtTxt = CrAmtTxt.InnerText
                            LiCrAmtTxt.Add(DspCrAmtTxt)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The row count comes from the number of date nodes. Row i takes item i of
                    ' every list, so fields are paired only by position. Rows are appended to
                    ' whatever the grid already holds.
                    For i = 0 To NListDspDate.Count - 1

                        DGV_TransactionsOnHoliday.Rows.Add()
                        ' Each cell has its own Try. A list shorter than the date list therefore
                        ' leaves that cell blank instead of stopping the row.
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(0).Value = LiDate.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(1).Value = LiVchDayTxt.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(2).Value = LiVchReasonTxt.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(3).Value = LiVchPartTxt.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(4).Value = LiVchManualSamplTxt.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(5).Value = LiVchTypeTxt.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(6).Value = LiVchNoTxt.Item(i) : Catch ex As Exception : End Try
                        Try
                            ' The voucher amount goes to one of two columns by sign. For example,
                            ' "-250.00" contains "-" and goes to cell 7, while "250.00" goes to
                            ' cell 8.
                            If LiVchAmtTxt.Item(i).Contains("-") Then
                                DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(7).Value = LiVchAmtTxt.Item(i)
                            Else
                                DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(8).Value = LiVchAmtTxt.Item(i)
                            End If
                        Catch ex As Exception
                        End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(9).Value = LiVchStatusTxt.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(10).Value = LiVchAuditNoteTxt.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(11).Value = LiAccTxt.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(12).Value = LiDrAmtTxt.Item(i) : Catch ex As Exception : End Try
                        Try : DGV_TransactionsOnHoliday.Rows(DGV_TransactionsOnHoliday.RowCount - 1).Cells(13).Value = LiCrAmtTxt.Item(i) : Catch ex As Exception : End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                Throw
            End Try

            ' GFName is the shared key passed to ListOfSheetNames to get the sheet-name suffix.
            GFName = "LL_TransactionsOnHolidays"

            ' An empty grid still gets its own sheet, holding only a bold "No Records Found" in
            ' A1.
            If DGV_TransactionsOnHoliday.RowCount = 0 Then
                ' The new sheet is added after the current active sheet and becomes the active
                ' sheet. Every later ActiveSheet call works on it.
                Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim gfn As String = GFName
                Try
                    ' If naming or writing fails, the error is swallowed and Exit Sub is skipped.
                    ' Execution then falls through to the formatting steps below on this sheet.
                    Dim Sector As String = ListOfSheetNames(gfn)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & Sector
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub
                Catch ex As Exception
                End Try

            Else
                Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim gfn As String = GFName
                Try
                    Dim SecName As String = ListOfSheetNames(gfn)

                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SecName

                Catch ex As Exception
                End Try
                ' Delimiters runs before the headers and the paste, and its errors are ignored.
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim xlWBSheets As Object
                ' Row 1 gets each grid column's HeaderText, so sheet column i+1 matches grid
                ' column i.
                For i = 0 To DGV_TransactionsOnHoliday.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_TransactionsOnHoliday.Columns(i).HeaderText.ToString
                Next

                xlWBSheets = Globals.ThisAddIn.Application.ActiveSheet
                Dim MissValue = Reflection.Missing.Value
                With xlWBSheets
                    .Range("A1", MissValue).EntireRow.Font.Bold = True

                    ' Headers are left out of the copy because row 1 already holds them. SelectAll
                    ' plus GetClipboardContent yields the tab-separated text of every cell. This
                    ' replaces the user's clipboard and then clears it.
                    DGV_TransactionsOnHoliday.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_TransactionsOnHoliday.SelectAll()
                    Clipboard.SetText(TryCast(DGV_TransactionsOnHoliday.GetClipboardContent.GetData(DataFormats.UnicodeText), String), TextDataFormat.UnicodeText)
                    ' The target spans from A2 down to row RowCount+1, one sheet row per grid row.
                    ' For example, 5 grid rows end at row 6.
                    .Range("A2:" & ConvertToLetter(DGV_TransactionsOnHoliday.ColumnCount) & DGV_TransactionsOnHoliday.RowCount + 1, MissValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWBSheets)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes keeps header row 1 fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True 'Freeze rows

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
                ' long values grow rows instead of widening the sheet.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If

            Try

                ' These letters refer to the column layout as pasted. The header-driven deletions
                ' below shift later columns left, so the letters used after them refer to a
                ' different layout.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("I2:K2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("L2:M2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The scan runs from column 50 down to 1. Deleting a column then shifts only
                ' columns already checked, so none is skipped. Columns beyond 50 are never
                ' examined.
                For i = 50 To 1 Step -1

                    ' The Sampling, Account, Dr Export and Cr Export columns are dropped from the
                    ' sheet, although the grid keeps them.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Sampling" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Account" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Dr Export" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cr Export" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                    ' Any column headed "Transaction Value" gets Excel's built-in Comma number
                    ' style.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Transaction Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Next
            Catch ex As Exception

            End Try

            Try
                ' After the deletions, every "-" in column G is removed, so amounts there lose
                ' their minus sign. The sign already chose their column in the grid.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Catch ex As Exception
            End Try
            Try
                ' This removes the CDate(' prefix and ') suffix added during parsing, leaving just
                ' the date text from Tally in column A.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Catch ex As Exception
            End Try

            ' Column A and columns G:H are right-aligned, again using the post-deletion layout.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is applied to the region around A1, putting filter buttons on the
                ' header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Try
                ' Both calls run after all column deletions, and their errors are ignored.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            ' Unlike the blocks around it, this styling is not wrapped in a Try, so a failure here
            ' reaches the outer handler.
            Globals.ThisAddIn.Application.Columns("G:I").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Try
                ' If the first five cells of row 2 are all empty, the sheet is treated as having
                ' no data rows. This can happen, for example, when the paste did not land.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                    ' A1:XFD1048576 is the full cell grid of a modern worksheet (16384 columns by
                    ' 1048576 rows), so every cell's contents are cleared before the message is
                    ' written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit()
                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Alerts and screen updating are left off on the success path. The progress bar is
            ' closed last.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
        Catch ex As Exception
            ' Errors from any step outside the inner handlers, including the rethrow from the
            ' parse stage, end here. The progress bar is closed, the message is shown, and screen
            ' updating is restored.
            EndProgressBar()
            MessageBox.Show("Transactions on Holidays: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True

            EndProgressBar()
        End Try

    End Sub

#End Region

End Class
