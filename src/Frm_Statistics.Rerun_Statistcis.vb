' Fetches a statistics response, turns it into rows of name and value, and writes them to a new
' Excel worksheet. Response_TallyRequest returns the response text, which is cleaned and reshaped
' with regular expressions so that each STATNAME sits inside its own STAT element. The text is
' then parsed with XmlDocument and its rows go into one of three grids, chosen by the shared
' GlobalVariable1.GFName. The rows are copied through the clipboard into a sheet inserted after
' the active one, where a checkbox filter removes rows and the sheet is formatted. Shared state
' lives in GlobalVariable1 (RequestXML, GFName, pfFolderPath), and the progress bar is started
' before anything else runs.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Statistics
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the request, parse and sheet-building steps in order on the UI thread. The three GFName
    ''' blocks each need ChkData already cleaned by the steps above them, and each needs its own
    ''' grid and checkbox. An error inside a block's parsing stage ends the whole method with a
    ''' message box. Errors in most single formatting steps are swallowed so that the rest of the
    ''' sheet still gets built.
    ''' </summary>
    Public Sub Rerun_Statistcis()
        Try
            ' Every early Exit Sub below calls EndProgressBar before it leaves, and each of the
            ' three blocks ends the bar once it finishes formatting.
            GlobalVariable1.STartProgressBar()
            Dim ChkData As String = Nothing
            ' RequestXML is cleared and then filled from gReSecFld just before
            ' Response_TallyRequest is called. That call takes no argument, so any request text it
            ' needs must come from shared fields like this one.
            GlobalVariable1.RequestXML = Nothing
            Try
                GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                ChkData = Nothing
                ' Only a failure in these three lines reaches the connection-error catch below.
                ' The nested Try blocks around Replace and HttpReplace swallow their own
                ' exceptions.
                ChkData = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every literal question mark is stripped from the response before parsing.
                    ' When ChkData is Nothing this Replace throws and the error is ignored, so
                    ' Nothing carries on to the emptiness check further down.
                    ChkData = ChkData.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                ' A failed request ends the progress bar, turns screen updating back on and shows
                ' the error text. The method then leaves without touching any grid or sheet.
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                ' HttpReplace runs again here even if the earlier call inside the request block
                ' succeeded, and its errors are ignored in the same way.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            Try
                Dim s2 As String = ChkData
                ' This pass and the next wrap every STATNAME element in a STAT element, so
                ' "<STATNAME>Sales</STATNAME>" becomes "<STAT><STATNAME>Sales</STATNAME></STAT>".
                ' The parser finds names only through STAT, so both passes must run. Opening and
                ' closing tags are replaced separately, so the wrappers nest correctly only when
                ' the response's STATNAME tags are properly paired.
                Dim rx2 As New Regex("<STATNAME>", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim result As String
                result = rx2.Replace(s2, "<STAT><STATNAME>")
                ChkData = result
            Catch ex As Exception
            End Try
            Try
                Dim s2 As String = ChkData
                Dim rx2 As New Regex("</STATNAME>", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim result As String
                result = rx2.Replace(s2, "</STATNAME></STAT>")
                ChkData = result
            Catch ex As Exception
            End Try
            ' In VB a String compared with = Nothing is also True for "", so a missing or empty
            ' response ends the run here with no message and no sheet.
            If ChkData = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim s2 As String = ChkData
                ' The combined CR+LF entity is listed first so a pair is removed as one match.
                ' "A&#13;&#10;B" becomes "AB". &quot; entities are removed too, so quotes vanish
                ' from names.
                Dim rx2 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim result As String
                result = rx2.Replace(s2, "")
                ChkData = result
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is not allowed in XML 1.0 text, so it is turned into a space before
                ' XmlDocument.Load sees it. The Gr0 and All blocks repeat the same substitution on
                ' the same text.
                ChkData = ChkData.Replace(Chr(05), " ")
            Catch ex As Exception
            End Try
            '************Tally Gateway, Custom******************
            If GlobalVariable1.GFName = "Sts_Active_0_" Or GlobalVariable1.GFName = "Sts_Custom_0_" Then
                ' This block runs for the two _0_ names. It fills only DGV_Display, and only
                ' Chk_Equal decides which values survive onto the sheet.
                Try
                    Dim ds As New XmlDocument
                    Try
                        ' Parsing straight from the string is tried first. If that throws,
                        ' GetNewXMLFile is called with the same text and the document is loaded
                        ' from test_Db.XML under pfFolderPath. If that load fails too, the catch
                        ' below shows the message and leaves. The tail of the method deletes that
                        ' file.
                        ds.Load(New StringReader(ChkData))
                    Catch ex As Exception
                        GetNewXMLFile(ChkData)
                        ds.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The path is absolute, so it returns the root only when the root element is
                    ' named ENVELOPE. Any other root gives an empty list, no rows, and the "No
                    ' Records meet the Criteria" message.
                    Dim nodes As XmlNodeList = ds.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim ws_name As String = ""
                    For Each parentNode As XmlNode In nodes

                        Dim tnodes As Integer = 0
                        ' SelectNodes("STAT") finds only wrappers that are direct children of
                        ' ENVELOPE, which holds only where STATNAME sat directly under the root.
                        ' tnodes is the 0-based position of the current STAT.
                        Dim StatNodes As XmlNodeList = parentNode.SelectNodes("STAT")
                        For Each Statnode As XmlNode In StatNodes
                            Try
                                ' If a STAT has no STATNAME child, the NullReferenceException is
                                ' swallowed and ws_name keeps the previous name. The row is then
                                ' labelled with the name before it.
                                ws_name = Statnode.SelectSingleNode("STATNAME").InnerText
                            Catch ex As Exception
                            End Try
                            Dim nnodes As Integer = 0
                            Try
                                ' All STATVALUE children of ENVELOPE are scanned again for each
                                ' STAT, and nnodes holds the position of each one. The GoTo skips
                                ' every entry except the one at the same position as the current
                                ' STAT, so names [A, B] and values [V0, V1] give rows A-V0 and
                                ' B-V1. A name with no value at its position adds no row.
                                Dim StatvalueNodes As XmlNodeList = parentNode.SelectNodes("STATVALUE")
                                For Each StatvalueNode As XmlNode In StatvalueNodes
                                    If tnodes <> nnodes Then GoTo B1
                                    Dim statDirect As String = Nothing
                                    Dim statCancelled As String = Nothing
                                    Try
                                        ' A missing STATDIRECT or STATCANCELLED throws on
                                        ' InnerText, and the catch leaves the variable as Nothing.
                                        ' The row is still added.
                                        statDirect = StatvalueNode.SelectSingleNode("STATDIRECT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        statCancelled = StatvalueNode.SelectSingleNode("STATCANCELLED").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ws_name
                                        If Chk_Equal.Checked = True Then
                                            ' The text is compared with the number 0 by
                                            ' conversion, so "0" and "0.00" both count as zero.
                                            ' Under Chk_Equal zero values are kept and non-zero
                                            ' ones become "". Rows blank in sheet column B are
                                            ' deleted later, so only zero statistics reach the
                                            ' sheet. With Chk_Equal unchecked, column 1 is never
                                            ' set and every row is removed. If the text is not
                                            ' numeric the comparison throws after the name is
                                            ' written, and that row is dropped as blank too.
                                            If statDirect = 0 Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = statDirect
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                            End If
                                        End If
                                        ' Grid column 2 lands in sheet column C, which is deleted
                                        ' after pasting. STATCANCELLED values therefore show only
                                        ' in the grid.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = statCancelled
                                    Catch ex As Exception
                                    End Try
B1:
                                    ' The label sits before this increment, so skipped entries
                                    ' still advance nnodes and the position match holds for later
                                    ' values.
                                    nnodes = nnodes + 1
                                Next
                            Catch ex As Exception
                            End Try
                            tnodes = tnodes + 1
                        Next
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    Exit Sub
                End Try
                ' GFName is reset from the radio buttons to the Active or Custom form of this
                ' block's name, and it keeps its value if neither button is checked. It then
                ' serves as the ListOfSheetNames key. It stays within this block's pair of names,
                ' so this reset does not by itself make the later block tests match.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.GFName = "Sts_Active_0_"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.GFName = "Sts_Custom_0_"
                End If
                ' Rows that will end up blank in column B still count here. A sheet is therefore
                ' created even when the filter will later remove every data row, leaving only the
                ' header.
                If DGV_Display.RowCount = 0 Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    Exit Sub
                End If
                ' Passing the active sheet as the After argument inserts the new sheet right
                ' behind it. Excel makes the new sheet active, so every ActiveSheet reference
                ' below addresses it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim ChekSheet As String = GlobalVariable1.GFName
                Try
                    ' A failed lookup, or a name Excel refuses such as a duplicate or one over 31
                    ' characters, is ignored, and the sheet keeps Excel's default name.
                    Dim TName As String = GlobalVariable1.ListOfSheetNames(ChekSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & TName
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                For tk As Integer = 0 To DGV_Display.Columns.Count - 1
                    ' Row 1 takes the grid's header texts, so grid column k lands in sheet column
                    ' k+1. That alignment is what lets the later deletes of C and the blank test
                    ' on B work.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, tk + 1) = DGV_Display.Columns.Item(tk).HeaderText.ToString
                Next
                Dim Range As Microsoft.Office.Interop.Excel.Range
                Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1")
                Range.EntireRow.Font.Bold = True
                ' Headers are left out of the copy because row 1 already holds them. With every
                ' cell selected, GetClipboardContent yields the rows as tab-separated lines, and
                ' that text replaces the user's clipboard.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()

                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim s As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                ' The target runs from A2 to the last column's letter in row RowCount+1, which
                ' leaves row 1 for the header. With 3 columns and 10 rows, and ConvertToLetter
                ' giving "C" for 3, the range is A2:C11. Paste with no destination uses the
                ' selection, so Select must come first.
                Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & CStr(DGV_Display.RowCount + 1))
                Range.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                ' The clipboard is emptied right after the paste, so neither the grid text nor
                ' whatever the user had copied before remains on it.
                Clipboard.Clear()
                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before setting FreezePanes freezes everything above it, which
                ' keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Columns are autofitted first. Any column still wider than 80 is then capped at
                ' 80 with wrap on, so a column that autofits to 120 becomes 80 wide and its long
                ' cells wrap. Each width is read through Selection, which is why every column is
                ' selected in turn.
                For column = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).select
                Next
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Only column A, the names, is searched, with alerts off so the Replace raises no
                ' Excel prompt. With xlPart a match inside a cell is replaced, so "Cash ? Bank"
                ' becomes "Cash-Bank" and the spaces around the mark are lost.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' The tilde makes ? a literal question mark rather than Excel's one-character
                ' wildcard, so a name such as "Debit & Credit" keeps its single character.
                Globals.ThisAddIn.Application.Selection.Replace(What:=" ~? ", Replacement:="-", LookAt:=XlLookAt.xlPart,
                                                  SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                                  ReplaceFormat:=False)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Try
                    ' Column C, holding the STATCANCELLED values, goes first. Deleting it does not
                    ' shift column B, which the blank test below reads.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete
                Catch ex As Exception
                End Try
                Try
                    ' Every row blank in column B is deleted, which applies the checkbox filter to
                    ' the sheet; B1 holds a header and is never blank. When no blank cell exists,
                    ' SpecialCells raises an error that is caught here, so every row stays.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Column A is left-aligned and columns B through G are right-aligned whether
                    ' or not they hold data. These whole-column settings also override row 1,
                    ' which is centred again afterwards.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Try
                        ' HormoniseColName and HormoniseWorksheetName run here and again after all
                        ' blocks. Errors from either place are ignored.
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                Try
                    ' Row 1 is centred last because the column-wide alignments above changed the
                    ' header cells too. The selection then returns to A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                ' The progress bar is ended once this block's sheet is done. The file cleanup, the
                ' final calls and the form close below still run afterwards.
                GlobalVariable1.EndProgressBar()
            End If
            '****************Tally Gateway, Custom - Group API
            If GlobalVariable1.GFName = "Sts_Active_Gr0_" Or GlobalVariable1.GFName = "Sts_Custom_Gr0_" Then
                Try
                    ChkData = ChkData.Replace(Chr(05), " ")
                Catch ex As Exception
                End Try
                ' The Gr0 block parses and pairs names and values exactly as the _0_ block does,
                ' but fills DGV_Display1 and is filtered by Chk_Greater.
                Try
                    Dim ds As New XmlDocument
                    Try
                        ds.Load(New StringReader(ChkData))
                    Catch ex As Exception
                        GetNewXMLFile(ChkData)
                        ds.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim nodes As XmlNodeList = ds.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim ws_name As String = ""
                    For Each parentNode As XmlNode In nodes

                        Dim tnodes As Integer = 0
                        Dim StatNodes As XmlNodeList = parentNode.SelectNodes("STAT")
                        For Each Statnode As XmlNode In StatNodes
                            Try
                                ws_name = Statnode.SelectSingleNode("STATNAME").InnerText
                            Catch ex As Exception
                            End Try
                            Dim nnodes As Integer = 0
                            Try
                                Dim StatvalueNodes As XmlNodeList = parentNode.SelectNodes("STATVALUE")
                                For Each StatvalueNode As XmlNode In StatvalueNodes
                                    ' As in the first block, only the STATVALUE whose position
                                    ' equals this STAT's position becomes a row, and the rest jump
                                    ' to B2.
                                    If tnodes <> nnodes Then GoTo B2
                                    Dim statDirect As String = Nothing
                                    Dim statCancelled As String = Nothing
                                    Try
                                        statDirect = StatvalueNode.SelectSingleNode("STATDIRECT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        statCancelled = StatvalueNode.SelectSingleNode("STATCANCELLED").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display1.Rows.Add()
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = ws_name
                                        If Chk_Greater.Checked = True Then
                                            ' Under Chk_Greater the result is the reverse of
                                            ' Chk_Equal: zero values become "" and others are
                                            ' kept, so "0" is dropped from the sheet and "12"
                                            ' stays. With the box unchecked, column 1 stays empty
                                            ' and every row is removed later. Non-numeric text
                                            ' throws here, and the name-only row is dropped as
                                            ' blank.
                                            If statDirect = 0 Then
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = ""
                                            Else
                                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = statDirect
                                            End If
                                        End If
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = statCancelled
                                    Catch ex As Exception
                                    End Try
B2:
                                    nnodes = nnodes + 1
                                Next
                            Catch ex As Exception
                            End Try
                            tnodes = tnodes + 1
                        Next
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                ' GFName is reset to the Active or Custom Gr0 name by the radio buttons and then
                ' used as the sheet-name key.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.GFName = "Sts_Active_Gr0_"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.GFName = "Sts_Custom_Gr0_"
                End If
                ' Checks DGV_Display1, this block's grid. A count that includes rows later blanked
                ' in column B still leads on to a sheet.
                If DGV_Display1.RowCount = 0 Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    Exit Sub
                End If
                ' Inserted after the active sheet, the new sheet becomes the ActiveSheet that
                ' every call below writes to.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim ChekSheet As String = GlobalVariable1.GFName
                Try
                    Dim TName As String = GlobalVariable1.ListOfSheetNames(ChekSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & TName
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                For tk As Integer = 0 To DGV_Display1.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, tk + 1) = DGV_Display1.Columns.Item(tk).HeaderText.ToString
                Next

                Dim Range As Microsoft.Office.Interop.Excel.Range
                Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1")
                Range.EntireRow.Font.Bold = True
                DGV_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display1.SelectAll()

                ' Same clipboard hand-off as the first block, copying DGV_Display1 without
                ' headers.
                Dim dataObj As DataObject = DGV_Display1.GetClipboardContent()
                Dim s As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                ' With 3 columns and 4 rows the paste range is A2:C5. Row 1 is skipped because it
                ' holds the headers written above.
                Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & GlobalVariable1.ConvertToLetter(DGV_Display1.ColumnCount) & CStr(DGV_Display1.RowCount + 1))
                Range.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Clipboard.Clear()
                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Widths over 80 after autofit are capped at 80 and wrapped, column by column
                ' through Selection.
                For column = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).select
                Next
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' " ? " inside a name becomes "-", so "A ? B" turns into "A-B"; alerts stay off
                ' only around this call.
                Globals.ThisAddIn.Application.Selection.Replace(What:=" ~? ", Replacement:="-", LookAt:=XlLookAt.xlPart,
                                                  SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                                  ReplaceFormat:=False)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Try
                    ' The cancelled column is deleted so that only names and the filtered direct
                    ' values remain.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete
                Catch ex As Exception
                End Try
                Try
                    ' Deleting blank-B rows is what removes the zero statistics this block
                    ' filtered out. Having no blank cell raises an error that is ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Try
                        ' The same two calls run again after all blocks, with any errors ignored.
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                ' Ends the progress bar for the Gr0 block before the shared cleanup below.
                GlobalVariable1.EndProgressBar()
            End If

            '****Tally Gateway and Cutom - All****
            If GlobalVariable1.GFName = "Sts_Active_All" Or GlobalVariable1.GFName = "Sts_Custom_All" Then
                Try
                    ChkData = ChkData.Replace(Chr(05), " ")
                Catch ex As Exception
                End Try
                ' The All block parses and pairs exactly as the others do, but fills DGV_Display2
                ' and is governed by Chk_All.
                Try
                    Dim ds As New XmlDocument
                    Try
                        ds.Load(New StringReader(ChkData))
                    Catch ex As Exception
                        GetNewXMLFile(ChkData)
                        ds.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim nodes As XmlNodeList = ds.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim ws_name As String = ""
                    For Each parentNode As XmlNode In nodes

                        Dim tnodes As Integer = 0
                        Dim StatNodes As XmlNodeList = parentNode.SelectNodes("STAT")
                        For Each Statnode As XmlNode In StatNodes
                            Try
                                ws_name = Statnode.SelectSingleNode("STATNAME").InnerText
                            Catch ex As Exception
                            End Try
                            Dim nnodes As Integer = 0
                            Try
                                Dim StatvalueNodes As XmlNodeList = parentNode.SelectNodes("STATVALUE")
                                For Each StatvalueNode As XmlNode In StatvalueNodes
                                    ' Only the STATVALUE at the same position as this STAT is
                                    ' turned into a row, and the others jump to B3.
                                    If tnodes <> nnodes Then GoTo B3
                                    Dim statDirect As String = Nothing
                                    Dim statCancelled As String = Nothing
                                    Try
                                        statDirect = StatvalueNode.SelectSingleNode("STATDIRECT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        statCancelled = StatvalueNode.SelectSingleNode("STATCANCELLED").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display2.Rows.Add()
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = ws_name
                                        ' No numeric comparison happens here, so Chk_All copies
                                        ' the text as it is, "0" included, and non-numeric text
                                        ' cannot throw. Only entries with a missing or empty
                                        ' STATDIRECT come out blank and are removed. With the box
                                        ' unchecked, every row is removed from the sheet.
                                        If Chk_All.Checked = True Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = statDirect
                                        End If
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = statCancelled
                                    Catch ex As Exception
                                    End Try
B3:
                                    nnodes = nnodes + 1
                                Next
                            Catch ex As Exception
                            End Try
                            tnodes = tnodes + 1
                        Next
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                ' GFName is reset to the Active or Custom All name before it is used as the
                ' sheet-name key.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.GFName = "Sts_Active_All"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.GFName = "Sts_Custom_All"
                End If
                ' An empty DGV_Display2 ends the run with a message and no sheet.
                If DGV_Display2.RowCount = 0 Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    Exit Sub
                End If
                ' The sheet is inserted after the active one and becomes active, as in the other
                ' blocks.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim ChekSheet As String = GlobalVariable1.GFName
                Try
                    Dim TName As String = GlobalVariable1.ListOfSheetNames(ChekSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & TName
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                For tk As Integer = 0 To DGV_Display2.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, tk + 1) = DGV_Display2.Columns.Item(tk).HeaderText.ToString
                Next

                Dim Range As Microsoft.Office.Interop.Excel.Range
                Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1")
                Range.EntireRow.Font.Bold = True
                DGV_Display2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display2.SelectAll()

                Dim dataObj As DataObject = DGV_Display2.GetClipboardContent()
                Dim s As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                ' The paste range again starts at A2 and ends at row RowCount+1 in the last grid
                ' column.
                Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & GlobalVariable1.ConvertToLetter(DGV_Display2.ColumnCount) & CStr(DGV_Display2.RowCount + 1))
                Range.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Clipboard.Clear()
                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Column widths are capped at 80 with wrapping, as in the other blocks.
                For column = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).select
                Next
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:=" ~? ", Replacement:="-", LookAt:=XlLookAt.xlPart,
                                                  SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                                  ReplaceFormat:=False)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete
                Catch ex As Exception
                End Try
                Try
                    ' Rows blank in column B are removed, which here drops only entries whose
                    ' STATDIRECT was empty or missing, or all rows when Chk_All is unchecked.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception
                End Try
                ' This block sets alignments without the Hormonise calls inside it. The calls
                ' after the blocks still run for it.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                ' Ends the progress bar for the All block before the shared tail runs.
                GlobalVariable1.EndProgressBar()
            End If

            Try
                ' The temporary XML file is deleted whether or not the fallback load created it,
                ' and a failed delete is ignored. This tail also runs when GFName matched none of
                ' the six names.
                If IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                ' These final calls act on whatever sheet is active at this point. Any error they
                ' raise is ignored.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes before screen updating and alerts are switched back on, and those
            ' two settings are applied after the Close call.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any error not caught inside, such as one from the unguarded paste or formatting
            ' steps, lands here. It shows the message, ends the progress bar and restores screen
            ' updating and alerts, but leaves the form open.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try

    End Sub
End Class
