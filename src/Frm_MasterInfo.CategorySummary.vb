' Fetches the Cost Category Summary report as XML from a Tally server and turns it into a
' formatted Excel worksheet through the add-in's Excel application. The response is cleaned and
' parsed, from a file if direct parsing fails, and each cost category name is paired by position
' with its amount block. The pairs become rows in Dgv_Display2, which are copied through the
' clipboard onto a new sheet under a header row built from the grid's column titles. An empty
' result gives a sheet that reads only "No Record Found", and the form closes once the sheet is
' formatted.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports WINCER_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass: request, parse, fill the grid, write and format the
    ''' sheet, remove the temporary XML file, then close the form. Screen updating and alerts are
    ''' turned off for the duration; the outer Catch reports any unhandled failure and turns alerts
    ''' back on.
    ''' </summary>
    Sub CategorySummary()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim responseCat As String
        Try
            processThread.Show("Loading Cost Category Summary Results...Please Wait")
            ' RequestXML is a form-level field, so it is cleared and then assigned before
            ' Response_TallyRequest is called, and that call takes no arguments.
            responseCat = Nothing : RequestXML = Nothing

            Try
                ' Asks Tally to export the "Cost Category Summary" report in XML form with opening
                ' balances shown; the report's amounts are read from this response below.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Cost Category Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>Yes</DSPShowOpening></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Cost Category Summary"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                responseCat = Nothing : responseCat = Response_TallyRequest()
                Try
                    ' Question marks are stripped from the raw response text before any parsing is
                    ' tried.
                    responseCat = responseCat.Replace("?", "")
                Catch ex As Exception
                End Try
                Try : HttpReplace() : Catch ex As Exception : End Try
            Catch ex As Exception
                ' A failure while fetching the response ends the progress display, restores screen
                ' updating and stops here without creating a sheet.
                EndProgressBar() : Globals.ThisAddIn.Application.ScreenUpdating = True

                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try : HttpReplace() : Catch ex As Exception : End Try
            ' In Visual Basic a String compared with Nothing is also equal to an empty string, so
            ' either kind of empty response ends quietly.
            If responseCat = Nothing Then EndProgressBar() : Exit Sub
            Try
                ' Chr(5) control characters are replaced with spaces, as the XML parser rejects
                ' such characters in text.
                responseCat = responseCat.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try

                Dim respSave As New XmlDocument()
                Try
                    respSave.Load(New StringReader(responseCat))
                Catch ex As Exception
                    ' When the text cannot be parsed directly, GetNewXMLFile is handed the
                    ' response and the document is then loaded from test_Db.XML, which is deleted
                    ' again near the end of this method.
                    GetNewXMLFile(responseCat)
                    respSave.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                ' The absolute path selects the root ENVELOPE element itself, so the outer loop
                ' normally runs once over the whole response.
                Dim respListS As XmlNodeList = respSave.DocumentElement.SelectNodes("/ENVELOPE")
                Dim Percentage As String = "", CostCenterName As String = ""
                For Each respListD As XmlNode In respListS
                    Dim TagCount4 As Integer = 0
                    ' DSPACCNAME and DSPACCINFO are sibling lists under ENVELOPE; the name at
                    ' position TagCount4 belongs to the amount block at the same position in the
                    ' second list.
                    Dim nodeList4 As XmlNodeList = respListD.SelectNodes("DSPACCNAME")

                    For Each node4 As XmlNode In nodeList4
                        CostCenterName = ""
                        Try
                            CostCenterName = node4.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Dim TagCount5 As Integer = 0

                        Try
                            Dim nodeListD As XmlNodeList = respListD.SelectNodes("DSPACCINFO")

                            For Each nodeD As XmlNode In nodeListD
                                ' Only the amount block whose index equals the current name's
                                ' index is used. With names A and B and blocks i0 and i1, A is
                                ' paired with i0 and B with i1, and every other block is skipped.
                                If TagCount4 = TagCount5 Then
                                    ' Each amount stays Nothing when its node is missing; calling
                                    ' Contains or Replace on it then throws, and that is swallowed
                                    ' below after the row and some of its cells have been written.
                                    Dim ClosingOpeningValue As String = Nothing, DrAmt As String = Nothing, CrAmt As String = Nothing, ClosingClValue As String = Nothing

                                    Try
                                        ClosingOpeningValue = nodeD.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DrAmt = nodeD.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        CrAmt = nodeD.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ClosingClValue = nodeD.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' GFName is a form-level field that later names the worksheet.
                                    GFName = "CostCategorySummary"

                                    Try
                                        Dgv_Display2.Rows.Add()
                                        Dgv_Display2.Rows(Dgv_Display2.RowCount - 1).Cells(0).Value = CostCenterName
                                        ' A leading minus on the opening amount sends it, without
                                        ' the sign, to cell 1; otherwise it goes to cell 2
                                        ' unchanged. For example, "-1500.00" is written to cell 1
                                        ' as "1500.00".
                                        If ClosingOpeningValue.Contains("-") Then
                                            Dgv_Display2.Rows(Dgv_Display2.RowCount - 1).Cells(1).Value = ClosingOpeningValue.Replace("-", "")
                                        Else
                                            Dgv_Display2.Rows(Dgv_Display2.RowCount - 1).Cells(2).Value = ClosingOpeningValue
                                        End If
                                        ' Debit and credit amounts always land in cells 3 and 4
                                        ' with any minus sign removed.
                                        Dgv_Display2.Rows(Dgv_Display2.RowCount - 1).Cells(3).Value = DrAmt.Replace("-", "")
                                        Dgv_Display2.Rows(Dgv_Display2.RowCount - 1).Cells(4).Value = CrAmt.Replace("-", "")
                                        ' The closing amount follows the same sign split as the
                                        ' opening amount, using cell 5 for negative values and
                                        ' cell 6 otherwise.
                                        If ClosingClValue.Contains("-") Then
                                            Dgv_Display2.Rows(Dgv_Display2.RowCount - 1).Cells(5).Value = ClosingClValue.Replace("-", "")
                                        Else
                                            Dgv_Display2.Rows(Dgv_Display2.RowCount - 1).Cells(6).Value = ClosingClValue
                                        End If


                                    Catch ex As Exception


                                    End Try
                                End If

                                TagCount5 += 1
                            Next
                        Catch ex As Exception

                        End Try
                        ' Advances to the next name, so the next pass over the DSPACCINFO list
                        ' picks the block one position further on.
                        TagCount4 += 1
                    Next
                Next
            Catch ex As Exception
                EndProgressBar() : MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
            End Try
            GFName = "CostCategorySummary"
            If Dgv_Display2.RowCount = 0 Then
                Dim wb As Object
                ' The second positional argument of Worksheets.Add is After, so the new sheet is
                ' placed after the active sheet and becomes the active sheet itself.
                wb = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim worksheetNameCat = GFName
                Try
                    ' Renaming fails if a sheet named "Mst_CostCategorySummary" already exists;
                    ' the error is ignored and Excel's default sheet name is kept.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & worksheetNameCat
                Catch ex As Exception
                End Try
                wb.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else

                Dim wb As Object
                wb = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim worksheetNameCat As String = GFName
                Try
                    ' ListOfSheetNames supplies the name that follows the "Mst_" prefix; if that
                    ' call or the rename fails, the default sheet name is kept.
                    Dim SName As String = ListOfSheetNames(worksheetNameCat)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & SName
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                For iCol As Integer = 0 To Dgv_Display2.Columns.Count - 1
                    ' Row 1 takes the grid's column header texts, one column per grid column.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1) = Dgv_Display2.Columns(iCol).HeaderText.ToString()

                Next

                Dim objWorkSheet2 = Globals.ThisAddIn.Application.ActiveSheet
                Dim oMissing As Object = System.Reflection.Missing.Value
                Dim oExcel As Object
                oExcel = objWorkSheet2
                oExcel.Range("A1", oMissing).EntireRow.Font.Bold = True

                ' The copy leaves out header text so that the pasted block begins directly with
                ' data in row 2.
                Dgv_Display2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display2.SelectAll()
                Dim sCopiedData2 As String
                sCopiedData2 = TryCast(Dgv_Display2.GetClipboardContent().GetData(System.Windows.Forms.DataFormats.UnicodeText), String)
                Clipboard.SetText(sCopiedData2, TextDataFormat.UnicodeText)
                ' The target range spans from A2 down to row RowCount + 1 because row 1 holds the
                ' headers; for 10 grid rows it ends on row 11.
                oExcel.Range("A2:" & ConvertToLetter(Dgv_Display2.ColumnCount) & CStr((Dgv_Display2.RowCount) + 1), oMissing).Select()
                oExcel.Paste()
                ' Clearing the clipboard afterwards discards the data this copy placed there, and
                ' any earlier clipboard content was already overwritten.
                Clipboard.Clear()
                oExcel = Nothing
                releaseObject1(objWorkSheet2)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps the header row fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Any column that autofits wider than 80 is capped at that width and given wrapped
                ' text, so long names break across lines instead of widening the sheet.
                For tTopBarColumn = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, tTopBarColumn + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, tTopBarColumn + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, tTopBarColumn + 1).select()
                Next
            End If
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Columns B through G hold the amount columns from the grid, so they are right
                ' aligned and given the Comma number style further down.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Deletes the temporary file that the fallback parse path may have written.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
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
                ' Checks the first five cells of row 2 after all formatting. If all are empty, the
                ' sheet is wiped and marked "No Records Found", which also covers rows that ended
                ' up without any values.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Closing the form ends the run; alerts stay off here, and they are turned back on
            ' only in the error path below.
            Close()
            Globals.ThisAddIn.Application.DisplayAlerts = False

        Catch ex As Exception : EndProgressBar() : MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndProgressBar()
        End Try
    End Sub

End Class
