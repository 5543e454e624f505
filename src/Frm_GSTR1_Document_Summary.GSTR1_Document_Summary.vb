' Fetches a document-summary response through the shared GlobalVariable1 request helpers, turns
' its XML into rows of DGV_Display, and exports those rows to a new, formatted worksheet in the
' active workbook. Control runs in one pass: check the date range, send the request held in
' GlobalVariable1.RequestXML, strip unwanted characters, parse the XML, fill the grid, then copy
' the grid into Excel through the clipboard. If the text does not parse, the code instead loads a
' file at a fixed path under pfFolderPath, and that same file is deleted after the export. Excel
' screen updating and alerts are off for the whole run, and each exit path turns them back on and
' ends the progress bar.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml
Imports WINCER_Tab

Imports WINCER_GRD.WINCER_GRD
Partial Public Class Frm_GSTR1_Document_Summary
    Inherits Form

    ''' <summary>
    ''' Runs the whole fetch, parse and export sequence. The form closes itself only after a
    ''' successful export, so on any early exit it stays open for the user to change inputs and try
    ''' again.
    ''' </summary>
    Public Sub GSTR1_Document_Summary()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            GlobalVariable1.STartProgressBar()

            ' Only the date parts are compared, so a start date equal to the end date passes,
            ' whatever the times are.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim XMLResponse As String = Nothing

            GlobalVariable1.RequestXML = Nothing

            Try
                Try
                    ' The request text comes from gReSecFld. A failure here is swallowed, which
                    ' leaves RequestXML as Nothing.
                    GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                Catch ex As Exception

                End Try
                XMLResponse = Nothing

                ' An exception from the request call is caught by the outer handler below and
                ' reported as a connection error.
                XMLResponse = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every question mark, so "A?B" becomes "AB". If the response is
                    ' Nothing, the resulting exception is swallowed and the value stays Nothing,
                    ' which the check below then catches.
                    XMLResponse = XMLResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB a String compared with Nothing is also True for "", so an empty response also
            ' ends the run, silently and with no message.
            If XMLResponse = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            '----------- Processing Buffer String -------------
            Try
                Dim inputString As String = XMLResponse
                ' Encoded CR/LF pairs, lone CR or LF, and quote entities are removed outright, not
                ' replaced with spaces. For example, "A&#13;&#10;B" becomes "AB", and quotes
                ' inside values disappear.
                Dim regexS As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim outputS As String

                outputS = regexS.Replace(inputString, "")

                XMLResponse = outputS

            Catch ex As Exception
            End Try
            '------------End of Buffer Process-----------------

            Try

                Dim doc As XmlDocument = New XmlDocument()
                Try
                    ' The text is parsed directly first. The fallback below reads from disk only
                    ' when that parse throws.
                    doc.Load(New StringReader(XMLResponse))
                Catch ex As Exception
                    GetNewXMLFile(XMLResponse)
                    ' The fallback reads the file at this fixed path. It is the same path deleted
                    ' near the end of the method, after the sheet is built.
                    doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' This absolute path matches the document root only when the root is named
                ' ENVELOPE, so the loop runs at most once.
                Dim xnList As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each xn As XmlNode In xnList

                    ' Each of the six lists below collects one child element type, in document
                    ' order. Rows are later built by pairing the nth entry of every list.
                    Dim gstr1particulars As XmlNodeList = xn.SelectNodes("GSTTRGLVCHPARTICULARS")
                    Dim gstr1particulars_str As String = Nothing
                    Dim gstr1particulars_str_al As New ArrayList
                    For Each x1 As XmlNode In gstr1particulars
                        Try
                            gstr1particulars_str = x1.InnerText
                            gstr1particulars_str_al.Add(gstr1particulars_str)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim srnoform As XmlNodeList = xn.SelectNodes("GSTSRNOFROM")
                    Dim srnoform_str As String = Nothing
                    Dim srnoFrom_str_al As New ArrayList
                    For Each x2 As XmlNode In srnoform
                        Try
                            srnoform_str = x2.InnerText
                            srnoFrom_str_al.Add(srnoform_str)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim srnoto As XmlNodeList = xn.SelectNodes("GSTSRNOTO")
                    Dim srnoto_str As String = Nothing
                    Dim srnoto_str_al As New ArrayList
                    For Each x3 As XmlNode In srnoto
                        Try
                            srnoto_str = x3.InnerText
                            srnoto_str_al.Add(srnoto_str)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim gststotalnumber As XmlNodeList = xn.SelectNodes("GSTTOTALNUMBER")
                    Dim gststotalnumber_str As String = Nothing
                    Dim gststotalnumber_str_al As New ArrayList
                    For Each x4 As XmlNode In gststotalnumber
                        Try
                            gststotalnumber_str = x4.InnerText
                            gststotalnumber_str_al.Add(gststotalnumber_str)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim gstcancelednumber As XmlNodeList = xn.SelectNodes("GSTCANCELEDNUMBER")
                    Dim gstcancelednumber_str As String = Nothing
                    Dim gstcancelednumber_str_al As New ArrayList
                    For Each x5 As XmlNode In gstcancelednumber
                        Try
                            gstcancelednumber_str = x5.InnerText
                            gstcancelednumber_str_al.Add(gstcancelednumber_str)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim gstofdocnumber As XmlNodeList = xn.SelectNodes("GSTNATUREOFDOCNUMBER")
                    Dim gstofdocnumber_str As String = Nothing
                    Dim gstofdocnumber_str_al As New ArrayList
                    For Each x6 As XmlNode In gstofdocnumber
                        Try
                            gstofdocnumber_str = x6.InnerText
                            gstofdocnumber_str_al.Add(gstofdocnumber_str)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The number of rows is set by the count of GSTTRGLVCHPARTICULARS elements
                    ' alone. Rows are appended after any rows already in the grid. Entries that
                    ' other lists hold beyond that count are dropped.
                    For y As Integer = 0 To gstr1particulars.Count - 1
                        DGV_Display.Rows.Add()
                        Try
                            ' Indexing past the end of a shorter list throws, and the throw is
                            ' swallowed, so that cell stays empty. For example, with 3 particulars
                            ' but 2 GSTSRNOFROM entries, row 3 has a blank column 1.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = gstr1particulars_str_al(y)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = srnoFrom_str_al(y)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = srnoto_str_al(y)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = gststotalnumber_str_al(y)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = gstcancelednumber_str_al(y)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = gstofdocnumber_str_al(y)
                        Catch ex As Exception

                        End Try

                    Next

                Next

                ' This key selects the target sheet name from ListOfSheetNames when the worksheet
                ' is renamed below.
                GlobalVariable1.GFName = "GSTR1_Doc_Summary"

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Dim ReportName As String = Nothing

            ' The check runs after the parse, so an envelope with no particulars, or with no
            ' ENVELOPE root, ends here with a message.
            If DGV_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            ' Worksheets.Add takes Before, After, Count and Type. Passing the active sheet as
            ' After inserts the new sheet right behind it. Excel makes the new sheet active, and
            ' every later ActiveSheet call relies on that.
            Dim xlApp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)

            Dim xlsheetToRenameName As String = GlobalVariable1.GFName
            Try
                ' If the rename fails, for example because a sheet already has that name, the
                ' catch retries with the current millisecond appended, so "X" at 457 ms becomes
                ' "X457". If the lookup itself throws, the retry throws too, and the outer handler
                ' reports the error.
                Dim RenameName As String = GlobalVariable1.ListOfSheetNames(xlsheetToRenameName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = RenameName

            Catch ex As Exception

                Dim RenameName As String = GlobalVariable1.ListOfSheetNames(xlsheetToRenameName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = RenameName & (Now.Millisecond)
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            'add column name in sheet
            For i As Integer = 0 To DGV_Display.Columns.Count - 1
                ' Headers go into row 1, and Excel's cells are 1-based, so grid column i maps to
                ' sheet column i + 1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                Dim data As String
                ' The grid is copied as Unicode tab-separated text without headers and pasted
                ' below the header row. This replaces whatever the user had on the clipboard, and
                ' the clipboard is cleared afterward.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                data = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(data, TextDataFormat.UnicodeText)

                ' The target range runs from A2 to the column letter for ColumnCount at row
                ' RowCount + 1. With 10 grid rows it ends on row 11, because row 1 holds the
                ' headers.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            releaseObject1(xlWorkSheet)

            'coding to display sheet name in different color
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.Usedrange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.Usedrange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Any column whose autofit width exceeds 80 is capped at 80 and set to wrap text, so
            ' long text grows the row height instead of the column width.
            For c As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).select()
            Next

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' Column A, the particulars, is left-aligned across the whole column, header
                ' included. The header row is re-centred further down.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Columns B through F, the remaining five grid columns, are right-aligned. The
                ' header row is re-centred right after.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' This runs last among the alignment steps so the header row ends up centred over
                ' the column-wide settings above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            GlobalVariable1.EndProgressBar()

            Try
                ' The fallback file is removed whether or not this run created it. Failures here
                ' are ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                ' These calls run on the finished active sheet, after the rename and the data
                ' paste.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes before screen updating is restored, so the user sees the new sheet
            ' only once both settings are back on.
            Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            ' The catch handles any error not handled by an inner block, such as a failed sheet
            ' rename or a paste failure, and restores the Excel settings.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try

        ' These run only after normal completion or the outer catch. Each early Exit Sub restores
        ' the settings itself before returning.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
