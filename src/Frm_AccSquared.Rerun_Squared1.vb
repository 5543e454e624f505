' Reruns the "A/cs Squard off during year" report from a Tally response and writes the result to a
' new Excel worksheet. The shared request field RequestXML is set from gReSecFld before
' Response_TallyRequest runs. The returned ENVELOPE XML is then walked, and each DSPACCNAME is
' paired with the DSPACCINFO at the same position to fill one Dgv_Display row. Rows that fail the
' criteria are blanked rather than removed. The grid is then pasted into a sheet through the
' clipboard, and rows with an empty column A are deleted there. Screen updating is off for the
' run, and the exit paths below turn it back on.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_AccSquared
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_Squared1()
        ' Excel redraw stays off until one of the exit paths below turns it back on, including the
        ' early error returns.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dgv_Display.Rows.Clear()
        Dim gResponse_Staff As String = Nothing
        RequestXML = Nothing
        Try
            STartProgressBar()
            Dim yearNext As String = Nothing
            yearNext = AccSquardStartYear + 1
            ' RequestXML is a shared field, so it is assigned gReSecFld immediately before
            ' Response_TallyRequest runs and the request state is in place for that call.
            RequestXML = gReSecFld
            gResponse_Staff = Nothing
            gResponse_Staff = Response_TallyRequest()
            Try
                ' Every "?" is stripped from the response before parsing. A Nothing response
                ' throws here, is ignored, and stays Nothing for the emptiness check below.
                gResponse_Staff = gResponse_Staff.Replace("?", "")
            Catch ex As Exception
            End Try
            ' HttpReplace runs here and again after the outer Try, so it runs twice on the normal
            ' path. Failures in either call are swallowed.
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' A failed request ends the run, but the progress bar and screen updating are restored
            ' before the message so Excel is usable again.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try
        ' In VB, a String compared with = Nothing is True for both Nothing and "", so a missing or
        ' empty response ends quietly without a message.
        If gResponse_Staff = Nothing = True Or gResponse_Staff = Nothing = True Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            Try
                Dim xDoc As New Xml.XmlDocument
                Dim xNodes As Xml.XmlNodeList
                ' Malformed XML throws here and goes to the outermost Catch of this block, which
                ' shows the message.
                xDoc.Load(New IO.StringReader(gResponse_Staff))
                ' The absolute path matches only a root element named ENVELOPE. Any other root
                ' gives an empty list, so no rows are added and the no-records branch follows.
                xNodes = xDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DisplayName As String = ""
                Dim DisOpAmt As String = ""
                Dim DisOpDesc As String = ""
                For Each xNode As Xml.XmlNode In xNodes
                    ' J is the position of the current DSPACCNAME within this envelope, and it
                    ' starts again at 0 for each envelope.
                    Dim J As Integer = 0
                    For Each xNode2 As Xml.XmlNode In xNode.SelectNodes("DSPACCNAME")
                        DisplayName = ""
                        Try
                            ' A missing DSPDISPNAME makes SelectSingleNode return Nothing, so
                            ' .InnerText throws and DisplayName stays "".
                            DisplayName = xNode2.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim K As Integer = 0
                        Try
                            ' Names and info blocks are sibling lists paired only by position: the
                            ' J-th name uses only the info node where K = J. For example, with
                            ' three accounts, the name at index 1 scans all three DSPACCINFO nodes
                            ' and acts only on the second. The work therefore grows with the
                            ' square of the account count.
                            For Each xnode3 As Xml.XmlNode In xNode.SelectNodes("DSPACCINFO")
                                If Not J = K Then
                                Else
                                    Dim DsPOPAmt As String = Nothing
                                    Dim DSPDRAmt As String = Nothing
                                    Dim DSPCRAMT As String = Nothing
                                    Dim DsPClamt As String = Nothing
                                    Try
                                        ' Each amount comes from its nested ...A element. If the
                                        ' element is missing, the exception is caught and the
                                        ' variable stays Nothing.
                                        DsPOPAmt = xnode3.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DSPDRAmt = xnode3.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DSPCRAMT = xnode3.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DsPClamt = xnode3.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(0).Value = DisplayName
                                    ' The sign picks the column: opening text with a minus goes to
                                    ' cell 1 without it, and anything else goes to cell 2
                                    ' unchanged. For example, "-250" lands in cell 1 as "250".
                                    If DsPOPAmt IsNot Nothing AndAlso DsPOPAmt.Contains("-") = True Then
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(1).Value = DsPOPAmt.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(2).Value = DsPOPAmt
                                    End If
                                    ' The debit text always loses its minus sign, while the credit
                                    ' text is stored as received.
                                    Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(3).Value = DSPDRAmt.Replace("-", "")
                                    Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(4).Value = DSPCRAMT
                                    ' The closing amount is split the same way as the opening one:
                                    ' cell 5 without the minus, otherwise cell 6.
                                    If DsPClamt.Contains("-") = True Then
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(5).Value = DsPClamt.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(6).Value = DsPClamt
                                    End If
                                    ' A row is kept only when the debit text equals the credit
                                    ' text and all four balance cells are empty. Cells never
                                    ' assigned hold Nothing, which the late-bound = treats as
                                    ' equal to "". Example: opening empty, debit "-500" stored as
                                    ' "500", credit "500", closing empty gives a kept row. The
                                    ' same row with closing "-100" puts "100" in cell 5 and is
                                    ' blanked. The match is on text, so "500" and "500.00" differ.
                                    If (Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(3).Value = Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(4).Value And Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(2).Value = "" And Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(5).Value = "" And Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(6).Value = "") Then
                                    Else
                                        ' Failing rows are blanked, not removed, so they still
                                        ' count in RowCount and are copied to the sheet. There
                                        ' they are deleted through their empty column A.
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                    End If
                                    ' This second filter blanks rows with neither debit nor credit
                                    ' text, which the first test keeps because "" equals "".
                                    If (Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(4).Value = "") Then
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(6).Value = ""

                                    End If
                                End If

                                ' K advances for every info node, matched or not, so the positions
                                ' stay aligned with J.
                                K = K + 1
                            Next
                        Catch ex As Exception
                        End Try
                        ' J advances even when the info scan for this name threw, so the following
                        ' names still pair with their own positions.
                        J = J + 1
                    Next
                Next
                Dim iDataGridColAlign, fDataGridColCount As Integer
                ' Every grid column except the first, which holds the name, is right-aligned.
                For fDataGridColCount = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(fDataGridColCount).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
                ' GFName is the key that ListOfSheetNames uses to name the new sheet.
                GFName = "Acc_Squared_Custom"
                ' RowCount includes blanked rows, so this fires only when no name/info pair
                ' produced a row at all. The case where every row was blanked is detected after
                ' the paste instead.
                If Dgv_Display.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("A/cs Squard off during year: No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
                Try
                    ' A FullName containing a path separator means the active workbook has been
                    ' saved, so a fresh workbook is added. An unsaved workbook is reused.
                    If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else
                    End If
                    ' The second argument of Worksheets.Add is After, so the new sheet goes right
                    ' after the active sheet and becomes the active one.
                    Dim ObjWS As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim xlx As String = GFName
                    Try
                        ' If naming fails, the error is ignored and the sheet keeps Excel's
                        ' default name.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(xlx)
                    Catch
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    For iDataGridColAlign = 0 To Dgv_Display.Columns.Count - 1
                        ' Row 1 gets the grid's header texts, and the data is pasted from row 2.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iDataGridColAlign + 1) = Dgv_Display.Columns(iDataGridColAlign).HeaderText.ToString
                    Next
                    Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = Missing.Value
                    With xlWorkSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        ' Headers are left out of the copy because row 1 already holds them.
                        Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                        Dgv_Display.SelectAll()
                        ' The Unicode text is tab-separated rows, so Paste spreads it across
                        ' cells. This replaces whatever the user had on the clipboard, and the
                        ' clipboard is cleared after the paste.
                        Dim ctxtx As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(ctxtx, TextDataFormat.UnicodeText)
                        ' The target spans RowCount + 1 rows because the data starts at row 2. The
                        ' last column comes from ConvertToLetter(ColumnCount).
                        .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                        .Paste()
                        Clipboard.Clear()
                    End With
                    ' From here on the sheet is reached through Application.ActiveSheet, not the
                    ' released variable.
                    releaseObject1(xlWorkSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Row 2 is selected before FreezePanes so the frozen split falls just below
                    ' the header row.
                    Globals.ThisAddIn.Application.ActiveSheet.rows(2).select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    ' Autofit can make columns very wide, so each used column is selected in turn
                    ' and capped at a width of 80 through Selection.
                    For SpecificColumn = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, SpecificColumn + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, SpecificColumn + 1).select
                    Next

                    Try
                        EmpCol()
                    Catch ex As Exception

                    End Try
                    Try

                    Catch ex As Exception

                    End Try

                    Try
                        ' This deletes every row whose column A is blank: the blanked grid rows,
                        ' plus any account whose display name was missing. When there are no
                        ' blanks, SpecialCells raises an error, which is caught here.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                        ' Columns B and C receive the opening amounts from grid cells 1 and 2, and
                        ' they get the Comma style.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Try
                        ' Columns B to G are right-aligned, which overrides the left alignment
                        ' applied to UsedRange earlier.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try
                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    ' Alerts are turned off so that deleting the sheet below does not raise a
                    ' confirmation prompt.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Try
                        ' An empty A2 after the blank-row deletion means every row was filtered
                        ' out, so the sheet is removed and the user is told no records were found.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Delete
                            EndProgressBar()
                            MessageBox.Show("A/cs Squard off during year: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                        End If
                    Catch ex As Exception
                    End Try
                    ' Alerts and screen updating are restored on the normal path, whether or not
                    ' the sheet was deleted.
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception
                    ' Any failure in the Excel output is reported after the progress bar and
                    ' redraw are restored.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    System.Windows.Forms.MessageBox.Show("A/cs Squard off during year: " & ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' This handler is reached on XML load failures or grid errors before the Excel
                ' step. The progress bar is closed right after this block.
                MessageBox.Show("A/cs Squard off during year: " & ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            EndProgressBar()
        End If
    End Sub
End Class
