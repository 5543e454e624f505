' Pulls the receivable-interest export from an accounting server as XML, loads it into the
' DGV_Display grid, and copies the grid into a new Excel worksheet with header, alignment and
' width formatting. IntRec runs the whole flow in order: request, clean the text, parse into a
' DataSet, fill the grid, then paste and format the sheet. If the first XML parse fails,
' GetNewXMLFile writes a reduced copy of the response to a shared file path, which IntRec loads
' instead and deletes at the end. Progress bar, sheet naming and report name go through shared
' state on GlobalVariable1.
Imports System.Text.RegularExpressions
Public Class Frm_IntRec

    Private Sub Frm_IntRec_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load


    End Sub

    Public Sub IntRec()

        ' Screen redraw and Excel prompts stay off for the whole run; the Finally block restores
        ' both on every exit path, including the early Exit Sub branches.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Every early exit below calls EndProgressBar before leaving, so the bar opened here
            ' is always closed.
            GlobalVariable1.STartProgressBar()
            Dim requestData As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try

                ' Export request for the "Interest Receivable" report in XML format, shown bill by
                ' bill, with the report modified to set its explode and ledger-wise flags.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Interest Receivable</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><ShowByBill>Yes</ShowByBill></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Interest Receivable"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""Yes""</ADD><ADD> SET: IsLedgerWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                requestData = Nothing
                requestData = GlobalVariable1.Response_TallyRequest()
                Try
                    requestData = requestData.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' In VB, comparing a String to Nothing with = is true for both Nothing and an empty
            ' string, so an empty response also ends the run quietly.
            If requestData = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim inputStr As String = requestData
                Dim outputStr As String
                ' Strips encoded CR/LF entities and &quot; entities from the raw text before it is
                ' parsed.
                Dim re As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                outputStr = re.Replace(inputStr, "")
                requestData = outputStr
            Catch ex As Exception
            End Try
            Try
                Dim doc As Xml.XmlDocument = New Xml.XmlDocument()
                Try
                    doc.Load(New IO.StringReader(requestData))
                Catch ex As Exception
                    ' Fallback when the text is not well-formed XML: GetNewXMLFile writes the
                    ' response without its UDF lines to test_Db.XML. If that write fails, the Load
                    ' below throws and the outer Catch shows the warning.
                    GetNewXMLFile(requestData)
                    doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim DS As DataSet = New DataSet
                ' ReadXml infers tables from the element structure. The loop below takes column 0
                ' of tables 0 to 3 as grid columns 0 to 3, pairing them by row index j. If tables
                ' 1 to 3 have fewer rows than table 0, the indexing throws and the Catch below
                ' reports it.
                DS.ReadXml(New Xml.XmlNodeReader(doc))
                Dim dt As DataTable = New DataTable
                dt = DS.Tables(0)

                For j As Integer = 0 To dt.Rows.Count - 1
                    DGV_Display.Rows.Add()
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DS.Tables(0).Rows(j).Item(0)
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DS.Tables(1).Rows(j).Item(0)
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DS.Tables(2).Rows(j).Item(0)
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DS.Tables(3).Rows(j).Item(0)
                Next

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            ' GFName must be set before the sheet is created, because the sheet name is looked up
            ' from it.
            GlobalVariable1.GFName = "Tally_IntRec"

            If DGV_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim SheetName As String

            ' The new sheet is placed after the current active sheet and becomes the active sheet,
            ' so every later ActiveSheet call writes to it.
            Dim Sht As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            SheetName = GlobalVariable1.GFName
            Try
                ' If the lookup or the rename throws, the error is ignored and the sheet keeps
                ' Excel's default name.
                Dim svr As String = GlobalVariable1.ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = svr
            Catch ex As Exception
            End Try


            For col As Integer = 0 To DGV_Display.Columns.Count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (col + 1)) = DGV_Display.Columns(col).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim ShtR As Object = xlSheet
            ShtR.Range("A1", misValue).EntireRow.Font.Bold = True
            ' Row 1 already holds the headers written above, so the copy leaves out header text
            ' and the paste starts at A2.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            Dim clipText As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
            ' The target runs from A2 to the last column and row + 1. For example, with 4 columns
            ' and 10 rows, and if ConvertToLetter maps 4 to "D", the range is A2:D11.
            ShtR.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
            ShtR.Paste()
            Clipboard.Clear()
            ShtR = Nothing
            releaseObject1(xlSheet)
            ' Sets the tab colour by Excel palette index 33.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes keeps row 1, the header, fixed while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Dim i As Object
            ' Any column that autofit made wider than 80 is capped at 80 and set to wrap text, so
            ' long values show on several lines.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Columns C through E, taken whole, are right-aligned, while column A is set left
                ' just above. Any failure here is ignored and the sheet stays as it is.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try


            GlobalVariable1.EndProgressBar()

            'File Deletion
            Try
                ' Removes the fallback file written by GetNewXMLFile, if there was one, so it does
                ' not outlast this run.
                If (System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Me.Close()
            ' ScreenUpdating and DisplayAlerts are switched back on here after the sheet is built,
            ' and again in Finally on every exit.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' Maps a two-digit month string to its three-letter name. The match is exact, so "1" or "13"
    ''' fall through and are returned unchanged.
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

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If (System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' The response is split on every line-break form, so each XML line can be tested on
            ' its own.
            Dim split() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim strList = New List(Of String)(split)
            Dim texts As Integer = strList.Count - 1
            ' The loop walks backwards, so RemoveAt does not shift the lines that have not been
            ' checked yet. Any line that opens or closes a UDF element is dropped whole.
            For i As Integer = texts To 0 Step -1
                If strList(i).Contains("<UDF:") Or strList(i).Contains("</UDF:") Then
                    strList.RemoveAt(i)
                End If
            Next

            ' Writes the remaining lines to the fixed path that IntRec then loads. Any failure is
            ' swallowed here and shows up as a load error in IntRec.
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", strList)
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Releases the COM reference to the worksheet. GC.Collect is in the Finally block, so it runs
    ''' whether or not the release throws.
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

End Class
