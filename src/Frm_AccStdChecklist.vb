' Fetches a checklist of accounting standards by sending a fixed XML export request, shows the
' result in Dgv_Display, and copies it into a new Excel worksheet that it then formats.
' AccStdChecklist drives the whole path: the request goes into the shared RequestXML field,
' Response_TallyRequest returns the reply text, and that text is parsed into a DataSet whose first
' two tables feed the grid. If the reply does not parse as XML, GetNewXMLFile writes a filtered
' copy to a fixed file, and the document is reloaded from that file. The grid is then pasted into
' the sheet through the clipboard, so the grid must be filled before the worksheet step runs.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Xml

Public Class Frm_AccStdChecklist
    ''' <summary>
    ''' Maps the two-digit strings "01" to "12" to three-letter month abbreviations. Any other
    ''' input, such as "1" or "13", falls through and is returned unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If (Num = "01") Then Return "Jan"

            If (Num = "02") Then Return "Feb"

            If (Num = "03") Then Return "Mar"

            If (Num = "04") Then Return "Apr"

            If (Num = "05") Then Return "May"

            If (Num = "06") Then Return "Jun"

            If (Num = "07") Then Return "Jul"

            If (Num = "08") Then Return "Aug"

            If (Num = "09") Then Return "Sep"

            If (Num = "10") Then Return "Oct"

            If (Num = "11") Then Return "Nov"

            If (Num = "12") Then Return "Dec"


        Catch ex As Exception

        End Try
        Return Num
    End Function


    ''' <summary>
    ''' Writes the reply to a fixed file under pfFolderPath, line by line, leaving out every line
    ''' that contains an opening or closing UDF tag. The whole line is dropped, including any other
    ''' markup on it. The caller loads that file next. All errors are swallowed, so a failure here
    ''' only shows up as a failed load in the caller.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String) 'To remove UDF chars in xml response
        Try
            Try
                ' The old file is deleted first, so if the write below fails the caller's load
                ' fails too, rather than reading data from an earlier run.
                If File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then  'checks the path if file is exists
                    File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' CRLF is listed before the single characters, so a CRLF pair splits as one break
            ' instead of leaving an empty line between CR and LF.
            Dim sArr = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None) 'convert string to list of strings each time new line is encountered 
            Dim list = New List(Of String)(sArr) 'converting array to list 
            For i = list.Count - 1 To 0 Step -1 'iterate over the list backwards
                If list(i).Contains("<UDF:") Or list(i).Contains("</UDF:") Then 'check if item is udf or not 
                    list.RemoveAt(i) 'remove item from list
                End If
            Next i
            File.WriteAllLines(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML", list)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Releases the COM reference and then forces a garbage collection in Finally, whether or not
    ''' the release succeeded. Setting obj to Nothing clears only this ByVal parameter, not the
    ''' caller's variable.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Clears the grid, requests and parses the data, fills the grid, and then exports it to Excel.
    ''' Every exit path ends the progress bar. Zero rows closes the form after a message.
    ''' </summary>
    Public Sub AccStdChecklist()
        Dgv_Display.Rows.Clear()

        Dim Response As String = Nothing
        RequestXML = Nothing
        Try
            STartProgressBar()

            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>TNetSA AccountingStdChecklist</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></DESC></BODY></ENVELOPE>"
            Response = Nothing
            Response = Response_TallyRequest()
            Try
                ' Strips every "?" from the reply before parsing, including any inside data
                ' values. A Nothing reply throws here, but the inner Catch ignores it.
                Response = Response.Replace("?", "")
            Catch ex As Exception
            End Try
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' In VB, comparing a String to Nothing is also true for an empty string, so both null and
        ' "" end here without any message.
        If Response = Nothing Or Response = vbNullString Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            Try
                Dim doc As XmlDocument = New XmlDocument
                Try
                    ' If the raw text does not parse, the UDF-filtered copy is written to disk and
                    ' loaded instead. An error from that second load reaches the outer Catch and
                    ' shows a warning.
                    doc.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim ds = New DataSet()
                ' The DataSet reads whichever document was loaded above.
                ds.ReadXml(New XmlNodeReader(doc))
                Dim dc As New DataTable
                dc = ds.Tables(0)
                Dim i As Integer
                ' The row count comes from table 0, but column 1 reads row i of table 1, so table
                ' 1 needs at least as many rows. For example, if table 0 has 3 rows, grid row 2
                ' pairs table 0 row 2 with table 1 row 2. A shorter table 1 throws into the Catch
                ' below.
                For i = 0 To dc.Rows.Count - 1
                    GFName = "AccStdChecklist"
                    Dgv_Display.Rows.Add()
                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i)(0) 'Sr.No
                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i)(0) 'Acounting Std.
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
            Else
                Try
                    ' Only a saved workbook has a backslash or forward slash in FullName. An unsaved one is written
                    ' into directly.
                    If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else

                    End If
                    ' Adds the new sheet after the currently active sheet, which also makes it
                    ' active. All later steps act on ActiveSheet.
                    Dim workSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                         Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim curSheet As String = GFName
                    Try
                        ' GFName is used as the key for the sheet name. If the lookup or rename
                        ' fails, Excel's default sheet name is kept.
                        Dim WsName As String = ListOfSheetNames(curSheet)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = WsName 'For Setting the WorkSheet Name
                    Catch
                    End Try

                    For j = 0 To Dgv_Display.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = Dgv_Display.Columns(j).HeaderText.ToString
                    Next j

                    Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With xlWorkSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        ' The grid is copied without headers because row 1 already holds them. The
                        ' paste range starts at A2 and ends at the converted column count and
                        ' RowCount+1; for example, 2 columns and 5 rows give "A2:B6". The user's
                        ' clipboard is replaced and then cleared.
                        Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_Display.SelectAll()
                        Dim TextToPaste As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(TextToPaste, TextDataFormat.UnicodeText)
                        .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), misValue).Select()
                        .Paste()
                        Clipboard.Clear()
                    End With
                    ' Later lines fetch ActiveSheet again rather than using xlWorkSheet, which is
                    ' released here.
                    releaseObject1(xlWorkSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' Selecting row 2 before FreezePanes keeps the header row fixed while
                    ' scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' After autofit, each used column is capped at a width of 80. Column B then
                    ' wraps its text within that width.
                    For b = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, b + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, b + 1).select
                    Next
                    Try
                        ' Left-aligns columns B through G. Any error is ignored, so a missing
                        ' column does not stop the export.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.WrapText = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If
        End If
    End Sub
End Class
