' Builds a worksheet of GSTR-2 summary rows from an XML export requested over the connection that
' Response_TallyRequest uses. GSTR2_Details fills the shared RequestXML field, reads the response
' text, cleans it and parses it into ten parallel lists of node values. It then adds one row to
' Dgv_GSTR2 for each particulars node, copies the grid through the clipboard into a new sheet
' placed after the active one, and formats that sheet. GFName, pfFolderPath and the sheet-naming
' helpers are shared with the rest of the form. A temporary XML file may be written as a parsing
' fallback and is deleted once the sheet is built.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Database
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports WINCER_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Sub GSTR2_Details()
        ' Screen updating and alerts are switched off while sheets are added, renamed and filled.
        ' With alerts off, Excel does not stop the run with prompts of its own.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Every exit path below, including both early returns and the outer handler, calls
            ' EndProgressBar, so this progress display never stays open.
            processThread.Show("Extracting GSTR-2 details...Please Wait")
            Dim str As String = Nothing
            RequestXML = Nothing
            Try
                ' The envelope asks for an export of the report "GSTR2 Trgl" in XML format. It
                ' also modifies that report to set nil amendments to "No". RequestXML is filled in
                ' before Response_TallyRequest is called, because that call takes no argument.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTR2 Trgl</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GSTR2 Trgl"" ISMODIFY=""Yes""><ADD> SET: GST ShowNilAmmendments: ""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                str = Nothing
                str = Response_TallyRequest()
                Try
                    ' Removes every question mark from the response, including any inside data
                    ' values. If the response is Nothing, Replace throws and the empty handler
                    ' lets control reach the Nothing check below.
                    str = str.Replace("?", "")
                Catch exp As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' This error exit restores ScreenUpdating but leaves DisplayAlerts off.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic a String compared with Nothing by = is also equal when it is empty.
            ' An empty response therefore ends the method here as well.
            If str = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = str
                ' The encoded line breaks and &quot; entities are removed as text before parsing.
                ' Multi-line values become one line, and quote characters are dropped from values.
                Dim regexObj As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regexObj.Replace(input, "")
                str = result
            Catch exp As Exception
            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow in a document, so
                ' it is replaced with a space before parsing.
                str = str.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim document As New XmlDocument()
                Try
                    ' If the cleaned text does not parse, it is passed to GetNewXMLFile, and the
                    ' document is then loaded from test_Db.XML under pfFolderPath. That file is
                    ' removed near the end of the method. A failure in this second load goes to
                    ' the handler at the end of this block.
                    document.Load(New StringReader(str))
                Catch exp As Exception
                    GetNewXMLFile(str)
                    document.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' An absolute path starting at the root can only match the document element, so
                ' this loop runs at most once.
                Dim nodes As XmlNodeList = document.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node As XmlNode In nodes
                    ' Each SelectNodes call takes direct children of ENVELOPE only. Each list
                    ' keeps values in document order, so position n in every list is meant to
                    ' describe the same record.
                    Dim itemNodes As XmlNodeList = node.SelectNodes("GSTTABLENUMBER")
                    Dim InNodev As String = Nothing
                    Dim arrval As New ArrayList
                    For Each point As XmlNode In itemNodes
                        Try
                            InNodev = point.InnerText
                            arrval.Add(InNodev)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim itemNodes1 As XmlNodeList = node.SelectNodes("GSTVCHPARTICULARS")
                    Dim InNodev1 As String = Nothing
                    Dim arrval1 As New ArrayList
                    For Each point As XmlNode In itemNodes1
                        Try
                            InNodev1 = point.InnerText
                            arrval1.Add(InNodev1)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim itemNodes2 As XmlNodeList = node.SelectNodes("GSTVCHCOUNT")
                    Dim InNodev2 As String = Nothing
                    Dim arrval2 As New ArrayList
                    For Each point As XmlNode In itemNodes2
                        Try
                            InNodev2 = point.InnerText
                            arrval2.Add(InNodev2)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim itemNodes3 As XmlNodeList = node.SelectNodes("GSTVCHASSESSABLEVALUE")
                    Dim InNodev3 As String = Nothing
                    Dim arrval3 As New ArrayList
                    For Each point As XmlNode In itemNodes3
                        Try
                            InNodev3 = point.InnerText
                            ' Minus signs are stripped so every amount is stored as a positive
                            ' text value. For example, "-1250.00" becomes "1250.00". The same step
                            ' is repeated for each amount list that follows.
                            Try
                                InNodev3 = InNodev3.Replace("-", "")
                            Catch exp As Exception
                            End Try
                            arrval3.Add(InNodev3)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim itemNodes4 As XmlNodeList = node.SelectNodes("GSTVCHIGSTAMOUNT")
                    Dim InNodev4 As String = Nothing
                    Dim arrval4 As New ArrayList
                    For Each point As XmlNode In itemNodes4
                        Try
                            InNodev4 = point.InnerText
                            Try
                                InNodev4 = InNodev4.Replace("-", "")
                            Catch exp As Exception
                            End Try
                            arrval4.Add(InNodev4)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim itemNodes5 As XmlNodeList = node.SelectNodes("GSTVCHCGSTAMOUNT")
                    Dim InNodev5 As String = Nothing
                    Dim arrval5 As New ArrayList
                    For Each point As XmlNode In itemNodes5
                        Try
                            InNodev5 = point.InnerText
                            Try
                                InNodev5 = InNodev5.Replace("-", "")
                            Catch exp As Exception
                            End Try
                            arrval5.Add(InNodev5)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim itemNodes6 As XmlNodeList = node.SelectNodes("GSTVCHSGSTAMOUNT")
                    Dim InNodev6 As String = Nothing
                    Dim arrval6 As New ArrayList
                    For Each point As XmlNode In itemNodes6
                        Try
                            InNodev6 = point.InnerText
                            Try
                                InNodev6 = InNodev6.Replace("-", "")
                            Catch exp As Exception
                            End Try
                            arrval6.Add(InNodev6)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim itemNodes7 As XmlNodeList = node.SelectNodes("GSTVCHADDCESSAMOUNT")
                    Dim InNodev7 As String = Nothing
                    Dim arrval7 As New ArrayList
                    For Each point As XmlNode In itemNodes7
                        Try
                            InNodev7 = point.InnerText
                            Try
                                InNodev7 = InNodev7.Replace("-", "")
                            Catch exp As Exception
                            End Try
                            arrval7.Add(InNodev7)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim itemNodes8 As XmlNodeList = node.SelectNodes("GSTVCHTOTALTAXAMOUNT")
                    Dim InNodev8 As String = Nothing
                    Dim arrval8 As New ArrayList
                    For Each point As XmlNode In itemNodes8
                        Try
                            InNodev8 = point.InnerText
                            Try
                                InNodev8 = InNodev8.Replace("-", "")
                            Catch exp As Exception
                            End Try
                            arrval8.Add(InNodev8)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim itemNodes9 As XmlNodeList = node.SelectNodes("GSTVCHTOTALINVOICEAMOUNT")
                    Dim InNodev9 As String = Nothing
                    Dim arrval9 As New ArrayList
                    For Each point As XmlNode In itemNodes9
                        Try
                            InNodev9 = point.InnerText
                            Try
                                InNodev9 = InNodev9.Replace("-", "")
                            Catch exp As Exception
                            End Try
                            arrval9.Add(InNodev9)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The number of grid rows comes from the GSTVCHPARTICULARS count alone. With 3
                    ' particulars but only 2 table numbers, row 3 gets no value in cell 0, because
                    ' arrval(2) throws and its handler skips it. Entries beyond the particulars
                    ' count in longer lists are never used.
                    Dim dr As Integer
                    For dr = 0 To itemNodes1.Count - 1
                        ' Rows are appended after any rows already in Dgv_GSTR2. Each cell is then
                        ' addressed through the last row.
                        Dgv_GSTR2.Rows.Add()
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(0).Value = arrval(dr)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(1).Value = arrval1(dr)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(2).Value = arrval2(dr)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(3).Value = arrval3(dr)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(4).Value = arrval4(dr)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(5).Value = arrval5(dr)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(6).Value = arrval6(dr)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(7).Value = arrval7(dr)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(8).Value = arrval8(dr)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTR2.Rows(Dgv_GSTR2.RowCount - 1).Cells(9).Value = arrval9(dr)
                        Catch ex As Exception
                        End Try
                    Next

                Next
                ' GFName is set only after parsing succeeds, and the sheet-naming code below reads
                ' it. A parse error instead shows the message, restores ScreenUpdating and leaves.
                GFName = "GSTR2_Details"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim HLink As String = Nothing

            If Dgv_GSTR2.RowCount = 0 Then
                ' Worksheets.Add with the first argument omitted and the active sheet as the
                ' second inserts the new sheet after the active one, and the new sheet becomes
                ' active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim str1 As String = GFName
                Try
                    ' If renaming fails, for example because the name is already taken, the error
                    ' is ignored and the sheet keeps the name Excel gave it.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & str1
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim str1 As String = GFName
                Try
                    ' The name comes from ListOfSheetNames. If setting it fails, the same name is
                    ' retried with the current millisecond appended, for example 347 giving a
                    ' suffix of "347". A failure in that retry is not caught here and reaches the
                    ' outer handler.
                    Dim sheetName As String = ListOfSheetNames(str1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & sheetName
                Catch ex As Exception
                    Dim sheetName As String = ListOfSheetNames(str1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & sheetName & Now.Millisecond
                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Grid column indexes start at 0 and Excel columns start at 1. Column n of the
                ' grid therefore writes its header to row 1, column n+1.
                For col As Integer = 0 To Dgv_GSTR2.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = Dgv_GSTR2.Columns(col).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Header text is excluded from the copy because the headers are already
                    ' written in row 1. This lets the paste start at A2.
                    Dgv_GSTR2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_GSTR2.SelectAll()
                    Dim dataObj As String = TryCast(Dgv_GSTR2.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
                    ' The paste target spans all grid columns and rows, shifted down one row. With
                    ' 10 columns and 5 rows it ends at row 6 in the column letter ConvertToLetter
                    ' returns for 10. Setting the clipboard replaces whatever the user had copied,
                    ' and it is cleared after the paste.
                    .Range("A2:" & ConvertToLetter(Dgv_GSTR2.ColumnCount) & (Dgv_GSTR2.RowCount + 1).ToString, misValue).Select()
                    .Paste()
                    System.Windows.Forms.Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before freezing panes keeps the header row fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Columns wider than 80 after autofit are capped at 80 and set to wrap text, so
                ' long particulars grow taller instead of wider.
                For c As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).select()
                Next
            End If

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' This runs after the sheet-wide left alignment, so column A ends up
                ' right-aligned. The later setting wins.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' Columns C to J hold the count and the amount fields copied from grid cells 2 to
                ' 9. They are right-aligned like numbers.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:J2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' The header row is centred again because the column alignments just applied also
                ' changed row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' Columns D to J receive the seven unsigned amount lists, arrval3 to arrval9, in
                ' that order. Each gets the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:J").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            EndProgressBar()
            Try
                ' Removes the fallback file written by GetNewXMLFile, if any, so a later run never
                ' loads a stale copy.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the block of data around that cell, so the filter
                ' covers the header row and every pasted row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                ' Both calls run after formatting. An error in the first skips the second, and any
                ' error from either is ignored.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' If the first five cells of row 2 are all empty, the sheet is treated as holding
                ' no data even though the grid had rows. This can happen when every value for
                ' those columns was missing.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' The range A1:XFD1048576 is the whole grid of an xlsx worksheet, so every
                    ' cell is cleared before the message is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Only this handler restores both ScreenUpdating and DisplayAlerts. The normal path
            ' ends with the settings as they were set at the start of the method.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
    End Sub
End Class
