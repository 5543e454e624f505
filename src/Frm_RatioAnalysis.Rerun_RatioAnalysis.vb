' Runs a ratio analysis again by sending gReSecFld as the request, reading the XML reply from
' Response_TallyRequest, and loading it into DGV_Display as pairs of values. It then copies the
' grid into a new worksheet in the active workbook and formats that sheet. The reply is parsed
' twice. The first parse only looks for a LINEERROR that reports a missing company. The second
' parse, after more cleanup, fills the grid. Each step runs in its own Try block, so most failures
' are swallowed and the run carries on. Every exit path that ends normally calls EndProgressBar
' and restores Excel's ScreenUpdating.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions

Partial Public Class Frm_RatioAnalysis
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_RatioAnalysis()
        Try
            STartProgressBar()
            Dim ExportData As String
            ExportData = Nothing
            ' RequestXML is set before Response_TallyRequest is called, and ExportData is cleared
            ' first so that an earlier reply cannot be reused.
            RequestXML = Nothing
            Try
                RequestXML = gReSecFld

                ExportData = Nothing
                ExportData = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, the Replace calls throw, and the empty Catch blocks
                    ' let the flow reach the Nothing check below.
                    ExportData = ExportData.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                Try
                    ExportData = ExportData.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim xTally As XmlDocument = New XmlDocument()
                    Try
                        ' If parsing the text as it stands fails, GetNewXMLFile is given the raw
                        ' reply and the XML is loaded from a fixed file path instead. That file is
                        ' deleted near the end of the method.
                        xTally.Load(New StringReader(ExportData))
                    Catch ex As Exception
                        GetNewXMLFile(ExportData)
                        xTally.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try

                    Dim SelectNode As XmlNodeList = xTally.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA")
                    Dim LineError As String = ""

                    ' Only the last DATA node with a readable LINEERROR decides the result,
                    ' because LineError is overwritten on each pass. Nodes without that child are
                    ' skipped by the empty Catch.
                    For Each root As XmlNode In SelectNode
                        Try
                            LineError = root.SelectSingleNode("LINEERROR").InnerText
                        Catch ex As Exception
                        End Try

                    Next
                    ' A "Could not find Company" error closes the form and ends the run before any
                    ' worksheet is touched.
                    If LineError.Contains("Could not find Company") Then
                        EndProgressBar()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End If
                Catch ex As Exception

                End Try

                ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
                ' string, so an empty reply takes this exit as well.
                If ExportData = Nothing Then
                    EndProgressBar()

                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                Else

                End If
            Catch ex As Exception
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' This is the second guard on an empty reply, after HttpReplace has run again outside
            ' the connection block.
            If ExportData = Nothing Then
                EndProgressBar()

                Exit Sub
            Else

                Try
                    Dim real_data As String = ExportData

                    Dim ss As String
                    ' Removes encoded line breaks and quotes so that values stay on one line
                    ' in the grid. For example, "A&#13;&#10;B" becomes "AB".
                    Dim rr As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ss = rr.Replace(real_data, "")
                    ExportData = ss
                Catch ex As Exception

                End Try
                Try
                    ExportData = ExportData.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim xTally As XmlDocument = New XmlDocument()
                    Try
                        xTally.Load(New StringReader(ExportData))
                    Catch ex As Exception
                        GetNewXMLFile(ExportData)
                        xTally.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    Dim XSD_Nd As DataSet = New DataSet()
                    ' The DataSet is read from xTally. Each repeated
                    ' element in the reply becomes its own table.
                    XSD_Nd.ReadXml(New XmlNodeReader(xTally))

                    ' The grid is filled by index. Row i of the first table gives column 0, and
                    ' row i of the second table gives column 1. If the second table has fewer
                    ' rows, the index throws, and the Catch below shows the message and stops the
                    ' run.
                    Dim dtRowCount As New DataTable
                    dtRowCount = XSD_Nd.Tables(0)
                    For i = 0 To dtRowCount.Rows.Count - 1
                        DGV_Display.Rows.Add()
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = XSD_Nd.Tables(0).Rows(i).Item(0)
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = XSD_Nd.Tables(1).Rows(i).Item(0)
                    Next

                    ' GFName is the base name passed to ListOfSheetNames when the new sheet is
                    ' named.
                    GFName = "RatioAnalysis_Yearly"
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                ' An empty grid means nothing was parsed. The run stops here, before a worksheet
                ' is added.
                If Me.DGV_Display.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

                Dim xlWorkBook As Object

                ' The new sheet is added after the active sheet, and Excel makes it the active
                ' sheet. Every later ActiveSheet call writes to this new sheet.
                xlWorkBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim sheetname As String
                sheetname = GFName
                Try
                    Dim newsheetname = ListOfSheetNames(sheetname)
                    ' The sheet name is "Vch_" followed by whatever ListOfSheetNames returns. If
                    ' renaming fails, the sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & newsheetname
                Catch ex As Exception

                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 holds the grid's header texts. The data is pasted from row 2 down, so the
                ' copy below must leave out the headers.
                For c = 0 To Me.DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = Me.DGV_Display.Columns(c).HeaderText.ToString
                Next

                'to copy the formatted data from dgv to the datasheet 18/04/2018
                Dim select_all As Object = Globals.ThisAddIn.Application.ActiveSheet()
                With select_all
                    .Range("A1").EntireRow.Font.Bold = True
                End With
                Me.DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                Dim str As String
                Me.DGV_Display.SelectAll()
                ' The selected grid cells are read as tab-separated Unicode text and put on the
                ' system clipboard. One paste then fills the whole block, instead of writing each
                ' cell.
                str = TryCast(Me.DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)
                With select_all
                    ' The paste range runs from A2 to the column letter for ColumnCount, on row
                    ' RowCount + 1. With 10 grid rows, the range ends on row 11, because row 1
                    ' holds the headers.
                    .Range("A2" & ":" & ConvertToLetter(Me.DGV_Display.ColumnCount) & Me.DGV_Display.RowCount + 1).Select() 'GFExtractL5
                    .Paste()

                End With

                ' The clipboard is cleared after the paste, so the grid text is not left there for
                ' the user.
                Clipboard.Clear()
                releaseObject1(select_all)

                'up to heare 28/01/2022

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected before FreezePanes is set, so the frozen split falls below the
                ' header row and the header stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Each used column is widened to fit, then capped at 80 and set to wrap. For
                ' example, a column autofitted to width 120 becomes 80, and its long values wrap
                ' onto more lines.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
                Next

                Try
                    Globals.ThisAddIn.Application.ActiveSheet().Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' Columns C to E are right-aligned, while column A is left-aligned. Any
                    ' failure here only leaves the default alignment.
                    Globals.ThisAddIn.Application.ActiveSheet().Range("C2:E2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet().cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    ' The header row is centered again last, because the column-wide alignments
                    ' above would otherwise override its cells.
                    Globals.ThisAddIn.Application.ActiveSheet().Range("A1").Select()

                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet().cells(1, 1).select()
                Catch ex As Exception

                End Try
            End If
            EndProgressBar()

            Try
                ' The fallback XML file is removed whether or not it was used, so the next run
                ' cannot load stale data from it.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete((pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML"))
                End If
            Catch ex As Exception

            End Try

            Try
                ' HormoniseColName and HormoniseWorksheetName run after the progress bar has
                ' ended. Their errors are swallowed, so the sheet stays as it was built.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            ' Cell A1 is selected before the form closes, and ScreenUpdating and DisplayAlerts are
            ' turned back on.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Me.Close()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any error not caught by the inner blocks ends up here. The message is shown and the
            ' Excel display settings are restored, but the form is not closed.
            EndProgressBar()

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()

        End Try
    End Sub

End Class
