' Builds an auditors' report in the host Excel workbook: AuditorReport sends a fixed XML export
' request through Response_TallyRequest, parses the reply into a DataSet and fills the two-column
' grid Dgv_Display from it. The grid is then copied through the clipboard onto a new worksheet,
' which is formatted afterwards. When the reply will not parse as XML, GetNewXMLFile writes a
' filtered copy to a fixed file under pfFolderPath, and the document is reloaded from that file.
' RequestXML must be assigned before Response_TallyRequest is called, and the progress bar started
' at the top is ended on each exit path that follows.
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports System.Xml.XPath
Imports System.Xml
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Public Class Frm_AuditorReport
    ''' <summary>
    ''' Only the exact zero-padded strings "01" to "12" match; anything else, such as "7" or "13",
    ''' falls through and is returned unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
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
    ''' Replaces test_Db.XML with the reply minus every line containing a "&lt;UDF:" or "&lt;/UDF:"
    ''' tag; errors are swallowed, so a failure only shows when the caller reloads the file.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' vbCrLf is listed first so a CR-LF pair counts as one break and does not leave empty
            ' lines between records.
            Dim Lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lst As New List(Of String)(Lines)
            ' Walking backward lets RemoveAt shift only the entries already visited, so no line is
            ' skipped.
            For i As Integer = lst.Count - 1 To 0 Step -1
                If lst(i).Contains("<UDF:") Or lst(i).Contains("</UDF:") Then
                    lst.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML", lst)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Releases the COM reference and forces a collection; assigning Nothing clears only this ByVal
    ''' parameter, not the caller's variable.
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
    Public Sub AuditorReport()
        ' Cleared first so rows from an earlier run are not mixed into this report.
        Dgv_Display.Rows.Clear()
        Dim Result As String = Nothing
        RequestXML = Nothing
        Try
            STartProgressBar()
            ' Asks for the report named in ID, exported as XML with EXPLODEFLAG set to Yes.
            RequestXML = "<ENVELOPE>" + _
                                       "<HEADER>" + _
                                            "<VERSION>1</VERSION>" + _
                                            "<TALLYREQUEST>Export</TALLYREQUEST>" + _
                                            "<TYPE>Data</TYPE>" + _
                                            "<ID>TNetSA AudtitorsReport</ID>" + _
                                        "</HEADER>" + _
                                        "<BODY>" + _
                                             "<DESC>" + _
                                                  "<STATICVARIABLES>" + _
                                                         "<EXPLODEFLAG>Yes</EXPLODEFLAG>" + _
                                                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" + _
                                                     "</STATICVARIABLES>" + _
                                                 "</DESC>" + _
                                            "</BODY>" + _
                                      "</ENVELOPE>"
            Result = Nothing
            Result = Response_TallyRequest()
            Try
                ' If the reply is Nothing, Replace throws inside this inner Try, which leaves
                ' Result as Nothing for the check below.
                Result = Result.Replace("?", "")
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' In VB a String compared with Nothing is also equal to "", so an empty reply exits here
        ' too, without any message.
        If Result = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        Else
            Try
                Dim xmlDoc1 As XmlDocument = New XmlDocument()
                ' The in-memory parse is tried first; the filtered file is only the fallback.
                Try
                    xmlDoc1.Load(New StringReader(Result))
                Catch ex As Exception
                    Call GetNewXMLFile(Result)
                    xmlDoc1.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim ds As New DataSet
                ' The DataSet is read from whichever document loaded.
                ds.ReadXml(New XmlNodeReader(xmlDoc1))
                Dim dt As New DataTable
                ' Rows are paired by position: row i of Tables(0) fills column 0 and row i of
                ' Tables(1) fills column 1. For example, three rows in each table give three grid
                ' rows. If Tables(1) has fewer rows, the exception goes to the Catch below.
                dt = ds.Tables(0)

                For i As Integer = 0 To dt.Rows.Count - 1
                    ' GFName is only set when at least one row exists; it is read later to pick
                    ' the sheet name.
                    GlobalVariable1.GFName = "Auditor_Report"
                    Dgv_Display.Rows.Add()
                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i)(0)
                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i)(0)
                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
            ' An empty grid ends the run with a message and closes the form, so no sheet is
            ' created.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
            Else

                Try
                    ' A saved workbook has a path containing a backslash or forward slash, so it gets a new
                    ' workbook. An unsaved one is written into directly.
                    If (Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/")) = True Then
                        'if workbook already saved then only new file will open.  Workbooks.Add.name will get new file name and set as fname.. overwritten fname value of old file
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else
                        'do nothing
                    End If

                    ' The second argument of Worksheets.Add is After, so the new sheet goes right
                    ' after the current active sheet and becomes the active one.
                    Dim Ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim FName As String = GFName
                    Try
                        ' A name that ListOfSheetNames cannot supply, or that Excel rejects, is
                        ' ignored, and the sheet keeps its default name.
                        Dim shtName As String = ListOfSheetNames(FName)

                        Globals.ThisAddIn.Application.ActiveSheet.Name = shtName
                    Catch
                    End Try

                    ' Row 1 takes the grid's header texts, so the clipboard copy below excludes
                    ' headers.
                    For Each col As DataGridViewColumn In Dgv_Display.Columns
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col.Index + 1) = Dgv_Display.Columns(col.Index).HeaderText.ToString
                    Next

                    'Copy ColumnHeader
                    Dim AS_App As Object
                    AS_App = Globals.ThisAddIn.Application.ActiveSheet
                    Dim missing As Object = System.Reflection.Missing.Value
                    Dim pObj As Object = AS_App
                    pObj.Range("A1", missing).EntireRow.Font.Bold = True
                    ' Selecting all cells gives tab-separated text for every grid row in column
                    ' order, ready to paste as a block.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()

                    Dim pDataObject As DataObject = Dgv_Display.GetClipboardContent()

                    Dim sData As String = TryCast(pDataObject.GetData(DataFormats.UnicodeText), String)

                    Clipboard.SetText(sData, TextDataFormat.UnicodeText)
                    ' Target size matches the grid. For example, 2 columns and 5 rows give
                    ' "A2:B6", which starts under the header row.
                    pObj.Range("A2:" + ConvertToLetter(Dgv_Display.ColumnCount) + CStr(Dgv_Display.RowCount + 1), missing).Select()
                    pObj.Paste()
                    ' Cleared so the report text does not stay on the user's clipboard.
                    Clipboard.Clear()
                    pObj = Nothing
                    releaseObject1(AS_App)

                    ' A first autofit happens before the width cap below, so the cap is applied to
                    ' fitted widths.
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                    ' Each used column is selected in turn, and any autofit width above 80 is cut
                    ' to 80.
                    For i = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()

                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

                    Next


                    Try
                        ' Selecting B2:G2 and expanding to entire columns left-aligns columns B
                        ' through G; failures here are ignored.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Catch ex As Exception
                    End Try
                    Try
                        ' Wrapping column B lets values whose width was capped show in full by
                        ' growing the row height.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.WrapText = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    ' After this message, execution still reaches the two lines below, so the
                    ' progress bar is ended again.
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
