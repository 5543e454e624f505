' Fetches a receipts-and-payments report, parses the XML reply and writes it into a new Excel
' worksheet. Rerun_RecPay copies gReSecFld into RequestXML, calls Response_TallyRequest for the
' reply, cleans it, and pairs each DSPACCNAME with the RPAMT at the same position. The pairs fill
' one of two form grids chosen by the radio buttons: Dgv_Display1 for the ledgerwise layout, or
' DGV_Display for the grouped layouts. That grid is then copied through the clipboard into a sheet
' added after the active one, and the sheet is formatted. GFName carries the chosen layout from
' the parsing loop to the output steps, so both stages depend on the same radio button state.
Imports System.IO
Imports System.Xml
Imports PRISAREX_GRD
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports Mixpanel


Partial Public Class Frm_RecPay
    Inherits System.Windows.Forms.Form

#Region "Rerun_RecPayewise"
    ''' <summary>
    ''' Any exception not caught by an inner block goes to the outer handler at the end. That
    ''' handler stops the progress bar, shows the message and restores ScreenUpdating and
    ''' DisplayAlerts, but leaves the form open.
    ''' </summary>
    Public Sub Rerun_RecPay()
        Try
            STartProgressBar()
            Dim RespARR As String = Nothing
            RequestXML = Nothing
            Try ' Rerun Tally Request Start
                Try
                    ' If reading gReSecFld fails, RequestXML stays Nothing, because it was cleared
                    ' just above.
                    RequestXML = gReSecFld
                Catch ex As Exception
                End Try
                RespARR = Nothing
                ' An exception from Response_TallyRequest is reported as a connection error and
                ' ends the run before any sheet is touched.
                RespARR = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws and the error is ignored, so Nothing
                    ' reaches the check below unchanged.
                    RespARR = RespARR.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception 'End Tally Call
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try 'Re Run Tally Request End 

            Try
                HttpReplace()
            Catch ex As Exception
            End Try


            ' In Visual Basic, comparing a String to Nothing with = also matches an empty string.
            ' An empty reply therefore ends the run here too, without any message.
            If RespARR = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            '###############################################################################
            Try
                Dim tallyResponse As String
                tallyResponse = RespARR
                ' Encoded line breaks and &quot; are removed before parsing, so quote characters
                ' inside names or amounts are dropped too.
                Dim regex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim sres As String
                sres = regex.Replace(tallyResponse, "")
                RespARR = sres
            Catch ex As Exception
            End Try
            '#####################################################################################
            Try
                Dim xmlDOC As XmlDocument = New XmlDocument()
                ' With XmlResolver set to Nothing, the parser does not fetch external resources,
                ' such as DTDs, that the reply may reference.
                xmlDOC.XmlResolver = Nothing
                ' If the reply will not parse as a string, GetNewXMLFile writes test_Db.XML and
                ' that file is loaded instead; it is deleted near the end of a successful run or
                ' when this block fails.
                Try : xmlDOC.Load(New IO.StringReader(RespARR)) : Catch ex As Exception : GetNewXMLFile(RespARR) : xmlDOC.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") : End Try
                ' The XPath is absolute, so it returns the document element only when the root is
                ' named ENVELOPE. Any other root gives an empty list and no rows.
                Dim nodelist As XmlNodeList = xmlDOC.DocumentElement.SelectNodes("/ENVELOPE")
                Dim pName As String = ""
                For Each node As XmlNode In nodelist
                    ' X_cnt is the position of the current DSPACCNAME within this envelope. It
                    ' restarts at zero for each envelope.
                    Dim X_cnt As Integer = 0
                    Dim nl As XmlNodeList = node.SelectNodes("DSPACCNAME")
                    For Each n As XmlNode In nl
                        Try
                            ' A DSPACCNAME without DSPDISPNAME clears pName, so its row has an
                            ' empty name.
                            pName = n.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                            pName = ""
                        End Try

                        Dim y_cnt As Integer = 0
                        Try

                            ' Every RPAMT is scanned for each name, but only the one whose
                            ' position equals the name's position is used. With names A, B and
                            ' amounts r0, r1, r2, A gets r0, B gets r1, and r2 is never written. A
                            ' name with no RPAMT at its position produces no row.
                            Dim nl1 As XmlNodeList = node.SelectNodes("RPAMT")
                            For Each n1 As XmlNode In nl1

                                If X_cnt = y_cnt Then
                                    ' A missing child leaves its value as Nothing. Nothing equals
                                    ' "" in the checks below, so a missing RPBALAMT falls back to
                                    ' RPMAINAMT. A missing amount is written as an empty cell.
                                    Dim Rp_amt As String = Nothing
                                    Dim RpSubAmt As String = Nothing
                                    Dim RpBalAmt As String = Nothing
                                    'Ledgerwise Details
                                    Try
                                        RpSubAmt = n1.SelectSingleNode("RPSUBAMT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        Rp_amt = n1.SelectSingleNode("RPMAINAMT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        RpBalAmt = n1.SelectSingleNode("RPBALAMT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' GFName is chosen again for every row. If Grouped is checked
                                    ' but neither Details nor Summary is, GFName keeps its earlier
                                    ' value, and when that matches none of the three layout names,
                                    ' no row is added.
                                    If Rb_LedgerWise.Checked = True Then
                                        GFName = "RecPay_Ledgerwise"
                                    ElseIf Rb_Grouped.Checked = True Then
                                        If Rb_Details.Checked = True Then
                                            GFName = "RecPay_Grouped_Del"
                                        ElseIf Rb_Summary.Checked = True Then
                                            GFName = "RecPay_Grouped_Sum"
                                        End If
                                    End If

                                    If GFName = "RecPay_Ledgerwise" Then
                                        Try
                                            ' Ledgerwise row layout: the name, then the
                                            ' balance-or-main amount, then RPSUBAMT.
                                            Dgv_Display1.Rows.Add()
                                            Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(0).Value = pName

                                            If Chk_NegativeSign.Checked = True Then
                                                ' RPBALAMT takes precedence whenever it is present
                                                ' and non-empty; otherwise RPMAINAMT is shown.
                                                If RpBalAmt = "" Then
                                                    Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(1).Value = Rp_amt
                                                ElseIf RpBalAmt <> "" Then
                                                    Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(1).Value = RpBalAmt
                                                End If

                                                Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(2).Value = RpSubAmt


                                            ElseIf Chk_NegativeSign.Checked = False Then

                                                If RpBalAmt = "" Then
                                                    ' With the sign box unchecked, every minus is
                                                    ' stripped, so "-1,250.00" becomes "1,250.00".
                                                    ' Wrapping the value in If(...,"") turns a missing
                                                    ' value into "" first, so Replace is never called on
                                                    ' Nothing.
                                                    Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(1).Value = If(Rp_amt, "").Replace("-", "")
                                                ElseIf RpBalAmt <> "" Then
                                                    Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(1).Value = RpBalAmt.Replace("-", "")
                                                End If

                                                Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(2).Value = If(RpSubAmt, "").Replace("-", "")
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    ElseIf GFName = "RecPay_Grouped_Del" Or GFName = "RecPay_Grouped_Sum" Then
                                        Try
                                            ' Grouped row layout puts the two amounts in the
                                            ' opposite order from ledgerwise: RPSUBAMT in the
                                            ' second column, then the balance-or-main amount in
                                            ' the third.
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = pName
                                            If Chk_NegativeSign.Checked = True Then

                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = RpSubAmt

                                                If RpBalAmt = "" Then
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Rp_amt
                                                ElseIf RpBalAmt <> "" Then
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = RpBalAmt
                                                End If

                                            ElseIf Chk_NegativeSign.Checked = False Then

                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = If(RpSubAmt, "").Replace("-", "")

                                                If RpBalAmt = "" Then
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = If(Rp_amt, "").Replace("-", "")
                                                ElseIf RpBalAmt <> "" Then
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = RpBalAmt.Replace("-", "")
                                                End If

                                            End If


                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                                ' y_cnt advances for every RPAMT, matched or not, so it always
                                ' equals the position of the current amount node.
                                y_cnt += 1
                            Next

                        Catch ex As Exception
                        End Try

                        X_cnt += 1
                    Next
                Next
            Catch ex As Exception
                ' When parsing fails, the fallback file is removed and the message shown. Rows
                ' already added to the grids are left in place.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

            '#################################Generate_Result_From_Dgv_Display##################################################
            If GFName = "RecPay_Grouped_Del" Or GFName = "RecPay_Grouped_Sum" Then

                ' An empty grid ends the run with a message, before any worksheet is created.
                If DGV_Display.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
                ' Worksheets.Add is called with Before omitted and After set to the active sheet,
                ' so the new sheet goes to its right and becomes active. Every later ActiveSheet
                ' call relies on it being active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim underscore As String = GFName
                Try
                    ' If the name lookup or the rename fails, the error is ignored and the sheet
                    ' keeps Excel's default name.
                    Dim testsheet As String = ListOfSheetNames(underscore)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = testsheet
                Catch
                End Try

                Try
                    ' Delimiters runs only on this grouped path, before the paste, and its
                    ' failures are ignored.
                    Delimiters()
                Catch ex As Exception
                End Try

                For COLUMN As Integer = 0 To DGV_Display.Columns.Count - 1
                    ' Row 1 receives the grid's column headers, so the pasted data must start at
                    ' row 2.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, COLUMN + 1) = DGV_Display.Columns(COLUMN).HeaderText.ToString
                Next
                'copy to clipboard


                ' ACT
                Dim selection As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With selection
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Header text is left out of the copy, so the clipboard holds only the data
                    ' rows as tab-separated Unicode text. The paste range starts at A2 and ends on
                    ' row RowCount + 1; with 10 grid rows, for example, it ends on row 11, just
                    ' below the header.
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()
                    Dim dataString As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataString, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
                    .Paste()
                    ' Clearing the clipboard afterwards keeps the copied report text from staying
                    ' on the user's clipboard.
                    Clipboard.Clear()
                End With
                releaseObject1(selection)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                'align columns from left to right.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft


                'HEADER ROW 2 FREEZE
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' Row 2 is selected before FreezePanes, so Excel freezes the rows above it and the
                ' header stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                'Optional Wrap the headers in each col if col width > 80
                For a As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' Each used column is first autofitted, then capped at width 80 with wrapping
                    ' turned on if it is wider. Narrower columns keep their autofit width.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).select()
                Next
                'End Optional Wrap the headers in each col if col width > 80


            End If
            '#################################
            '#################################ledgerwise related############
            If GFName = "RecPay_Ledgerwise" Then
                ' Same empty-grid exit as the grouped path, here applied to Dgv_Display1.
                If Dgv_Display1.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
                ' Ledgerwise output repeats the grouped sheet steps, but with Dgv_Display1 as the
                ' source and without calling Delimiters.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim underscore As String = GFName
                Try
                    Dim testsheet As String = ListOfSheetNames(underscore)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = testsheet
                Catch
                End Try

                For COLUMN As Integer = 0 To Dgv_Display1.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, COLUMN + 1) = Dgv_Display1.Columns(COLUMN).HeaderText.ToString
                Next
                'copy to clipboard


                ' ACT
                Dim selection As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With selection
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    Dgv_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display1.SelectAll()
                    Dim dataString As String = TryCast(Dgv_Display1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataString, TextDataFormat.UnicodeText)
                    ' As in the grouped path, the data is pasted from A2 down to row RowCount + 1,
                    ' under the header row.
                    .Range("A2:" & ConvertToLetter(Dgv_Display1.ColumnCount) & (Dgv_Display1.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(selection)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                'align columns from left to right.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft


                'HEADER ROW 2 FREEZE
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                'Optional Wrap the headers in each col if col width > 80
                For a As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).select()
                Next
                'End Optional Wrap the headers in each col if col width > 80


            End If
            '#################################


            'format currency fields to comma styles
            Try
                ' Comma style is applied to columns B and C whichever layout ran, and failures are
                ' ignored. These steps act on the active sheet, which is the new one whenever a
                ' branch above produced output.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            'left align 1st column after header
            Try
                ' Column A is left-aligned and columns B to E right-aligned as whole columns. This
                ' also affects the header cells, which are re-centred further down.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                'right align balance col
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            If GFName = "RecPay_Ledgerwise" Then
                Try
                    ' For ledgerwise, the third sheet column is deleted after formatting. That
                    ' column receives the grid's third column, where Cells(2), the RPSUBAMT value,
                    ' was written.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete
                Catch ex As Exception
                End Try
            End If
            Try
                'For Ledger wise removed date column(C:c) and heaging in the "A1" cell is aligned to the center
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The header row is centred again because the whole-column alignments above
                ' overrode its earlier centring.
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
                'end For Ledger wise removed date column(C:c) and heaging in the "A1" cell is aligned to the center
            Catch ex As Exception
            End Try

            EndProgressBar()
            Try
                ' On this successful path, the fallback file is removed if the parse step created
                ' it.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                ' Both calls share one Try, so if HormoniseColName throws, HormoniseWorksheetName
                ' is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form is closed only here. Every early Exit Sub and the outer handler leave it
            ' open.
            Me.Close()
            ' Screen updating and alerts are restored only after the form has closed and all sheet
            ' work is done.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any other failure lands here: the progress bar is ended, the message shown and
            ' Excel's display settings restored, with the form left open.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
    End Sub

#End Region

End Class
