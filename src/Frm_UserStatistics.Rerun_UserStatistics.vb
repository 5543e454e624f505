' Rebuilds a user-statistics worksheet from a stored request: it sends the request, cleans the
' reply text, parses it as XML, and fills the form's grid DGV_Display with one row per
' AUDITUSERLISTNAME node. The grid is then copied through the clipboard onto a newly added
' worksheet, which is renamed, formatted, and optionally trimmed of its last two data columns.
' StartProgressBar is called at entry, and EndProgressBar is called on every exit path.
' ScreenUpdating is set back to True on all but the empty-reply exit. Many steps catch and ignore
' their own exceptions, so a failure in one of them does not stop the run.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_UserStatistics
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. It reads the request from globalvariable1.RequestXML and writes rows
    ''' into DGV_Display and cells into the active workbook. On success it closes the form.
    ''' </summary>
    Public Sub Rerun_UserStatistics()
        Try
            StartProgressBar()

            Dim strResponse As String = Nothing

            ' Cleared first so that if copying gReSecFld throws, the request is Nothing rather
            ' than a value left over from an earlier run.
            globalvariable1.RequestXML = Nothing

            Try
                Try
                    globalvariable1.RequestXML = globalvariable1.gReSecFld
                Catch ex As Exception

                End Try

                strResponse = Nothing

                ' Only an exception from this call reaches the outer handler below, because the
                ' neighbouring steps catch their own. A Nothing reply makes the Replace on the
                ' next step throw, which is ignored, and the run then ends at the empty-reply
                ' check.
                strResponse = Response_TallyRequest()

                Try
                    ' Strips every question mark from the reply before any other cleaning.
                    strResponse = strResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace runs here and again just after this block, whether or not the
                    ' response call succeeded.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The connection error is reported and the method returns before anything is
                ' parsed or added to the grid.
                System.Windows.Forms.MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' For a String, "= Nothing" in Visual Basic is also true for an empty string, so both
            ' a null reply and an empty reply end the run here. This exit does not touch
            ' ScreenUpdating.
            If strResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim httpres As String = Nothing
                httpres = strResponse
                ' Removes encoded line breaks and &quot; entities from the reply before it is
                ' parsed as XML.
                Dim regexReplace = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim Responsedoc As String = regexReplace.Replace(httpres, "")
                strResponse = Responsedoc
            Catch ex As Exception

            End Try
            Try
                ' Replaces the control character 5 with a space, since XML 1.0 does not allow that
                ' character and XmlDocument.Load would reject it.
                strResponse = strResponse.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try


            Try
                Dim myxmldoc As New XmlDocument()
                Dim root As XmlElement
                Try
                    ' If parsing the string fails, GetNewXMLFile is given the reply and the file
                    ' test_Db.XML is loaded instead. That file is deleted near the end of the
                    ' method. If this second load also fails, the outer handler shows the message
                    ' and exits.
                    myxmldoc.Load(New IO.StringReader(strResponse))
                Catch ex As Exception
                    GetNewXMLFile(strResponse)
                    myxmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try
                Dim Name_List As String = ""
                Dim Name_List_Array As New ArrayList
                Dim Type_List As String = ""
                Dim Type_List_Array As New ArrayList
                Dim Entered_By As String = ""
                Dim Entered_By_Array As New ArrayList
                Dim Altered_By As String = ""
                Dim Altered_By_Array As New ArrayList
                Dim Cancelled_By As String = ""
                Dim Cancelled_By_Array As New ArrayList
                Dim Deleted_By As String = ""
                Dim Deleted_By_Array As New ArrayList

                Dim TagXMLList As XmlNodeList
                root = myxmldoc.DocumentElement()
                ' The path is absolute, so it matches only when the document root is ENVELOPE. Any
                ' other root yields no nodes, leaves the grid empty, and leads to the "No Records"
                ' message.
                TagXMLList = root.SelectNodes("/ENVELOPE")
                For Each TagXML As XmlNode In TagXMLList

                    Dim Name_Node_List As XmlNodeList
                    ' Names and types are children of AUDITUSERLIST, while the four "by" values
                    ' are direct children of ENVELOPE. The six lists are paired only by their
                    ' position in document order.
                    Name_Node_List = TagXML.SelectNodes("AUDITUSERLIST/AUDITUSERLISTNAME")
                    For Each TagsXML As XmlNode In Name_Node_List
                        Try
                            Name_List = TagsXML.InnerText
                            Name_List_Array.Add(Name_List)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Type_Node_List As XmlNodeList
                    Type_Node_List = TagXML.SelectNodes("AUDITUSERLIST/AUDITUSERTYPE")
                    For Each TagsXML As XmlNode In Type_Node_List
                        Try
                            Type_List = TagsXML.InnerText
                            Type_List_Array.Add(Type_List)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Entered_By_Node_List As XmlNodeList
                    Entered_By_Node_List = TagXML.SelectNodes("AUDITUSERENTEREDBY")
                    For Each TagsXML As XmlNode In Entered_By_Node_List
                        Try
                            Entered_By = TagsXML.InnerText
                            Entered_By_Array.Add(Entered_By)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Altered_By_Node_List As XmlNodeList
                    Altered_By_Node_List = TagXML.SelectNodes("AUDITUSERALTEREDBY")
                    For Each TagsXML As XmlNode In Altered_By_Node_List
                        Try
                            Altered_By = TagsXML.InnerText
                            Altered_By_Array.Add(Altered_By)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Cancelled_By_Node_List As XmlNodeList
                    Cancelled_By_Node_List = TagXML.SelectNodes("AUDITUSERCANCELLEDBY")
                    Dim Cancelled_By_Node As String
                    Cancelled_By_Node = Nothing
                    Dim Cancelled_By_Node_Array As New ArrayList
                    For Each TagsXML As XmlNode In Cancelled_By_Node_List
                        Try
                            Cancelled_By = TagsXML.InnerText
                            Cancelled_By_Array.Add(Cancelled_By)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Deleted_By_Node_List As XmlNodeList
                    Deleted_By_Node_List = TagXML.SelectNodes("AUDITUSERDELETEDBY")
                    Dim Deleted_By_Node As String
                    Deleted_By_Node = Nothing
                    Dim Deleted_By_Node_Array As New ArrayList
                    For Each TagsXML As XmlNode In Deleted_By_Node_List
                        Try
                            Deleted_By = TagsXML.InnerText
                            Deleted_By_Array.Add(Deleted_By)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim columnone As String = Nothing
                    Dim columntwo As String = Nothing
                    Dim colCount As Integer
                    ' The number of rows comes from the name nodes alone. For example, with 3
                    ' names and 2 AUDITUSERENTEREDBY values, 3 rows are added.
                    ' Entered_By_Array.Item(2) throws on the third row, the exception is ignored,
                    ' and that cell stays blank. Values beyond the name count are never shown.
                    colCount = Name_Node_List.Count - 1

                    For i As Integer = 0 To colCount

                        ' Each row is appended and then addressed as the last row, at RowCount -
                        ' 1. Its cells 0 to 5 follow the order name, type, entered, altered,
                        ' cancelled, deleted.
                        DGV_Display.Rows.Add()
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Name_List_Array.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Type_List_Array.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Entered_By_Array.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Altered_By_Array.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Cancelled_By_Array.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Deleted_By_Array.Item(i)

                        Catch ex As Exception

                        End Try

                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' GFName is the key passed to ListOfSheetNames when the new sheet is named.
            GFName = "User_Statistics"
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                System.Windows.Forms.MessageBox.Show("No Records meet the Criteria", "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End If



            ' In Worksheets.Add the first argument is Before and the second is After. Leaving
            ' Before empty inserts the new sheet after the current active sheet, and the new sheet
            ' becomes the active one that the later lines write to.
            Dim xlsheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets().Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim a As String = GFName
            Try
                ' The sheet becomes "Vch_" plus the result of ListOfSheetNames. If this throws,
                ' the sheet keeps the name Excel gave it.
                Dim strnm As String = ListOfSheetNames(a)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & strnm
            Catch

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try


            ' Grid column i goes to sheet column i + 1, because Excel cells are 1-based. This
            ' fills the header row.
            For i As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns.Item(i).HeaderText.ToString
            Next

            Dim xlActiveSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlActiveSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                With DGV_Display
                    ' Header text is left out of the copy because row 1 already holds the headers,
                    ' so the paste carries data only.
                    .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    .SelectAll()
                    Dim data As String = TryCast(.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    ' This overwrites whatever the user had on the clipboard. The clipboard is
                    ' cleared again after the paste.
                    Clipboard.SetText(data, TextDataFormat.UnicodeText)
                End With

                ' The target starts at A2, just under the headers, and its last row is RowCount +
                ' 1. For example, 10 grid rows end on sheet row 11. The last column is the letter
                ' ConvertToLetter gives for ColumnCount.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            ' From here on the sheet is reached again through Application.ActiveSheet rather than
            ' through xlActiveSheet.
            releaseObject1(xlActiveSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the rows above it, which keeps
            ' the header visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim colNo As Object
            ' After AutoFit, any column wider than 80 is set to 80 and its text wraps. For
            ' example, a column that fits to 120 becomes 80 wide with wrapped cells. Narrower
            ' columns are left unchanged.
            For colNo = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNo + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNo + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNo + 1).select()
            Next colNo

            Try
                ' When the box is unchecked, the cancelled-by (E) and deleted-by (F) columns are
                ' removed. F is deleted before E: deleting E first would shift the original F into
                ' E, and the second delete would then remove the wrong column.
                If Chk_Can_Del.Checked Then

                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
                End If
            Catch ex As Exception

            End Try


            Try
                ' Whole columns C through F are right-aligned, whatever columns sit there after
                ' any deletions.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            ' The header row is centred again here because the previous step also right-aligned
            ' the header cells of columns C to F.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            EndProgressBar()

            Try
                ' Removes the temporary XML file that exists only if the fallback load path ran.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes before ScreenUpdating and DisplayAlerts are turned back on.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any exception not caught by an inner block ends up here. The progress bar is
            ' stopped, the message is shown, and the Excel display settings are restored.
            EndProgressBar()
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
    End Sub

End Class
