' Fetches GST table rows through Response_TallyRequest, strips line-break and quote entities from
' the reply, and parses it as XML. It then copies the values into DGV_Display and exports the grid
' to a new, formatted Excel worksheet. Ten sibling element lists under the root are read into
' parallel ArrayLists, and row i of the grid is built from the i-th entry of each list. The shared
' fields RequestXML, GFName and pfFolderPath link this method to helpers defined elsewhere in the
' form. Screen updating and alerts are switched off for the whole run and switched back on at
' every exit.
Imports System.Xml
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions

Partial Public Class Frm_GSTR2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole sequence in order: request, clean, parse, fill the grid, add a sheet, paste,
    ''' format, tidy up. Each early Exit Sub ends the progress bar and restores ScreenUpdating and
    ''' DisplayAlerts itself, because the Try blocks are left before the final restore lines run.
    ''' </summary>
    Sub Rerun_GSTR2()
        ' With redrawing and prompts off, the sheet insertion, paste and the many Select calls
        ' below run without flicker or Excel dialogs. Every path out of the method sets both back
        ' to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            'IF Progressbar has been already called
            STartProgressBar()
            Dim Response As String
            Response = Nothing
            ' RequestXML is a shared field that Response_TallyRequest reads. It is cleared and
            ' then set from gReSecFld before the call, so no earlier request text is sent.
            RequestXML = Nothing
            Try
                RequestXML = gReSecFld
                Response = Nothing
                Response = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws and the empty Catch swallows it. The
                    ' null reply then reaches the vbNullString check below instead of failing
                    ' here.
                    Response = Response.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    ' HttpReplace runs here and again after this block. Errors from both calls are
                    ' ignored, so neither call can stop the run.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only an exception from the request itself lands here. The user is told about the
                ' connection error, the Excel state is restored, and nothing else is done.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            'Related To Tally Prime Incapatibilty- CRM-11647

            Try
                HttpReplace()
            Catch ex As Exception
            End Try


            ' In VB, comparing with vbNullString treats Nothing and "" as equal. So both a missing
            ' reply and an empty one end the run silently, without any message.
            If Response = vbNullString Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                'Search for Character with Excel Charcter
                'I.e. &#13;&#10; as convert in Eol
                Dim str As String = Response
                ' The CR/LF character references and &quot; are removed before parsing, not turned
                ' into line breaks, so "A&#13;&#10;B" becomes "AB" and quote marks vanish from
                ' values.
                Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' If the regex step fails, Response keeps its uncleaned text and parsing goes
                ' ahead with it.
                Dim new_str As String = rgx.Replace(str, "")
                Response = new_str
            Catch ex As Exception

            End Try


            Try
                Dim v As New XmlDocument
                Try
                    ' Loading from a StringReader needs well-formed XML. Any parse error switches
                    ' to the file fallback below.
                    v.Load(New StringReader(Response))
                Catch ex As Exception
                    ' The fallback reads test_Db.XML under pfFolderPath after GetNewXMLFile is
                    ' given the reply. If that load also throws, the outer Catch shows the message
                    ' and exits. The file is deleted near the end of the method whether or not it
                    ' was used.
                    GetNewXMLFile(Response)
                    v.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim ListOfVoucher As XmlNodeList
                ' "/ENVELOPE" is an absolute path, so it matches only the document's root element
                ' and only when that element is named ENVELOPE. The loop therefore runs once or
                ' not at all; a root with another name produces no rows.
                ListOfVoucher = v.DocumentElement.SelectNodes("/ENVELOPE") 'Node Voucherdetails

                'For Each List of Voucher Check
                For Each LoopVoucher As XmlNode In ListOfVoucher
                    'Declaring List of Nodes in Tally
                    Dim ListOfNode As XmlNodeList
                    Dim ListOfNode_1 As XmlNodeList
                    Dim ListOfNode_2 As XmlNodeList
                    Dim ListOfNode_3 As XmlNodeList
                    Dim ListOfNode_4 As XmlNodeList
                    Dim ListOfNode_5 As XmlNodeList
                    Dim ListOfNode_6 As XmlNodeList
                    Dim ListOfNode_7 As XmlNodeList
                    Dim ListOfNode_8 As XmlNodeList
                    Dim ListOfNode_9 As XmlNodeList

                    '1st GSTTABLENUMBER
                    ListOfNode = LoopVoucher.SelectNodes("GSTTABLENUMBER")
                    Dim vchVch As String = Nothing
                    Dim tmp_ListVch As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode
                        Try
                            'get value
                            vchVch = Node.InnerText()
                            ' Values are kept as strings; no number parsing happens anywhere in
                            ' the method.
                            tmp_ListVch.Add(vchVch)
                        Catch ex As Exception
                        End Try
                    Next
                    '2nd GSTVCHPARTICULARS
                    ListOfNode_1 = LoopVoucher.SelectNodes("GSTVCHPARTICULARS")
                    Dim VchDateStr As String = Nothing
                    Dim tmp_ListVchDate As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode_1
                        Try
                            'get value
                            VchDateStr = Node.InnerText()
                            tmp_ListVchDate.Add(VchDateStr)
                        Catch ex As Exception
                        End Try
                    Next

                    '3rd GSTVCHCOUNT
                    ListOfNode_2 = LoopVoucher.SelectNodes("GSTVCHCOUNT")
                    Dim CustomerNameStr As String = Nothing
                    Dim tmp_CustomerName As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode_2
                        Try
                            'get value
                            CustomerNameStr = Node.InnerText()
                            ' The GSTVCHCOUNT text collected here becomes grid column 2.
                            tmp_CustomerName.Add(CustomerNameStr)
                        Catch ex As Exception
                        End Try
                    Next

                    '4th GSTVCHASSESSABLEVALUE
                    ListOfNode_3 = LoopVoucher.SelectNodes("GSTVCHASSESSABLEVALUE")
                    Dim AmtStr As String = Nothing
                    Dim tmp_Amt As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode_3
                        Try
                            'get value
                            AmtStr = Node.InnerText()
                            Try
                                ' Every hyphen is removed, not just a leading minus, so "-1500.00"
                                ' becomes "1500.00". Negative assessable values therefore show as
                                ' positive.
                                AmtStr = AmtStr.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            tmp_Amt.Add(AmtStr)
                        Catch ex As Exception
                        End Try
                    Next

                    '5th GSTVCHIGSTAMOUNT
                    ListOfNode_4 = LoopVoucher.SelectNodes("GSTVCHIGSTAMOUNT")
                    Dim taxamtStr As String = Nothing
                    Dim tmp_taxamt As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode_4
                        Try
                            'get value
                            taxamtStr = Node.InnerText()
                            Try
                                ' The IGST, CGST, SGST, cess, total tax and total invoice lists
                                ' all drop hyphens the same way. Credit-side negatives lose their
                                ' sign before display.
                                taxamtStr = taxamtStr.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            tmp_taxamt.Add(taxamtStr)
                        Catch ex As Exception
                        End Try
                    Next

                    '6th GSTVCHCGSTAMOUNT
                    ListOfNode_5 = LoopVoucher.SelectNodes("GSTVCHCGSTAMOUNT")
                    Dim taxamtStr2 As String = Nothing
                    Dim tmp_taxamt2 As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode_5
                        Try
                            'get value
                            taxamtStr2 = Node.InnerText()
                            Try
                                taxamtStr2 = taxamtStr2.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            tmp_taxamt2.Add(taxamtStr2)
                        Catch ex As Exception
                        End Try
                    Next

                    '7th GSTVCHSGSTAMOUNT
                    ListOfNode_6 = LoopVoucher.SelectNodes("GSTVCHSGSTAMOUNT")
                    Dim taxamtStr3 As String = Nothing
                    Dim tmp_taxamt3 As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode_6
                        Try
                            'get value
                            taxamtStr3 = Node.InnerText()
                            Try
                                taxamtStr3 = taxamtStr3.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            tmp_taxamt3.Add(taxamtStr3)
                        Catch ex As Exception
                        End Try
                    Next

                    '8th GSTVCHADDCESSAMOUNT
                    ListOfNode_7 = LoopVoucher.SelectNodes("GSTVCHADDCESSAMOUNT")
                    Dim taxamtStr4 As String = Nothing
                    Dim tmp_taxamt4 As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode_7
                        Try
                            'get value
                            taxamtStr4 = Node.InnerText()
                            Try
                                taxamtStr4 = taxamtStr4.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            tmp_taxamt4.Add(taxamtStr4)
                        Catch ex As Exception
                        End Try
                    Next

                    '9th GSTVCHTOTALTAXAMOUNT
                    ListOfNode_8 = LoopVoucher.SelectNodes("GSTVCHTOTALTAXAMOUNT")
                    Dim SGSTStr As String = Nothing
                    Dim tmp_ListsGSTvalue As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode_8
                        Try
                            'get value
                            SGSTStr = Node.InnerText()
                            Try
                                ' Column 8 receives GSTVCHTOTALTAXAMOUNT and column 9 receives
                                ' GSTVCHTOTALINVOICEAMOUNT.
                                SGSTStr = SGSTStr.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            tmp_ListsGSTvalue.Add(SGSTStr)
                        Catch ex As Exception
                        End Try
                    Next

                    '10th GSTVCHTOTALINVOICEAMOUNT
                    ListOfNode_9 = LoopVoucher.SelectNodes("GSTVCHTOTALINVOICEAMOUNT")
                    Dim IGSTStr As String = Nothing
                    Dim tmp_ListIGSTvalue As ArrayList = New ArrayList()
                    For Each Node As XmlNode In ListOfNode_9
                        Try
                            'get value
                            IGSTStr = Node.InnerText()
                            Try
                                IGSTStr = IGSTStr.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            tmp_ListIGSTvalue.Add(IGSTStr)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The number of rows comes from the GSTTABLENUMBER count alone. A shorter list
                    ' makes Item(i) throw ArgumentOutOfRangeException, which is swallowed and
                    ' leaves that cell blank. Extra entries in a longer list are never shown. For
                    ' example, 3 table numbers and 2 counts give 3 rows, with column 2 empty in
                    ' the third row.
                    For i = 0 To ListOfNode.Count - 1 Step 1
                        'Adding New Row
                        DGV_Display.Rows.Add()
                        Try
                            ' RowCount - 1 addresses the row just added by Rows.Add, so each Try
                            ' fills one cell of the current row.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value() = tmp_ListVch.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value() = tmp_ListVchDate.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value() = tmp_CustomerName.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value() = tmp_Amt.Item(i)
                        Catch ex As Exception
                        End Try

                        Try

                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value() = tmp_taxamt.Item(i)
                        Catch ex As Exception
                        End Try

                        Try

                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value() = tmp_taxamt2.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value() = tmp_taxamt3.Item(i)
                        Catch ex As Exception
                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value() = tmp_taxamt4.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value() = tmp_ListsGSTvalue.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value() = tmp_ListIGSTvalue.Item(i)
                        Catch ex As Exception
                        End Try

                    Next
                Next
                ' GFName is set only after parsing succeeds. It is the base passed to
                ' ListOfSheetNames when the new sheet is named.
                GFName = "GSTR2_"
            Catch ex As Exception
                ' Parsing errors, including a failed fallback load, end here before any worksheet
                ' is created.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Dim existid As String = Nothing

            ' The check uses the grid's total row count, so it passes as long as the grid holds
            ' any row at all.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            ' The first argument (Before) is omitted and the second (After) is the active sheet,
            ' so the new sheet is inserted directly after it. Excel makes the new sheet active, so
            ' every later ActiveSheet reference points to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Grd_ColName As String = GFName
            Try
                Dim ColumnName As String
                ' Setting a worksheet name that already exists in the workbook throws. The Catch
                ' then retries with the current millisecond appended, e.g. the returned name
                ' followed by 437. If the retry also fails, the error goes to the outer Catch.
                ColumnName = ListOfSheetNames(Grd_ColName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ColumnName
            Catch ex As Exception
                Dim ColumnName As String
                ColumnName = ListOfSheetNames(Grd_ColName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ColumnName & Now.Millisecond
            End Try

            Try
                ' Delimiters runs before the paste, and its errors are ignored.
                Delimiters()
            Catch ex As Exception
            End Try

            ' The header row is written cell by cell from each grid column's HeaderText, in column
            ' order, starting at A1.
            For i As Integer = 0 To (DGV_Display.Columns.Count - 1) Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).value = (DGV_Display.Columns.Item(i).HeaderText.ToString)
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim XL As Object
            XL = xlSheet


            ' Row 1 is made bold here and again further down, after the alignment changes.
            XL.Range("A1", misValue).EntireRow.Font.Bold = True

            ' Leaving headers out means the clipboard holds only tab-separated cell values, one
            ' line per row, which matches a paste starting at A2. The paste target runs from A2 to
            ' the column given by ConvertToLetter for ColumnCount, at row RowCount + 1. For
            ' example, 25 grid rows fill sheet rows 2 through 26.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            Dim clipText As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' The text is placed on the system clipboard as Unicode so that XL.Paste picks it up.
            ' Clipboard.Clear then empties the clipboard once the paste is done.
            Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
            XL.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
            XL.Paste()
            Clipboard.Clear()
            XL = Nothing
            ' The late-bound XL reference is dropped before releaseObject1 is called. The
            ' formatting that follows takes ActiveSheet again from the Application instead of
            ' reusing xlSheet.
            releaseObject1(xlSheet)

            ' Tab colour index 33 is applied to the new sheet, and the first autofit sizes the
            ' columns to the pasted text.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            'CRM-10380
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes keeps row 1 fixed as the header while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Columns are autofitted first and then capped at a width of 80 with wrapping turned
            ' on. A column that autofit made 120 wide ends up at 80 with wrapped cells; narrower
            ' columns are left as they are.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                ' Each column is selected in turn because the width test reads
                ' Selection.ColumnWidth and not the column object itself.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                ' Column A, including its header cell, is right-aligned here, replacing the left
                ' alignment set earlier. Later formatting steps override earlier ones, so the
                ' order of these blocks decides the final look.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' Selecting C2:J2 and widening to entire columns right-aligns columns C through J,
                ' headers included.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:J2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' Row 1 is re-centred last, so headers end up centred even though the column-wide
                ' right alignment above also covered them.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' The built-in "Comma" style is applied to columns D through J. Any failure, for
                ' example a missing style, is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:J").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            ' The progress bar ends before clean-up, so file deletion and the two harmonise calls
            ' run without it.
            EndProgressBar()

            ' Delete File "\WINCER","\T_CAAT","\test_Db.XML"
            Try
                ' The fallback file is removed even when the XML loaded straight from the reply.
                ' Delete errors are ignored.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' HormoniseColName and HormoniseWorksheetName act on the sheet that is active at this
            ' point. An exception in the first call skips the second.
            Try
                ''Harmonise Column Size
                HormoniseColName()
                'Harmonise Sheet Name
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form closes before the Excel flags are restored. The restore lines after this
            ' one and those after the outer Try still run.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any uncaught error from sheet creation, the paste or the grid access ends here with
            ' its message. The new sheet may already exist at that point.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        ' These run after the outer Try on every path that reaches the end of the method,
        ' including success and the outer Catch.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


End Class
