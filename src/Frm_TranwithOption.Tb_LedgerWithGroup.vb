' Fetches ledger data from an accounting server, loads it into the DGV_Display grid, then exports
' the grid to a new Excel worksheet and formats it. Tb_LedgerWithGroup runs the whole path in
' order: clean the XML response, read parallel lists of names, parents, primary groups, balances,
' amounts and percentages, fill one grid row per ledger name, paste the grid through the
' clipboard, style the sheet, and delete any column pairs the user left unticked. The grid is the
' only hand-off between parsing and export, so it must be filled before the sheet is built. A
' temporary XML file may be written when the response cannot be loaded directly, and it is deleted
' near the end.
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml
Imports System.Web
Imports System.IO
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json


Partial Public Class Frm_TranwithOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills DGV_Display and builds the worksheet in one pass; each early exit turns the progress
    ''' bar off, and most also turn Excel screen updating back on.
    ''' </summary>
    Public Sub Tb_LedgerWithGroup()
        Try
            STartProgressBar()
            Dim xmlString As String = Nothing
            ' RequestXML is cleared and then set from gReSecFld before the response is requested,
            ' so an earlier request's value is not left in place.
            RequestXML = Nothing
            Try
                Try
                    RequestXML = gReSecFld
                Catch ex As Exception
                End Try
                xmlString = Nothing
                ' Only an exception from this call can reach the outer Catch below; the other
                ' steps in this block swallow their own errors.
                xmlString = Response_TallyRequest()
                Try
                    ' If the response is Nothing, Replace throws, the error is ignored, and
                    ' xmlString stays Nothing; the Nothing check further down then ends the
                    ' method.
                    xmlString = xmlString.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any failure to get a response shows a connection message and stops before the
                ' grid or the workbook is touched.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection:" & " " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            'For Response Replace Character for Alteration
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Try
                Dim entries As String = xmlString
                Dim regex As New Regex("<ENVELOPE>", RegexOptions.Compiled)
                ' Each literal "<ENVELOPE>" tag gets an empty PRIMARYGROUP and PARENT inserted as
                ' its first children. This shifts the response's own PARENT and PRIMARYGROUP
                ' entries to index 1 onward, which is why the grid fill reads those lists at
                ' intGrid + 1.
                Dim output As String = regex.Replace(entries, "<ENVELOPE><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT>")

                xmlString = output
            Catch ex As Exception

            End Try

            ' In VB, comparing a String with Nothing is also true for an empty string, so an empty
            ' response stops here as well.
            If xmlString = Nothing Then
                EndProgressBar()
                Exit Sub
            End If


            Try
                Dim entries As String = xmlString
                ' Encoded line breaks and &quot; entities are removed before loading, so names
                ' reach the grid without line breaks or quote marks.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim output As String = regex.Replace(entries, "")

                xmlString = output
            Catch ex As Exception

            End Try

            Try
                ' ChrW(5) is a control character that XML 1.0 does not allow, so XmlDocument.Load
                ' would reject the text; it is replaced with a space first.
                xmlString = xmlString.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim XmlDoc As New System.Xml.XmlDocument
                Try

                    ' Loads straight from the cleaned string; if parsing fails, the text is passed
                    ' to GetNewXMLFile and the document is then read from the fixed file path
                    ' below.
                    XmlDoc.Load(New StringReader(xmlString))
                Catch ex As Exception
                    GetNewXMLFile(xmlString)

                    ' This is the same path that is deleted after the export, so the file exists
                    ' only while this method runs.
                    XmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                ' The nine lists are parallel: item n of each list is meant to belong to the nth
                ' ledger name. A list that is shorter than the names list leaves blank cells,
                ' because each cell write catches its own out-of-range error.
                Dim DSPACCNAMEList As New ArrayList 'For check
                Dim DSPACCNAMEVal As String = Nothing
                Dim PARENTList As New ArrayList 'For check
                Dim PARENTVal As String = Nothing
                Dim PRIMARYGROUPList As New ArrayList 'For check
                Dim PRIMARYGROUPVal As String = Nothing
                Dim OpBalList As New ArrayList 'For check
                Dim OpBalVal As String = Nothing
                Dim DRList As New ArrayList 'For check
                Dim DRVal As String = Nothing
                Dim CRList As New ArrayList 'For check
                Dim CRVal As String = Nothing
                Dim DRPERList As New ArrayList 'For check
                Dim DRPERVal As String = Nothing
                Dim CRPERList As New ArrayList 'For check
                Dim CRPERVal As String = Nothing
                Dim ClBalList As New ArrayList 'For check
                Dim ClBalVal As String = Nothing

                ' The absolute path "/ENVELOPE" can match only the document's single root element,
                ' so the outer loop runs at most once.
                Dim RowsFirst As XmlNodeList = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each RowFirst As XmlNode In RowsFirst
                    ' The number of DSPDISPNAME nodes found here sets how many grid rows are
                    ' created later.
                    Dim Rows As XmlNodeList = RowFirst.SelectNodes("DSPACCNAME/DSPDISPNAME")
                    For Each Row As XmlNode In Rows
                        Try
                            DSPACCNAMEVal = Row.InnerText
                            DSPACCNAMEList.Add(DSPACCNAMEVal)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim OpBalCnt As Integer = 0
                    Dim ClBalCOnt As Integer = 0
                    ' Index 0 of this list is the empty PARENT inserted above, and the response's
                    ' parent values follow from index 1.
                    Dim ParentRow As XmlNodeList = RowFirst.SelectNodes("PARENT")
                    For Each Row As XmlNode In ParentRow
                        Try
                            PARENTVal = Row.InnerText
                            PARENTList.Add(PARENTVal)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim PrimaryGroupRow As XmlNodeList = RowFirst.SelectNodes("PRIMARYGROUP")
                    For Each Row As XmlNode In PrimaryGroupRow
                        Try
                            PRIMARYGROUPVal = Row.InnerText
                            PRIMARYGROUPList.Add(PRIMARYGROUPVal)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Opening balances keep their sign at this point, because the sign decides
                    ' which grid column they go to.
                    Dim OpBalRows As XmlNodeList = RowFirst.SelectNodes("DSPACCINFO/DSPOPAMT/DSPOPAMTA")
                    For Each Row As XmlNode In OpBalRows
                        Try
                            OpBalVal = Row.InnerText
                            OpBalList.Add(OpBalVal)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DRFirst As XmlNodeList = RowFirst.SelectNodes("DSPACCINFO/DSPDRAMT/DSPDRAMTA")
                    For Each Row As XmlNode In DRFirst
                        Try
                            DRVal = Row.InnerText
                            ' The minus sign is removed from debit amounts, and from credit
                            ' amounts below, so those columns always show unsigned figures.
                            DRVal = DRVal.Replace("-", "")
                            DRList.Add(DRVal)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Debit and credit percentages share the tag name DSPPERC and are told apart
                    ' only by their parent element, DSPDRAMT or DSPCRAMT.
                    Dim DRPERRows As XmlNodeList = RowFirst.SelectNodes("DSPACCINFO/DSPDRAMT/DSPPERC")
                    For Each Row As XmlNode In DRPERRows
                        Try
                            DRPERVal = Row.InnerText
                            DRPERList.Add(DRPERVal)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim CRRows As XmlNodeList = RowFirst.SelectNodes("DSPACCINFO/DSPCRAMT/DSPCRAMTA")
                    For Each Row As XmlNode In CRRows
                        Try
                            CRVal = Row.InnerText

                            CRVal = CRVal.Replace("-", "")
                            CRList.Add(CRVal)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim CRPercentRows As XmlNodeList = RowFirst.SelectNodes("DSPACCINFO/DSPCRAMT/DSPPERC")
                    For Each Row As XmlNode In CRPercentRows
                        Try
                            CRPERVal = Row.InnerText
                            CRPERList.Add(CRPERVal)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ClBalRows As XmlNodeList = RowFirst.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each Row As XmlNode In ClBalRows
                        Try
                            ClBalVal = Row.InnerText
                            ClBalList.Add(ClBalVal)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Builds one grid row per ledger name by reading every list at the same
                    ' position, except Parent and Primary Group, which are read one position
                    ' later.
                    For intGrid = 0 To Rows.Count - 1

                        ' Each value is written to the row just added, found as RowCount - 1.
                        DGV_Display.Rows.Add()
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DSPACCNAMEList.Item(intGrid)
                        Catch ex As Exception

                        End Try
                        Try
                            ' For example, for the first ledger (intGrid 0) this reads
                            ' PARENTList(1), which is the first parent in the response and not the
                            ' empty one that was inserted.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = PARENTList.Item(intGrid + 1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = PRIMARYGROUPList.Item(intGrid + 1)
                        Catch ex As Exception

                        End Try
                        Try
                            ' The sign picks the column. "-500.00" goes to cell 3 as "500.00", and
                            ' "750.00" goes to cell 4 unchanged. If the index is missing, the
                            ' exception is caught and both cells stay empty.
                            If OpBalList.Item(intGrid).Contains("-") Then
                                Dim OpBal As String = Nothing
                                OpBal = CStr(OpBalList.Item(intGrid))
                                OpBal = OpBal.Replace("-", "")
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = OpBal
                            Else
                                ' Positive opening balances land here, in cell 4, which the
                                ' clean-up loop after the parse later reduces to digits and dots.
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = OpBalList.Item(intGrid)
                            End If

                        Catch ex As Exception

                        End Try
                        Try
                            ' Grid cells 3 to 10 become sheet columns D to K. That mapping is what
                            ' the Comma and percentage formats further down depend on.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = DRList.Item(intGrid)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = DRPERList.Item(intGrid)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = CRList.Item(intGrid)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = CRPERList.Item(intGrid)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Closing balance follows the same sign rule as the opening balance:
                            ' negative values go unsigned to cell 9, and all others go to cell 10.
                            If ClBalList.Item(intGrid).Contains("-") Then
                                Dim ClBal As String = Nothing
                                ClBal = CStr(ClBalList.Item(intGrid))
                                ClBal = ClBal.Replace("-", "")
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = ClBal
                            Else
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ClBalList.Item(intGrid)

                            End If

                        Catch ex As Exception

                        End Try

                    Next
                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Header
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Reduces cells 4 and 5 (positive opening balance and debit amount) to digits and
                ' dots only, so Excel can read them as numbers. For example, "1,234.50 Dr" becomes
                ' "1234.50".
                For intRowCount As Integer = 0 To DGV_Display.Rows.Count - 1
                    If DGV_Display.Rows(intRowCount).Cells(4).Value IsNot Nothing Then
                        DGV_Display.Rows(intRowCount).Cells(4).Value = DGV_Display.Rows(intRowCount).Cells(4).Value.ToString.Replace("-", "")

                        Dim ClBal As String = CStr(DGV_Display.Rows(intRowCount).Cells(4).Value)
                        Dim CellValue As String
                        If ClBal <> Nothing Then
                            CellValue = ClBal
                            ' The loop walks a copy (CellValue) while removing characters from
                            ' ClBal, so removals do not disturb the iteration. Each Replace
                            ' removes every copy of that character at once.
                            For Each ch As Char In CellValue
                                Select Case ch
                                    Case "0" To "9", "."

                                    Case Else
                                        ClBal = ClBal.Replace(CStr(ch), String.Empty)
                                End Select
                            Next

                        End If
                        DGV_Display.Rows(intRowCount).Cells(4).Value = ClBal

                    End If

                    If DGV_Display.Rows(intRowCount).Cells(5).Value IsNot Nothing Then
                        Dim ClBal As String = CStr(DGV_Display.Rows(intRowCount).Cells(5).Value)
                        Dim CellValue As String
                        If ClBal <> Nothing Then
                            CellValue = ClBal
                            For Each ch As Char In CellValue
                                Select Case ch
                                    Case "0" To "9", "."

                                    Case Else
                                        ClBal = ClBal.Replace(CStr(ch), String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(intRowCount).Cells(5).Value = ClBal
                    End If
                Next

            Catch ex As Exception

            End Try

            ' This right-alignment affects only the on-screen grid; the worksheet's alignment is
            ' set separately below.
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            GFName = "Trans_Ledger"

            ' If no ledger names were found, the grid is empty, and the method stops here before
            ' any worksheet is added.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Dim GWS As Object
            ' The second argument of Worksheets.Add is After, so the new sheet goes right after
            ' the current active sheet and becomes active. Everything below works on ActiveSheet
            ' because of this.
            GWS = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheetName As String = GFName
            Try
                ' If getting or applying the name fails, the error is ignored and the sheet keeps
                ' Excel's default name.
                Dim ListOfSheetName As String = ListOfSheetNames(sheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetName
            Catch
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            'Fil Headdings
            For intCol = 0 To (DGV_Display.Columns.Count - 1) Step 1
                ' Headers are written one cell at a time into row 1, and the pasted data starts on
                ' row 2 under them.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, intCol + 1) = DGV_Display.Columns(intCol).HeaderText.ToString
            Next
            Dim WS As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With WS
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Excluding header text means the clipboard holds data rows only, since the
                ' headers are already in row 1.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                ' GetClipboardContent returns the selected cells as tab-separated text. Its
                ' Unicode text is put back on the system clipboard so that the worksheet Paste
                ' picks it up.
                Dim Clipdata1 As DataObject = DGV_Display.GetClipboardContent

                Dim myResult As String = TryCast(Clipdata1.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(myResult, TextDataFormat.UnicodeText)
                ' The target runs from A2 down to row RowCount + 1; for example, 20 grid rows fill
                ' rows 2 to 21.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                ' The clipboard is cleared after pasting, so whatever the user had copied before
                ' is gone after the export.
                Clipboard.Clear()
            End With
            releaseObject1(WS)

            'Tab Color
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            'Autofit
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            'Vertical Align
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            'Horozontal Align
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            'Horizantal Align-Coulmn "A" align to left
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            'Freeze the Rows
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, freezing panes keeps header row 1 visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select ' 1st cell select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap text. A
            ' column that autofits to 120 becomes 80 wide and wraps onto more lines.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

            Next
            ' Comma style goes on the amount columns D, E, F, H, J and K, which hold grid cells 3,
            ' 4, 5, 7, 9 and 10.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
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
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("K:K").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select ' 1st cell select

            Try
                ' Right-aligns columns 4 to 11 (D to K), overriding the used-range left alignment
                ' set earlier. A failure part-way leaves the remaining columns left-aligned.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 9).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 10).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 11).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
            ' An unticked option deletes its column pair by matching the exact header text in row
            ' 1, so these names must match the grid's header text.
            If Chk_ShowOpBal.Checked = True Then
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' Scanning from column 50 down to 1 means a deletion shifts only columns that
                    ' were already checked. Only the first 50 columns are examined.
                    For colcount As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Op_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Op_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            ' Closing-balance columns are removed when this option is unticked, using the same
            ' right-to-left header scan.
            If Chk_ShowClBal.Checked = True Then
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For colcount As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Cls_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Cls_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            ' The transaction debit and credit columns are removed when this option is unticked.
            If Chk_ShowTrans.Checked = True Then
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For colcount As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Trans_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Trans_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            ' The two percentage columns are removed when this option is unticked.
            If Chk_Percentage.Checked = True Then
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For colcount As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Trans_Dr_Perc" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Trans_Cr_Perc" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            ' Only the Parent column is removed when this option is unticked. Screen updating,
            ' switched off in these blocks, is turned back on at the end of the method.
            If Chk_Parent.Checked = True Then
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For colcount As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            ' The Primary_Group column is removed when this option is unticked; it is the last
            ' optional deletion before the temporary file is removed.
            If Chk_PriGroup.Checked = True Then
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For colcount As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount).Value = "Primary_Group" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colcount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            Globals.ThisAddIn.Application.Cells(1, 1).select
            EndProgressBar()
            Try
                ' Removes the temporary XML file that the fallback load may have created. If
                ' deletion fails, the error is ignored and the file stays.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' These run after every column deletion, so they act on the final set of columns and
            ' the final sheet name; any failure is ignored.
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select ' 1st cell select
            ' Closing the form does not end this method, so the alert and screen-updating settings
            ' below still run.
            Me.Close()

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Any other failure restores DisplayAlerts and ScreenUpdating before showing the
            ' message, so Excel is not left in that state.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) 'Header
            EndProgressBar()
        End Try

    End Sub


End Class
