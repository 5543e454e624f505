' Fetches a GST report as XML through a shared request helper and turns the repeating child
' elements of the ENVELOPE root into rows of the form's grid. It then copies the grid into a new
' worksheet of the active Excel workbook and formats that sheet. The data passes through several
' stages: the response string, cleanup of encoded line breaks and quotes, one ArrayList per
' column, DGV_Display by index, the clipboard, and finally the sheet. Screen updating and alerts
' are switched off for the whole run and switched back on before every exit. A temporary XML file
' under pfFolderPath is loaded only when the response does not parse directly, and it is deleted
' near the end.
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports WINEXCEL = Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Wind = Microsoft.Office.Interop.Excel.Window
Imports app = Microsoft.Office.Interop.Excel.Application
Imports Microsoft.Office.Interop.Excel
Imports System.Data

Partial Public Class Frm_GSTR3B
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole fetch-to-worksheet sequence with no arguments. Its inputs come from shared
    ''' state (gReSecFld, GFName, pfFolderPath) and from the form's DGV_Display and Rb_SummaryFormat
    ''' controls.
    ''' </summary>
    Public Sub Rerun_GSTR3B()
        ' With screen updating off, Excel does not redraw on each cell write or selection. With
        ' alerts off, Excel raises no prompts. Every early Exit Sub below turns both back on
        ' first.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            GlobalVariable1.STartProgressBar()
            Dim errmsg As String = Nothing

            ' The shared request field is cleared before a new value is assigned from gReSecFld.
            GlobalVariable1.RequestXML = Nothing

            Try

                Try
                    RequestXML = gReSecFld

                Catch ex As Exception

                End Try

                errmsg = Nothing
                ' The response comes back as a string. An exception thrown by the request itself
                ' is caught by the enclosing handler, which shows the message and ends the run.
                errmsg = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Strips every question mark from the response. When the response is Nothing,
                    ' the Try absorbs the resulting exception and errmsg stays Nothing, so the
                    ' empty check below ends the run.
                    errmsg = errmsg.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' Any exception from HttpReplace is ignored here and again in the second call
                    ' after this block.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB a Nothing string compares equal to vbNullString, so both an empty and a
            ' missing response end the run quietly. The progress bar is closed and the Excel
            ' settings are restored without showing any message.
            If errmsg = vbNullString Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim ImportString As String = errmsg
                ' Removes encoded CR/LF pairs, lone LF or CR entities, and &quot; entities before
                ' parsing. For example, "A&#13;&#10;B&quot;" becomes "AB".
                Dim re As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim page As String = (re.Replace(ImportString, ""))

                errmsg = page

            Catch ex As Exception

            End Try
            Try

                Dim xmlDoc As New XmlDocument
                Try
                    ' The first attempt parses the cleaned string in memory. If that text is not
                    ' well-formed XML, GetNewXMLFile receives it and the document is loaded from
                    ' test_Db.XML under pfFolderPath instead. A failure in that second load
                    ' reaches the warning handler further down.
                    xmlDoc.Load(New StringReader(errmsg))
                Catch ex As Exception
                    Call GetNewXMLFile(errmsg)
                    xmlDoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim xmlNodeList As XmlNodeList
                ' The absolute path "/ENVELOPE" matches at most the document element itself. A
                ' root with any other name gives an empty list, no rows are added, and the "No
                ' Records" message follows later.
                xmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each xmlNode As XmlNode In xmlNodeList

                    Dim xmlNodeList_GSTTABLENUMBER As XmlNodeList
                    ' Each column is gathered as a flat list of same-named children of ENVELOPE.
                    ' Rows are therefore paired purely by position: the n-th table number,
                    ' particulars and amounts all land in row n.
                    xmlNodeList_GSTTABLENUMBER = xmlNode.SelectNodes("GSTTABLENUMBER")
                    Dim GTNBR As String = Nothing
                    Dim GST_GTNBR As New ArrayList
                    Dim xmlNodeList_PARTICULARS As XmlNodeList
                    xmlNodeList_PARTICULARS = xmlNode.SelectNodes("GSTVCHPARTICULARS")
                    Dim PARTICULARS As String = Nothing
                    Dim GST_PARTICULARS As New ArrayList
                    Dim xmlNodeList_GSTVCHASSESSABLEVALUE As XmlNodeList
                    xmlNodeList_GSTVCHASSESSABLEVALUE = xmlNode.SelectNodes("GSTVCHASSESSABLEVALUE")
                    Dim GSTVCHASSESSABLEVALUE As String = Nothing
                    Dim GST_GSTVCHASSESSABLEVALUE As New ArrayList

                    Dim xmlNodeList_Transactiontype As XmlNodeList
                    xmlNodeList_Transactiontype = xmlNode.SelectNodes("GSTVCHIGSTAMOUNT")
                    Dim GSTVCHIGSTAMOUNT As String = Nothing
                    Dim GST_GSTVCHIGSTAMOUNT As New ArrayList
                    Dim xmlNodeList_PartyName As XmlNodeList
                    xmlNodeList_PartyName = xmlNode.SelectNodes("GSTVCHCGSTAMOUNT")
                    Dim GSTVCHCGSTAMOUNT As String = Nothing
                    Dim GST_GSTVCHCGSTAMOUNT As New ArrayList
                    Dim xmlNodeList_Mailing As XmlNodeList
                    xmlNodeList_Mailing = xmlNode.SelectNodes("GSTVCHSGSTAMOUNT")
                    Dim GSTVCHSGSTAMOUNT As String = Nothing
                    Dim GST_GSTVCHSGSTAMOUNT As New ArrayList
                    Dim xmlNodeList_GSTVCHADDCESSAMOUNT As XmlNodeList
                    xmlNodeList_GSTVCHADDCESSAMOUNT = xmlNode.SelectNodes("GSTVCHADDCESSAMOUNT")
                    Dim GSTVCHADDCESSAMOUNT As String = Nothing
                    Dim GST_GSTVCHADDCESSAMOUNT As New ArrayList
                    Dim xmlNodeList_GSTVCHTOTALTAXAMOUNT As XmlNodeList
                    xmlNodeList_GSTVCHTOTALTAXAMOUNT = xmlNode.SelectNodes("GSTVCHTOTALTAXAMOUNT")
                    Dim GSTVCHTOTALTAXAMOUNT As String = Nothing
                    Dim GST_GSTVCHTOTALTAXAMOUNT As New ArrayList


                    For Each xmlNode_googlerAddress As XmlNode In xmlNodeList_GSTTABLENUMBER
                        Try
                            GTNBR = xmlNode_googlerAddress.InnerText
                            GST_GTNBR.Add(GTNBR)
                        Catch ex As Exception

                        End Try

                    Next
                    For Each xmlNode_googlerAddress As XmlNode In xmlNodeList_PARTICULARS
                        Try
                            PARTICULARS = xmlNode_googlerAddress.InnerText
                            GST_PARTICULARS.Add(PARTICULARS)
                        Catch ex As Exception

                        End Try

                    Next
                    ' Every minus sign is removed from the assessable value, and the same
                    ' stripping is applied to each amount list below. So "-1250.00" is shown as
                    ' "1250.00". Table numbers and particulars keep their text unchanged.
                    For Each xmlNode_googlerAddress As XmlNode In xmlNodeList_GSTVCHASSESSABLEVALUE
                        Try
                            GSTVCHASSESSABLEVALUE = xmlNode_googlerAddress.InnerText
                            Try
                                GSTVCHASSESSABLEVALUE = GSTVCHASSESSABLEVALUE.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GST_GSTVCHASSESSABLEVALUE.Add(GSTVCHASSESSABLEVALUE)
                        Catch ex As Exception

                        End Try

                    Next
                    ' The list read here holds GSTVCHIGSTAMOUNT values despite its variable name.
                    ' Likewise the two lists used next hold CGST and SGST amounts.
                    For Each xmlNode_googlerAddress As XmlNode In xmlNodeList_Transactiontype
                        Try
                            GSTVCHIGSTAMOUNT = xmlNode_googlerAddress.InnerText
                            Try
                                GSTVCHIGSTAMOUNT = GSTVCHIGSTAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GST_GSTVCHIGSTAMOUNT.Add(GSTVCHIGSTAMOUNT)
                        Catch ex As Exception

                        End Try

                    Next
                    For Each xmlNode_googlerAddress As XmlNode In xmlNodeList_PartyName
                        Try
                            GSTVCHCGSTAMOUNT = xmlNode_googlerAddress.InnerText
                            Try
                                GSTVCHCGSTAMOUNT = GSTVCHCGSTAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GST_GSTVCHCGSTAMOUNT.Add(GSTVCHCGSTAMOUNT)
                        Catch ex As Exception

                        End Try

                    Next
                    For Each xmlNode_googlerAddress As XmlNode In xmlNodeList_Mailing
                        Try
                            GSTVCHSGSTAMOUNT = xmlNode_googlerAddress.InnerText
                            Try
                                GSTVCHSGSTAMOUNT = GSTVCHSGSTAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GST_GSTVCHSGSTAMOUNT.Add(GSTVCHSGSTAMOUNT)
                        Catch ex As Exception

                        End Try

                    Next
                    For Each xmlNode_googlerAddress As XmlNode In xmlNodeList_GSTVCHADDCESSAMOUNT
                        Try
                            GSTVCHADDCESSAMOUNT = xmlNode_googlerAddress.InnerText
                            Try
                                GSTVCHADDCESSAMOUNT = GSTVCHADDCESSAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GST_GSTVCHADDCESSAMOUNT.Add(GSTVCHADDCESSAMOUNT)
                        Catch ex As Exception

                        End Try

                    Next
                    For Each xmlNode_googlerAddress As XmlNode In xmlNodeList_GSTVCHTOTALTAXAMOUNT
                        Try
                            GSTVCHTOTALTAXAMOUNT = xmlNode_googlerAddress.InnerText
                            Try
                                GSTVCHTOTALTAXAMOUNT = GSTVCHTOTALTAXAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            GST_GSTVCHTOTALTAXAMOUNT.Add(GSTVCHTOTALTAXAMOUNT)
                        Catch ex As Exception

                        End Try

                    Next

                    ' The number of rows comes only from the count of GSTVCHPARTICULARS elements.
                    ' Entries beyond that count in other lists are dropped. If another list is
                    ' shorter, the index past its end throws, the per-cell Try swallows it, and
                    ' the cell is left blank. For example, 5 particulars with 4 IGST amounts give
                    ' 5 rows, and the fifth IGST cell is empty.
                    For iL = 0 To xmlNodeList_PARTICULARS.Count - 1

                        DGV_Display.Rows.Add()

                        Try
                            ' Values are written by column position 0 to 7, so the grid's column
                            ' order must match this sequence: table number, particulars,
                            ' assessable value, IGST, CGST, SGST, additional cess, total tax.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GST_GTNBR(iL)

                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = GST_PARTICULARS(iL)

                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = GST_GSTVCHASSESSABLEVALUE(iL)

                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = GST_GSTVCHIGSTAMOUNT(iL)

                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = GST_GSTVCHCGSTAMOUNT(iL)

                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = GST_GSTVCHSGSTAMOUNT(iL)

                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = GST_GSTVCHADDCESSAMOUNT(iL)

                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = GST_GSTVCHTOTALTAXAMOUNT(iL)

                        Catch ex As Exception

                        End Try

                    Next
                Next
                Try
                    If GFName = "GSTR3B_Return_Det" Then
                        GFName = "GSTR3B_Return_Det"
                    ElseIf GFName = "GSTR3B_Summary_Det" Then
                        GFName = "GSTR3B_Summary_Det"
                    ElseIf GFName = "GSTR3B_Return_Sum" Then
                        GFName = "GSTR3B_Return_Sum"
                    ElseIf GFName = "GSR3B_Summary_Sum" Then
                        GFName = "GSR3B_Summary_Sum"
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception

                ' Any failure while parsing or filling the grid is shown as a warning and ends the
                ' run. Rows already added stay in the grid.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Dim filename As String = Nothing
            ' The grid is never cleared in this method, so rows present before the call also count
            ' toward this check.
            If DGV_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Dim NewBook As Object
            ' The new sheet is added after the active sheet and becomes the active sheet. That is
            ' why every later step works through ActiveSheet.
            NewBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim nme As String = GFName
            Try
                ' Names the sheet from the entry looked up for GFName. If the rename fails, for
                ' example because a sheet with that name already exists, the current millisecond
                ' (0 to 999) is appended, so "X" might become "X457". A failure in the lookup
                ' itself repeats inside the Catch and falls through to the outermost handler.
                Dim rptname As String = ListOfSheetNames(nme)
                Globals.ThisAddIn.Application.ActiveSheet.Name = rptname
            Catch ex As Exception

                Dim rptname As String = ListOfSheetNames(nme)
                Globals.ThisAddIn.Application.ActiveSheet.Name = rptname & Now.Millisecond
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 receives the grid's header texts, with grid column k written to sheet column k
            ' + 1.
            For k = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = DGV_Display.Columns(k).HeaderText.ToString()
            Next

            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet

            Dim missing As Object = System.Reflection.Missing.Value
            With ws
                .Range("A1", missing).EntireRow.Font.Bold = True
                ' Copy the entire DataGridView to the clipboard
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim clipText As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' Replaces whatever the user had on the system clipboard. The clipboard is cleared
                ' again right after the paste.
                Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
                ' The target runs from A2 to row RowCount + 1, so 10 grid rows fill sheet rows 2
                ' to 11.
                .Range("A2" & ":" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, missing).Select()


                .Paste()
                Clipboard.Clear()
            End With
            ' Releases ws after its last use. Every later step goes back through ActiveSheet
            ' instead.
            releaseObject1(ws)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before freezing keeps the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            End With

            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            End With

            With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                .bold = True
            End With

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
            ' long particulars grow taller instead of wider. Each column is selected in turn
            ' because the width test reads Application.Selection.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try


                ' Right-aligns column A, which at this point still holds the table number in both
                ' formats.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Right-aligns columns C to J, where the amounts sit before any column is deleted.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:J2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try


                If (Rb_SummaryFormat.Checked = True) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(("A:A")).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If

            Catch ex As Exception

            End Try

            Try

                ' Re-centres the header row, because the column-wide right alignments above also
                ' reached row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns(If(Rb_SummaryFormat.Checked, "B:I", "C:J")).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try


            GlobalVariable1.EndProgressBar()
            Try
                ' Deletes the temporary file whether or not this run created it. A failed delete
                ' is ignored.
                If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try

                ' Exceptions from these two calls are ignored, so the form still closes.
                Call HormoniseColName()
                Call HormoniseWorksheetName()

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' Closing the form does not end the method, so the Excel settings are still restored
            ' by the lines that follow.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any other failure shows its message, closes the progress bar and restores the
            ' settings. The two lines after End Try restore them again on every path that reaches
            ' the end of the method.
            GlobalVariable1.EndProgressBar()

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
