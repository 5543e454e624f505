' Gets a GST rate listing as an XML string from Response_TallyRequest, rewrites some tags with
' literal replacements, parses the result and fills DGV_Display with one row per rate entry. The
' grid is then copied onto a new Excel worksheet. Data pass from the response string into separate
' per-tag ArrayLists that are read by the same index, then from the grid to the sheet through the
' Windows clipboard. Excel screen updating and alerts are switched off at the start, and every
' exit path switches them back on. The form's radio buttons choose which count column is read and
' which sheet name key is used, and the form closes itself only after a successful export.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_GSTRates1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass using the form's controls. DGV_Display's nine columns are
    ''' filled by position: 0 GSTRATENAME, 1 the count tag, 2 GSTAPPLFROM, 3 GSTHSNCODE, 4
    ''' GSTTAXTYPE, and 5 to 8 IGSTRATE, CGSTRATE, SGSTRATE and GSTADDITIONALCESS.
    ''' </summary>
    Public Sub GSTRates1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The progress bar starts before the date check, so that check has to end the bar
            ' itself.
            STartProgressBar()
            ' Only the date parts are compared, so equal start and end days pass. A start later
            ' than the end stops before any request, and this exit restores the Excel flags itself
            ' because it leaves before the outer handler runs.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                EndProgressBar()
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Dim Response As String = Nothing
            Dim TDate As String
            ' RequestXML is cleared and then set from gReSecFld before Response_TallyRequest is
            ' called; if reading gReSecFld throws, it stays Nothing.
            RequestXML = Nothing
            Dim sC1 As String = Nothing
            If Rb_Rate_wise.Checked = True Then sC1 = "Yes" Else If Rb_Group_wise.Checked = True Then sC1 = "No"

            ' Only Response_TallyRequest can raise into this handler, because each other step here
            ' has its own empty Catch; a failure there ends the export with a connection error
            ' message.
            Try
                Try
                    RequestXML = gReSecFld
                Catch ex As Exception
                End Try

                Response = Nothing

                Response = Response_TallyRequest()

                Try
                    ' Strips every question mark from the reply. If the request returned Nothing,
                    ' Replace throws, the empty Catch leaves Response as Nothing, and the check
                    ' further down turns that into a silent exit.
                    Response = Response.Replace("?", "")
                Catch ex As Exception
                End Try

                Try

                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try

                HttpReplace()
            Catch : End Try

            ' Both branches apply the same six literal rewrites in the same order; the radio
            ' choice matters only later, when the count column is read. The rewrites rename the
            ' two source row tags to GSTRATENAME and insert empty sibling elements. Rows are later
            ' built by position i across separate tag lists, so an empty element yields a blank
            ' cell where a missing one would shift every later value up one row.
            If Rb_Rate_wise.Checked = True Then
                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTMASTERSTKGRPDISPLAY>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    ' This must run before the closing-tag rename below, since it anchors on
                    ' </GSTMASTERSTKGRPDISPLAY>. Afterwards each group entry carries an empty
                    ' GSTITEMOFGRPRATECOUNT.
                    str = RegexObj.Replace(str, "</GSTMASTERSTKGRPDISPLAY><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("<GSTMASTERSTKGRPDISPLAY>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "<GSTRATENAME>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTMASTERSTKGRPDISPLAY>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "</GSTRATENAME>")
                    Response = str
                Catch ex As Exception
                End Try

                '-----------------------------------------------------------------------

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTITEMOFRATECOUNT>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    ' Each existing </GSTITEMOFRATECOUNT> is followed by seven empty placeholder
                    ' elements, one for each later grid column. This runs before the next rewrite,
                    ' so the empty GSTITEMOFRATECOUNT added there gets no placeholders.
                    str = RegexObj.Replace(str, "</GSTITEMOFRATECOUNT><GSTAPPLFROM></GSTAPPLFROM><GSTHSNCODE></GSTHSNCODE><GSTTAXTYPE></GSTTAXTYPE><IGSTRATE></IGSTRATE><CGSTRATE></CGSTRATE><SGSTRATE></SGSTRATE><GSTADDITIONALCESS></GSTADDITIONALCESS>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTMASTERITEMSRATE>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    ' For one entry, <GSTMASTERITEMSRATE>x</GSTMASTERITEMSRATE> gains a trailing
                    ' <GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT> here. The two renames below then
                    ' turn it into
                    ' <GSTRATENAME>x</GSTRATENAME><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>.
                    str = RegexObj.Replace(str, "</GSTMASTERITEMSRATE><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("<GSTMASTERITEMSRATE>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "<GSTRATENAME>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTMASTERITEMSRATE>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "</GSTRATENAME>")
                    Response = str
                Catch ex As Exception
                End Try

            ElseIf Rb_Group_wise.Checked = True Then
                ' Same sequence as the rate-wise branch. If neither radio button is checked, no
                ' rewrite runs and the raw tags reach the parser unchanged.
                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTMASTERSTKGRPDISPLAY>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "</GSTMASTERSTKGRPDISPLAY><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("<GSTMASTERSTKGRPDISPLAY>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "<GSTRATENAME>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTMASTERSTKGRPDISPLAY>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "</GSTRATENAME>")
                    Response = str
                Catch ex As Exception
                End Try

                '-----------------------------------------------------------------------

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTITEMOFRATECOUNT>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "</GSTITEMOFRATECOUNT><GSTAPPLFROM></GSTAPPLFROM><GSTHSNCODE></GSTHSNCODE><GSTTAXTYPE></GSTTAXTYPE><IGSTRATE></IGSTRATE><CGSTRATE></CGSTRATE><SGSTRATE></SGSTRATE><GSTADDITIONALCESS></GSTADDITIONALCESS>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTMASTERITEMSRATE>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "</GSTMASTERITEMSRATE><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("<GSTMASTERITEMSRATE>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "<GSTRATENAME>")
                    Response = str
                Catch ex As Exception
                End Try

                Try
                    Dim str = Response
                    Dim RegexObj As New System.Text.RegularExpressions.Regex("</GSTMASTERITEMSRATE>", System.Text.RegularExpressions.RegexOptions.Compiled)
                    str = RegexObj.Replace(str, "</GSTRATENAME>")
                    Response = str
                Catch ex As Exception
                End Try
            End If

            ' VB string equality treats Nothing and "" alike, so an empty reply also ends here,
            ' with no message shown.
            If Response = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim str = Response

                ' Removes encoded carriage returns, line feeds and &quot; entities from the text;
                ' the combined CR LF form is listed first, but every alternative is removed either
                ' way.
                Dim RegexObj As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                str = RegexObj.Replace(str, "")

                Response = str

            Catch ex As Exception
            End Try


            Try
                Dim xmlDoc As New Xml.XmlDocument()

                Try
                    ' If parsing fails, the same text is passed to GetNewXMLFile and test_Db.XML
                    ' under pfFolderPath is loaded instead. If that load also fails, the outer
                    ' Catch reports the message; the file is deleted once the sheet is built.
                    xmlDoc.Load(New System.IO.StringReader(Response))
                Catch ex As Exception

                    GetNewXMLFile(Response)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                Dim xmlnode As Xml.XmlNodeList
                ' The absolute path matches only a root element named ENVELOPE, so a document with
                ' any other root gives no rows and ends in the no-records message.
                xmlnode = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each xmhelp As Xml.XmlNode In xmlnode

                    ' Only direct children named GSTRATENAME are taken, and their count fixes how
                    ' many grid rows this envelope produces.
                    Dim xmlnodes2 As Xml.XmlNodeList = xmhelp.SelectNodes("GSTRATENAME")
                    Dim Bill_storage2 As String = Nothing
                    Dim ledgerarray_storage2 As New ArrayList()
                    ' An empty GSTRATENAME still adds an entry, because its InnerText is an empty
                    ' string, so positions stay aligned.
                    For Each xmnode2 As Xml.XmlNode In xmlnodes2
                        Try
                            Bill_storage2 = xmnode2.InnerText
                            ledgerarray_storage2.Add(Bill_storage2)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim appearance_Storage2 As String = Nothing
                    Dim appearance_Storage3 As String = Nothing
                    Dim ledgerarray_storage3 As New ArrayList()
                    Dim ledgerarray_storage4 As New ArrayList()

                    Try
                        ' For rate-wise the count list comes from GSTITEMOFRATECOUNT, for
                        ' group-wise from GSTITEMOFGRPRATECOUNT, matching the empty elements
                        ' inserted by the rewrites.
                        If Rb_Rate_wise.Checked = True Then
                            Dim xmlnodes3 As Xml.XmlNodeList = xmhelp.SelectNodes("GSTITEMOFRATECOUNT")
                            For Each xmnode4 As Xml.XmlNode In xmlnodes3
                                Try
                                    appearance_Storage2 = xmnode4.InnerText
                                    ledgerarray_storage4.Add(appearance_Storage2)
                                Catch ex As Exception
                                End Try
                            Next

                        ElseIf Rb_Group_wise.Checked = True Then
                            Dim xmlnodes3 As Xml.XmlNodeList = xmhelp.SelectNodes("GSTITEMOFGRPRATECOUNT")
                            For Each xmnode4 As Xml.XmlNode In xmlnodes3
                                Try
                                    appearance_Storage3 = xmnode4.InnerText
                                    ledgerarray_storage3.Add(appearance_Storage3)
                                Catch ex As Exception
                                End Try
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                    ' This and each field list below is built the same way, in document order
                    ' across the whole envelope rather than per rate entry, which is why alignment
                    ' depends on the inserted placeholders.
                    Dim xmlnodes4 As Xml.XmlNodeList = xmhelp.SelectNodes("GSTAPPLFROM")
                    Dim Other_Particulars_storage_1 As String = Nothing
                    Dim Other_Particulars_storage As New ArrayList()
                    For Each xmnode4 As Xml.XmlNode In xmlnodes4
                        Try
                            Other_Particulars_storage_1 = xmnode4.InnerText
                            Other_Particulars_storage.Add(Other_Particulars_storage_1)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xmlnodes5 As Xml.XmlNodeList = xmhelp.SelectNodes("GSTHSNCODE")
                    Dim GstHSN_storage_1 As String = Nothing
                    Dim GstHSN_storage As New ArrayList()
                    For Each xmnode4 As Xml.XmlNode In xmlnodes5
                        Try
                            GstHSN_storage_1 = xmnode4.InnerText
                            GstHSN_storage.Add(GstHSN_storage_1)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xmlnodes6 As Xml.XmlNodeList = xmhelp.SelectNodes("GSTTAXTYPE")
                    Dim GstTax_storage_1 As String = Nothing
                    Dim GstTax_storage As New ArrayList()
                    For Each xmnode6 As Xml.XmlNode In xmlnodes6
                        Try
                            GstTax_storage_1 = xmnode6.InnerText
                            GstTax_storage.Add(GstTax_storage_1)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xmlnodes7 As Xml.XmlNodeList = xmhelp.SelectNodes("IGSTRATE")
                    Dim IGSTRATE_storage_1 As String = Nothing
                    Dim IGSTRATE_storage As New ArrayList()
                    For Each xmnode7 As Xml.XmlNode In xmlnodes7
                        Try
                            IGSTRATE_storage_1 = xmnode7.InnerText
                            IGSTRATE_storage.Add(IGSTRATE_storage_1)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xmlnodes8 As Xml.XmlNodeList = xmhelp.SelectNodes("CGSTRATE")
                    Dim CGSTRATE_storage_1 As String = Nothing
                    Dim CGSTRATE_storage As New ArrayList()
                    For Each xmnode8 As Xml.XmlNode In xmlnodes8
                        Try
                            CGSTRATE_storage_1 = xmnode8.InnerText
                            CGSTRATE_storage.Add(CGSTRATE_storage_1)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xmlnodes9 As Xml.XmlNodeList = xmhelp.SelectNodes("SGSTRATE")
                    Dim SGSTRATE_storage_1 As String = Nothing
                    Dim SGSTRATE_storage As New ArrayList()
                    For Each xmnode9 As Xml.XmlNode In xmlnodes9
                        Try
                            SGSTRATE_storage_1 = xmnode9.InnerText
                            SGSTRATE_storage.Add(SGSTRATE_storage_1)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xmlnodes10 As Xml.XmlNodeList = xmhelp.SelectNodes("GSTADDITIONALCESS")
                    Dim GSTADDITIONALCESS_storage_1 As String = Nothing
                    Dim GSTADDITIONALCESS_storage As New ArrayList()
                    For Each xmnode10 As Xml.XmlNode In xmlnodes10
                        Try
                            GSTADDITIONALCESS_storage_1 = xmnode10.InnerText
                            GSTADDITIONALCESS_storage.Add(GSTADDITIONALCESS_storage_1)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Row i takes element i of every list. A shorter list raises an index error
                    ' inside its own Try and leaves that cell blank, and entries beyond the
                    ' GSTRATENAME count are never shown. For example, 3 rate names and 2 HSN codes
                    ' give three rows with the third HSN cell empty.
                    For i = 0 To xmlnodes2.Count - 1

                        ' Each new row is the last one, so RowCount - 1 addresses it in every cell
                        ' write below.
                        DGV_Display.Rows.Add()

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ledgerarray_storage2(i)
                        Catch ex As Exception
                        End Try

                        Try
                            If Rb_Rate_wise.Checked = True Then
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgerarray_storage4(i)
                            ElseIf Rb_Group_wise.Checked = True Then
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgerarray_storage3(i)
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Other_Particulars_storage(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = GstHSN_storage(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = GstTax_storage(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = IGSTRATE_storage(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = CGSTRATE_storage(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = SGSTRATE_storage(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = GSTADDITIONALCESS_storage(i)
                        Catch ex As Exception
                        End Try

                    Next
                Next

                ' GFName keeps its previous value when neither option is checked; it is the key
                ' passed to ListOfSheetNames for the new sheet's name.
                If Rb_Details.Checked = True Then
                    GFName = "GSTRate_Details"
                ElseIf Rb_Summary.Checked = True Then
                    GFName = "GSTRate_Summary"
                End If

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            TDate = Nothing

            ' Rows are added only in the loop above, so zero here means no GSTRATENAME entries
            ' were found.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            ' The sheet is placed right after the sheet that was active, and Excel activates the
            ' added sheet, which is why every later write goes through ActiveSheet.
            Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sFileName As String
            sFileName = GFName

            Try
                ' A failed lookup or rename is ignored, and the sheet keeps the name Excel gave
                ' it.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(sFileName)
            Catch : End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            For C = 0 To DGV_Display.Columns.Count - 1
                ' Excel cells are 1-based, so grid column C goes to sheet column C + 1 in the
                ' header row.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1) = DGV_Display.Columns(C).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Header text is excluded because row 1 already holds the headers; the grid text
                ' copied below is tab separated, one line per row.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                DGV_Display.SelectAll()
                ' SelectAll makes GetClipboardContent cover every cell, and the Unicode text is
                ' put on the clipboard so the sheet's Paste below drops it at the selected range.
                Dim S As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(S, TextDataFormat.UnicodeText)

                ' Data start at row 2, so the last row is RowCount + 1. Since + binds tighter than
                ' &, 5 grid rows give a range ending in row 6, in the column named by
                ' ConvertToLetter. The clipboard is emptied after the paste.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                System.Windows.Forms.Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before turning on FreezePanes freezes everything above it, keeping
            ' the header row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Columns wider than 80 after autofit are capped at 80 and wrapped; the loop covers
            ' each column of the used range.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:I2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                ' Row 1 is re-centered because the whole-column alignments just applied also
                ' reached the header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            EndProgressBar()

            Try
                ' Removes the file the XML fallback may have loaded; a failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try

                ' Runs after the sheet is filled and formatted; any exception from either call is
                ' ignored.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes only on this success path; every earlier exit leaves it open.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Catches failures from the sheet insert, header writes, clipboard and paste steps,
            ' which have no handler of their own.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        ' Reached after the success path and after the Catch above, so the flags end up on
        ' whenever the Try is left without Exit Sub.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
