' Builds an annexure audit report: AuditorReport sends an XML export request through
' Response_TallyRequest, parses the reply into the Dgv_Display grid, then copies the grid into a
' new, formatted Excel worksheet. If the reply does not parse as XML, GetNewXMLFile writes a copy
' without the UDF-tag lines to a file under pfFolderPath, and that file is loaded instead.
' releaseObject1 releases a COM reference once the sheet has been filled. Progress-bar and
' screen-updating state is restored on each exit path after the request starts.
Imports System.IO
Imports System.Runtime.InteropServices.Marshal

Public Class Frm_AnnexureAudit
    ''' <summary>
    ''' Maps a zero-padded two-digit month string to its abbreviation, so "01" gives "Jan" and "12"
    ''' gives "Dec". Any other input, such as "1" without the zero, falls through to the final
    ''' Return and comes back unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Deletes any earlier copy of the fallback file and writes the reply without its UDF lines.
    ''' All errors are swallowed, so if nothing is written, the caller's Load of the file raises its
    ''' own error.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex1 As Exception
            End Try
            ' Split tries separators in array order at each position, so CRLF is consumed as one
            ' break rather than producing an empty line between CR and LF.
            Dim Strings() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim linesList As List(Of String) = New List(Of String)(Strings)
            ' Walking backward means RemoveAt only shifts lines that have already been checked;
            ' removing index 5 leaves indexes 0 to 4 still to visit.
            For index As Integer = (linesList.Count - 1) To 0 Step -1
                ' Whole lines holding an opening or closing UDF-prefixed tag are dropped. A UDF
                ' element on one line disappears entirely, while one spread over several lines
                ' keeps its inner lines.
                If ((linesList(index).Contains("<UDF:"))) Or ((linesList(index).Contains("</UDF:"))) Then
                    linesList.RemoveAt(index)
                End If
            Next
            IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", linesList)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' ReleaseComObject drops the runtime wrapper's hold on the Excel object. GC.Collect sits in
    ''' Finally, so it runs whether or not the release throws.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    Public Sub AuditorReport()
        Dgv_Display.Rows.Clear()
        Dim ResponsXML As String = Nothing
        ' RequestXML lives outside this method; it must hold the envelope before the argument-less
        ' Response_TallyRequest call.
        RequestXML = Nothing
        Try
            STartProgressBar()
            ' Requests an exploded data export of the report with this ID, in XML format.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>TNetSA AnnxAuditReport</ID></HEADER>" _
                & "<BODY><DESC><STATICVARIABLES>" _
            & "<EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></DESC></BODY></ENVELOPE>"
            ResponsXML = Nothing
            ResponsXML = Response_TallyRequest()
            Try
                ' Strips every "?" before parsing. On a Nothing reply, Replace throws, the inner
                ' Catch absorbs it, and the Nothing reaches the check below.
                ResponsXML = ResponsXML.Replace("?", "")
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' A failed request restores the progress bar and screen updating, then leaves before
            ' the grid is touched.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' VB string "=" treats Nothing and "" alike, so an empty reply also ends here quietly,
        ' with no message.
        If ResponsXML = Nothing = True Or (ResponsXML = Nothing) = True Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            Dim xdoc As System.Xml.XmlDocument
            Try
                xdoc = New System.Xml.XmlDocument
                Try
                    ' The direct parse is tried first; only on failure is the reply rewritten to
                    ' disk without UDF lines and reloaded from that file.
                    xdoc.Load(New StringReader(ResponsXML))
                Catch ex As Exception
                    GetNewXMLFile(ResponsXML)
                    xdoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim ds As DataSet
                ds = New DataSet
                ' DataSet infers its tables from the XML structure, and the code relies on at
                ' least two of them.
                ds.ReadXml(New StringReader(xdoc.OuterXml))
                Dim dt As DataTable
                dt = New DataTable
                dt = ds.Tables(0)
                ' Grid row i takes the first field of row i in table 0 and in table 1. Table 1
                ' therefore needs at least as many rows as table 0; otherwise the Catch below
                ' shows the error.
                For i = 0 To dt.Rows.Count - 1
                    ' GFName is the base for the new sheet's name further down.
                    GFName = "Annexure_Report"
                    Dgv_Display.Rows.Add()
                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i)(0)
                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i)(0)
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
            ' With no rows, the user is told and the form closes without creating a sheet.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
            Else
                Try
                    ' A FullName containing a path separator means the active workbook has been
                    ' saved, so a new workbook is added and becomes active. An unsaved workbook is
                    ' reused.
                    If (Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/")) = True Then
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else

                    End If
                    ' Before is the active sheet, so the new sheet is inserted ahead of it and
                    ' becomes the active sheet that every later call writes to.
                    Dim oWSNew1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                    Dim SheetString As String = GFName
                    Try
                        ' If naming fails, the error is ignored and the sheet keeps Excel's
                        ' default name.
                        Dim strw1 As String = ListOfSheetNames(SheetString)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = strw1
                    Catch ex As Exception
                    End Try
                    For c08 As Integer = 0 To Dgv_Display.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c08 + 1) = Dgv_Display.Columns(c08).HeaderText.ToString()
                    Next
                    Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With xlSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        ' Data moves through the clipboard as tab-separated Unicode text without
                        ' headers. It is pasted from A2 so row 1 keeps the headers; 10 grid rows
                        ' fill rows 2 to 11. The clipboard is cleared afterwards, replacing
                        ' whatever it held before.
                        Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_Display.SelectAll()
                        Dim clipText As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
                        .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & CStr(Dgv_Display.RowCount + 1), misValue).Select()
                        .Paste()
                        Clipboard.Clear()
                    End With
                    ' Later formatting reaches the sheet again through ActiveSheet, not through
                    ' this released wrapper.
                    releaseObject1(xlSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                    ' Freezing panes with row 2 selected locks row 1, keeping the headers visible
                    ' while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ' Autofit can make long text very wide, so each used column is capped at width
                    ' 80.
                    For j As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()

                    Next
                    Try
                        ' Columns B through G are forced to left alignment; any error here is
                        ' ignored, leaving the sheet as it is.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A formatting failure shows the message, and the cleanup lines after this
                    ' block still run.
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
