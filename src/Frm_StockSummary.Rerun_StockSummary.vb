' Rebuilds a stock summary sheet in the active Excel workbook from an XML reply.
' Rerun_StockSummary sends the request held in gReSecFld through Response_TallyRequest and strips
' unwanted characters and entities from the reply. It then reads item names and closing quantity,
' rate and amount into DGV_Display, matching them by position. Finally it pastes the grid onto a
' new worksheet, formats it and closes the form. Screen updating and alerts are turned off first
' and switched back on before each exit shown here, and GFName picks the name given to the new
' sheet.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_StockSummary
    Public Sub Rerun_StockSummary()
        ' Both settings stay off until the sub exits, so every early Exit Sub below turns them
        ' back on and ends the progress bar first.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Call STartProgressBar()
            Dim tallyOutput As String = Nothing
            RequestXML = Nothing
            Try
                ' RequestXML is the shared field that Response_TallyRequest reads; it must be set
                ' before the call.
                RequestXML = gReSecFld
                tallyOutput = Nothing
                tallyOutput = Response_TallyRequest()
                Try
                    ' A Nothing reply makes Replace throw here, and the empty Catch lets flow
                    ' reach the Nothing check further down.
                    tallyOutput = tallyOutput.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Only a failure of the request itself lands here; the inner cleanup steps have
                ' their own empty handlers.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB a String compared with = Nothing is also True when it is empty, so an empty
            ' reply ends the run silently, the same as a Nothing reply.
            If tallyOutput = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            Else
                Try
                    Dim InputString As String = tallyOutput
                    ' Removes encoded CR/LF pairs, lone LF or CR, and &quot; entities, so item
                    ' names and values come out without line breaks or quote marks.
                    Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(InputString, "")
                    tallyOutput = result
                Catch ex As Exception
                End Try
                Try
                    ' Chr(5) is a control character that XmlDocument would reject, so it becomes a
                    ' space before parsing.
                    tallyOutput = tallyOutput.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim doc As New XmlDocument
                    Try
                        doc.Load(New StringReader(tallyOutput))
                    Catch ex As Exception
                        ' If the string fails to parse, GetNewXMLFile is expected to write
                        ' test_Db.XML under pfFolderPath, which is then loaded instead; that file
                        ' is deleted near the end of the run.
                        GetNewXMLFile(tallyOutput)
                        doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try


                    Dim xNode2 As XmlNodeList
                    ' The absolute path "/ENVELOPE" matches only the root element, so this loop
                    ' runs at most once.
                    xNode2 = doc.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim StkName As String = ""
                    Dim ItmName As String = ""
                    For Each xNode As XmlNode In xNode2
                        Dim StkCounter As Integer = 0
                        Dim xNode4 As XmlNodeList
                        ' DSPACCNAME holds the item names and DSPSTKINFO/DSPSTKCL holds the
                        ' closing figures, as parallel lists under the same ENVELOPE.
                        xNode4 = xNode.SelectNodes("DSPACCNAME")
                        For Each xNode5 As XmlNode In xNode4
                            ItmName = ""
                            Try
                                ' A missing DSPDISPNAME leaves the name empty but still produces a
                                ' row.
                                ItmName = xNode5.SelectSingleNode("DSPDISPNAME").InnerText
                            Catch ex As Exception
                            End Try
                            Dim ItemCounter As Int32 = 0
                            Try
                                Dim xNode7 As XmlNodeList
                                xNode7 = xNode.SelectNodes("DSPSTKINFO/DSPSTKCL")
                                For Each xNode10 As XmlNode In xNode7
                                    ' Pairs the Nth name with the Nth DSPSTKCL by scanning the
                                    ' whole list each time. With names A, B and closing nodes X,
                                    ' Y, A gets X (0 = 0) and B gets Y (1 = 1); extra closing
                                    ' nodes with no matching name are skipped.
                                    If StkCounter = ItemCounter Then
                                        Dim DSPCLQTY As String = Nothing
                                        Dim DSPCLRATE As String = Nothing
                                        Dim DSPCLAMTA As String = Nothing
                                        Try
                                            ' Each missing child leaves its value as Nothing
                                            ' instead of stopping the row.
                                            DSPCLQTY = xNode10.SelectSingleNode("DSPCLQTY").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            DSPCLRATE = xNode10.SelectSingleNode("DSPCLRATE").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            DSPCLAMTA = xNode10.SelectSingleNode("DSPCLAMTA").InnerText
                                        Catch ex As Exception
                                        End Try
                                        ' Both options set the same name, so the sheet name does
                                        ' not depend on which radio button is checked.
                                        If Rb_GroupWise.Checked = True Then
                                            GFName = "StockGroupSummary"
                                        End If
                                        If Rb_ItemWise.Checked = True Then
                                            GFName = "StockGroupSummary"
                                        End If
                                        Try
                                            ' The row is added before the cells are filled. If
                                            ' DSPCLQTY is Nothing, the Contains call throws and
                                            ' the row keeps its name, quantity and rate but no
                                            ' amount.
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ItmName
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DSPCLQTY
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DSPCLRATE
                                            ' The amount takes its sign from the quantity.
                                            ' Quantity "-5" with amount "100" gives "-100";
                                            ' quantity "5" with amount "-100" gives "100".
                                            If DSPCLQTY.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = "-" + DSPCLAMTA
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DSPCLAMTA.Replace("-", "")
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    ItemCounter = ItemCounter + 1
                                Next
                            Catch ex As Exception
                            End Try
                            StkCounter = StkCounter + 1
                        Next

                    Next
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End Try
            End If
            ' This counts the rows already in the grid as well as those just added, and when the
            ' grid is empty no sheet is created.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Worksheets.Add with the After argument inserts the new sheet right after the current
            ' sheet, and the new sheet becomes the active sheet that all later lines write to.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim GrName As String

            GrName = GFName
            Try
                ' If ListOfSheetNames fails, the sheet keeps Excel's default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(GrName)
            Catch ex As Exception
            End Try

            Try
                Call Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 gets the grid's header texts, so the pasted data must start on row 2.
            For i = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Copying without header text keeps the clipboard block to data rows only,
                ' matching the A2 start of the paste range.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim str As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)
                ' The range ends at row RowCount + 1 because row 1 holds headers, so 10 grid rows
                ' fill rows 2 to 11.
                .Range("A2:" + ConvertToLetter(DGV_Display.ColumnCount) + CStr(DGV_Display.RowCount + 1), misValue).Select()
                .Paste()
                ' Clearing the clipboard removes the copied grid text once the paste is done.
                Clipboard.Clear()
            End With
            ' releaseObject1 is given the worksheet reference taken at the start of this block
            ' once pasting is done.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Any column autofitted wider than 80 is capped at 80 and set to wrap, so long item
            ' names break over lines.
            For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
            Next
            Try
                ' Columns are deleted from right to left (H, G, F, E), so each deletion leaves the
                ' letters of the columns still to delete unchanged.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                ' After the deletions, C and D hold the third and fourth grid columns, rate and
                ' amount, and both get the built-in Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' The selection widens to whole columns B through F, right-aligning the numeric
                ' columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' This runs after the column alignment, so the header row is left-aligned even
                ' over the right-aligned columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' Removes the fallback file written when direct parsing failed, so the next run
                ' does not load a stale copy.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes before screen updating is switched back on in the next line.
            Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any error not handled above ends here with the application settings restored and the
            ' message shown.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub
End Class
