' Asks an external service for a standard audit checklist as XML, shows it in the Dgv_Display
' grid, and then copies the grid into a new, formatted Excel worksheet. StdAuditing drives the
' whole path: it builds RequestXML, calls Response_TallyRequest, loads the reply into an
' XmlDocument and then a DataSet, fills the grid, and pastes the grid into the sheet through the
' clipboard. GetNewXMLFile is used only when the raw reply does not parse, and releaseObject1
' releases the worksheet reference. Every exit path calls EndProgressBar, and most of them also
' turn Excel screen updating back on.
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Public Class Frm_StdAuditing
    ''' <summary>
    ''' Matches exact two-digit strings "01" to "12" to three-letter month abbreviations. Any other
    ''' input, such as "1" or " 01", is returned unchanged, and Nothing compares equal to an empty
    ''' string, so it also comes back as is.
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
    ''' Writes a cleaned copy of the reply to test_Db.XML and drops every line that holds a UDF open
    ''' or close tag. Each such line is dropped whole, so any other text on that line is lost too.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf is listed first so a CR LF pair matches as one separator. With vbCr tried
            ' first, each pair would leave an extra empty line.
            Dim splitResult() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As New List(Of String)(splitResult)
            ' The loop walks backwards so that RemoveAt only shifts lines that have already been
            ' checked.
            For c As Integer = list.Count - 1 To 0 Step -1
                If list(c).Contains("<UDF:") Or list(c).Contains("</UDF:") Then
                    list.RemoveAt(c)
                End If
            Next

            ' Write errors are swallowed here. The caller then loads the file anyway, so a missing
            ' or still invalid file fails there and is reported by that caller's handler.
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML", list)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The Finally block runs GC.Collect whether or not ReleaseComObject succeeds. A release
    ''' failure is ignored.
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
    Public Sub StdAuditing()
        Dgv_Display.Rows.Clear()
        Dim Response As String = Nothing
        ' RequestXML is cleared here and rebuilt below, before Response_TallyRequest is called.
        RequestXML = Nothing

        Try
            Call STartProgressBar()
            RequestXML = "" & _
            "<ENVELOPE>" & _
              "<HEADER>" & _
                "<VERSION>1</VERSION>" & _
                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                "<TYPE>Data</TYPE>" & _
                "<ID>TNetSA AuditAndAssuranceStdChecklist</ID>" & _
              "</HEADER>" & _
                "<BODY>" & _
                "<DESC>" & _
                "<STATICVARIABLES>" & _
                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                "</STATICVARIABLES>" & _
                "</DESC>" & _
                "</BODY>" & _
            "</ENVELOPE>"

            Response = Nothing
            Response = Response_TallyRequest()
            Try
                ' Every "?" character is removed from the reply. If Response is Nothing, Replace
                ' throws, the error is ignored, and the empty check below ends the method.
                Response = Response.Replace("?", "")
            Catch ex As Exception

            End Try

        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' In Visual Basic, a string compared with Nothing is equal for both Nothing and "", so an
        ' empty reply also exits without any message.
        If (Response = Nothing) Or (Response = Nothing) Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If


        Try
            Dim doc As New XmlDocument()
            Try
                doc.Load(New System.IO.StringReader(Response))
            Catch eq As Exception
                ' The reply is parsed directly when possible. Otherwise the cleaned file is
                ' written and loaded instead.
                Call GetNewXMLFile(Response)
                doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
            End Try

            ' ReadXml infers its tables from the XML shape. Row L of the grid pairs the first
            ' column of table 0 with the first column of table 1. If table 1 has fewer rows,
            ' indexing fails and the handler below shows the error as a warning.
            Dim ds As New Data.DataSet
            ds.ReadXml(New XmlNodeReader(doc))
            Dim dt As New DataTable
            dt = ds.Tables(0)
            For L = 0 To dt.Rows.Count - 1
                ' GFName is set only while rows are added, and it later serves as the key for the
                ' sheet name.
                GFName = "StdAuditing"
                Dgv_Display.Rows.Add()
                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(L).Item(0)
                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(L).Item(0)
            Next
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try


        ' When there are no rows, the form closes and no workbook is touched.
        If Dgv_Display.RowCount = 0 Then
            EndProgressBar()
            MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
            Exit Sub
        End If

        Try
            ' Only a workbook saved to disk has a backslash or forward slash in FullName, so a saved workbook is
            ' never changed and an unsaved one is reused.
            If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                Globals.ThisAddIn.Application.Workbooks.Add()
            Else

            End If
            Dim xlNewSheet As Object
            ' Worksheets.Add places the new sheet after the active one and makes it active, so
            ' every later ActiveSheet call refers to this sheet.
            xlNewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ActiveSheetName As String = GFName
            Try

                ' If the name lookup or the rename fails, the sheet keeps the name Excel gave it.
                Dim ActiveWorkSheetName As String = ListOfSheetNames(ActiveSheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ActiveWorkSheetName
            Catch ex As Exception

            End Try
            ' Row 1 receives the grid's column headers, so the data starts at row 2.
            For H = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, H + 1) = Dgv_Display.Columns(H).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Copying without header text keeps the headers from being pasted a second time.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                Dgv_Display.SelectAll()
                Dim clipboardData As String = TryCast(Me.Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(clipboardData, TextDataFormat.UnicodeText)

                ' The paste target runs from A2 to the column given by
                ' ConvertToLetter(ColumnCount) in row RowCount + 1. For example, 2 columns and 5
                ' rows give "A2:" & ConvertToLetter(2) & "6".
                .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' After this release, the code reaches the same sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected first, so the freeze falls above it and the header row stays in
            ' view.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' After autofit, each used column is capped at a width of 80. For example, a column
            ' fitted to 120 becomes 80, while one at 40 stays at 40.
            For A = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, A + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, A + 1).select()
            Next

            ' Columns B to G are left-aligned. Errors here are ignored so the sheet is still
            ' finished.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            ' Column B wraps its text, so long entries in a column capped at width 80 stay
            ' readable.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.WrapText = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' Only this success path reaches here, and it ends the progress bar and turns screen
        ' updating back on.
        Call EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
