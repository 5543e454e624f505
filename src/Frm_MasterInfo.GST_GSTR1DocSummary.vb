' Fetches the GSTR-1 document summary report as XML through Response_TallyRequest, loads its rows
' into the Dgv_GSTR1DocSummary grid, and copies that grid onto a new, formatted worksheet in the
' active Excel workbook. The request text must be in the shared RequestXML field before
' Response_TallyRequest is called, and the reply is stripped of entities and stray characters
' before parsing. Six sibling tag lists under ENVELOPE are read into parallel lists and joined by
' index into grid rows. The grid reaches the sheet through the clipboard, with headers written
' separately. The sheet then gets a filter, a frozen header row, and placeholder text when no data
' arrived.
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports Newtonsoft.Json

Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports WINCER_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows are only appended to Dgv_GSTR1DocSummary and never cleared here, so a second call adds
    ''' a second set of rows. The grid is expected to already have at least six columns, because
    ''' cells 0 to 5 are filled by position.
    ''' </summary>
    Sub GST_GSTR1DocSummary()

        ' Screen updating and alerts are switched off for the whole run. Each error exit below
        ' turns screen updating back on before its message box.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try

            ' Every exit path below calls EndProgressBar, so this progress display is closed
            ' whether the run succeeds or fails.
            processThread.Show("Extracting GSTR-1 Doc. Summary details...Please Wait")

            Dim xmlres As String = Nothing
            RequestXML = Nothing

            Try

                ' Response_TallyRequest takes no argument, so this envelope reaches it only
                ' through the RequestXML field. It must therefore be assigned before the call on
                ' the next lines.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTTrglDocSummary DrillDown</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GSTTrglDocSummary DrillDown"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                xmlres = Nothing
                xmlres = Response_TallyRequest()

                Try
                    ' Removes every question-mark character (Chr(63)) from the reply. The Try
                    ' swallows the exception raised when the reply is Nothing, and that case is
                    ' caught by the check further down.
                    xmlres = xmlres.Replace(Chr(63), "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


            Catch ex As Exception

                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True


                ' Only failures of the request itself end up here. The method stops before any
                ' grid or sheet work.
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub

            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, comparing a String to Nothing is also true for an empty string, so
            ' both a null and an empty reply end the run quietly with no message.
            If xmlres = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try

                Dim source As String = xmlres
                ' Deletes the encoded CR/LF pairs, lone CR or LF, and &quot; outright rather than
                ' decoding them. For example, "A&#13;&#10;B" becomes "AB", and a quoted name loses
                ' its quotes.
                Dim regexObj As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replacement As String = ""
                Dim result As String = regexObj.Replace(source, replacement)
                xmlres = result
            Catch ex As Exception

            End Try

            Try
                ' Character code 5 is turned into a space before the XML is parsed.
                xmlres = xmlres.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc As New Xml.XmlDocument

                Try
                    ' If the cleaned text still fails to parse, it is handed to GetNewXMLFile and
                    ' the document is reloaded from test_Db.XML under pfFolderPath. That file is
                    ' deleted near the end of the method.
                    xmlDoc.Load(New IO.StringReader(xmlres))
                Catch ex As Exception

                    GetNewXMLFile(xmlres)

                    xmlDoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")

                End Try

                ' The path is absolute, so only the root element is matched, and only when it is
                ' named ENVELOPE. Any other root leaves the grid empty.
                Dim ENVELOPE_ELE As Xml.XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each ENVELOPE_val As Xml.XmlNode In ENVELOPE_ELE


                    ' XmlNodeList class store the XmlNode collection
                    Dim nodeXmlNodeList As Xml.XmlNodeList = ENVELOPE_val.SelectNodes("GSTTRGLVCHPARTICULARS")
                    Dim nodeXmlNodeVal As String = Nothing
                    ' Each of the six tag names gets its own ArrayList. Entries are kept in
                    ' document order, so the same index across the lists is treated as one report
                    ' row.
                    Dim nodeAL As New ArrayList
                    For Each cNodes As Xml.XmlNode In nodeXmlNodeList
                        Try
                            ' XmlNode class store the single  xml element
                            nodeXmlNodeVal = cNodes.InnerText
                            nodeAL.Add(nodeXmlNodeVal)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim TrnsNo1_XmlNodeList As Xml.XmlNodeList = ENVELOPE_val.SelectNodes("GSTSRNOFROM")
                    Dim TrnsNo1_XmlNodeVal As String = Nothing
                    Dim TrnsNo1_AL As New ArrayList
                    For Each cNodes As Xml.XmlNode In TrnsNo1_XmlNodeList
                        Try
                            ' XmlNode class store the single  xml element
                            TrnsNo1_XmlNodeVal = cNodes.InnerText
                            TrnsNo1_AL.Add(TrnsNo1_XmlNodeVal)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim invbno_XmlNodeList As Xml.XmlNodeList = ENVELOPE_val.SelectNodes("GSTSRNOTO")
                    Dim invbno_XmlNodeVal As String = Nothing
                    Dim invbno_AL As New ArrayList
                    For Each cNodes As Xml.XmlNode In invbno_XmlNodeList
                        Try
                            ' XmlNode class store the single  xml element
                            invbno_XmlNodeVal = cNodes.InnerText
                            invbno_AL.Add(invbno_XmlNodeVal)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim qty_XmlNodeList As Xml.XmlNodeList = ENVELOPE_val.SelectNodes("GSTTOTALNUMBER")
                    Dim qty_XmlNodeVal As String = Nothing
                    Dim qty_AL As New ArrayList
                    For Each cNodes As Xml.XmlNode In qty_XmlNodeList
                        Try
                            ' XmlNode class store the single  xml element
                            qty_XmlNodeVal = cNodes.InnerText
                            qty_AL.Add(qty_XmlNodeVal)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim decuqc_XmlNodeList As Xml.XmlNodeList = ENVELOPE_val.SelectNodes("GSTCANCELEDNUMBER")
                    Dim decuqc_XmlNodeVal As String = Nothing
                    Dim decuqc_AL As New ArrayList
                    For Each cNodes As Xml.XmlNode In decuqc_XmlNodeList
                        Try
                            ' XmlNode class store the single  xml element
                            decuqc_XmlNodeVal = cNodes.InnerText
                            decuqc_AL.Add(decuqc_XmlNodeVal)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim invtax_XmlNodeList As Xml.XmlNodeList = ENVELOPE_val.SelectNodes("GSTNATUREOFDOCNUMBER")
                    Dim invtax_XmlNodeVal As String = Nothing
                    Dim invtax_AL As New ArrayList
                    For Each cNodes As Xml.XmlNode In invtax_XmlNodeList
                        Try
                            ' XmlNode class store the single  xml element
                            invtax_XmlNodeVal = cNodes.InnerText
                            invtax_AL.Add(invtax_XmlNodeVal)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The row count comes from the GSTTRGLVCHPARTICULARS list alone. If another
                    ' list is shorter, indexing it throws and the Try leaves that cell empty. For
                    ' example, with three particulars and two GSTSRNOFROM values, row 3 has an
                    ' empty column 1. Extra values in a longer list are dropped.
                    For i As Integer = 0 To nodeXmlNodeList.Count - 1

                        Dgv_GSTR1DocSummary.Rows.Add()

                        Try
                            ' Each new row is the last row, so RowCount - 1 addresses it.
                            Dgv_GSTR1DocSummary.Rows(Dgv_GSTR1DocSummary.RowCount - 1).Cells(0).Value = nodeAL(i)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_GSTR1DocSummary.Rows(Dgv_GSTR1DocSummary.RowCount - 1).Cells(1).Value = TrnsNo1_AL(i)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_GSTR1DocSummary.Rows(Dgv_GSTR1DocSummary.RowCount - 1).Cells(2).Value = invbno_AL(i)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_GSTR1DocSummary.Rows(Dgv_GSTR1DocSummary.RowCount - 1).Cells(3).Value = qty_AL(i)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_GSTR1DocSummary.Rows(Dgv_GSTR1DocSummary.RowCount - 1).Cells(4).Value = decuqc_AL(i)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_GSTR1DocSummary.Rows(Dgv_GSTR1DocSummary.RowCount - 1).Cells(5).Value = invtax_AL(i)
                        Catch ex As Exception

                        End Try

                    Next

                Next

                ' GFName is the base name for the worksheet created below.
                GFName = "GSTR1_Doc_Summary"

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Dim Ssheet As String = Nothing

            ' With no grid rows, a sheet is still added and marked with a message. No headers are
            ' written on it.
            If Dgv_GSTR1DocSummary.RowCount = 0 Then

                ' Adding a sheet in Excel also activates it, so the ActiveSheet calls that follow
                ' work on the new sheet placed after the previously active one.
                Dim tmp_name As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets _
                        .Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim Sname As String = GFName

                Try
                    ' A failed rename is ignored here and the sheet keeps its default name. Unlike
                    ' the data branch, this branch does not go through ListOfSheetNames.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" + Sname
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Select()

                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Else


                Dim tmp_name As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets _
                        .Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim Sname As String = GFName

                Try
                    Dim CL_WK_L As String = ListOfSheetNames(Sname)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" + CL_WK_L

                Catch ex1 As Exception

                    Dim namestr As String = ListOfSheetNames(Sname)
                    ' Reached when the first rename throws. The current millisecond (0 to 999) is
                    ' appended to give a different name, but this rename is not guarded, so a
                    ' second failure falls to the outer Catch.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" + namestr & Now.Millisecond


                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                For j As Integer = 0 To Dgv_GSTR1DocSummary.Columns.Count - 1
                    ' Row 1 receives the grid header texts. That is why the copy below excludes
                    ' headers and is pasted from row 2.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = Dgv_GSTR1DocSummary.Columns(j).HeaderText.ToString
                Next

                Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missingValue As Object = System.Reflection.Missing.Value

                With ws
                    .Range("A1", missingValue).EntireRow.Font.Bold = True

                    Dgv_GSTR1DocSummary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_GSTR1DocSummary.SelectAll()

                    ' The selected grid cells are read as tab-separated Unicode text, one line per
                    ' row, and placed on the system clipboard. Pasting then splits that text into
                    ' sheet columns. This replaces whatever the user had on the clipboard.
                    Dim data As String = TryCast(Dgv_GSTR1DocSummary.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(data, TextDataFormat.UnicodeText)

                    ' The target block starts at A2 and ends one row past the grid row count. For
                    ' example, six columns and ten rows give a range ending in row 11.
                    .Range("A2:" + ConvertToLetter(Dgv_GSTR1DocSummary.ColumnCount) & (Dgv_GSTR1DocSummary.RowCount + 1), missingValue).Select()
                    .Paste()


                    ' The clipboard is emptied after pasting, so the copied report text does not
                    ' stay on it.
                    Clipboard.Clear()
                End With

                releaseObject1(ws)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Row 2 is selected before freezing panes, so the split falls under row 1 and the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' After autofit, any column wider than 80 is capped at 80 and set to wrap its
                ' text. For example, a column autofitted to 120 becomes 80 wide with wrapped
                ' cells.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next
            End If

            ' Column A is aligned left and columns B to F are aligned right. The header row is
            ' then centred again, because these whole-column settings also reach row 1.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            EndProgressBar()
            Try

                ' The temporary test_Db.XML is deleted whether or not the fallback load created
                ' it.
                If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If


            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 puts filter dropdowns on the header row of the current region.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try


            Try

                ' If the first five cells of row 2 are all empty, the whole sheet is cleared and
                ' only "No Records Found" is left. This also replaces the "No Record Found" text
                ' written for an empty grid, since that sheet has nothing in row 2.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                  Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()

        Catch ex As Exception
            ' Any error not handled earlier ends here. It closes the progress display, shows the
            ' message, and turns screen updating and alerts back on.
            EndProgressBar()

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try

    End Sub

End Class
