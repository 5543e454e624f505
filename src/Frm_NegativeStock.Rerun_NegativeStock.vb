' Fetches a negative-stock listing from Tally, loads it into the Dgv_Display grid and copies the
' grid onto a new Excel worksheet, which is then formatted. Rerun_NegativeStock runs in one pass:
' it sends the request held in GlobalVariable1.RequestXML through Response_TallyRequest, parses
' the XML reply, adds one grid row per DSPACCNAME entry, then pastes the grid into the sheet
' through the clipboard. State is shared through GlobalVariable1: RequestXML drives the request,
' and GFName, set while rows are added, picks the sheet name and the sheet deleted when nothing
' landed. Every exit path ends the progress bar started at the top.
Imports Microsoft.Office.Interop
Imports System.Net.Http
Imports System.Xml
Imports System.IO
Partial Public Class Frm_NegativeStock
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Most steps swallow their own errors, so one missing node or one failed formatting call does
    ''' not stop the export. Anything that escapes them reaches the outer handler, which ends the
    ''' progress bar and shows the message.
    ''' </summary>
    Public Sub Rerun_NegativeStock()
        Try
            GlobalVariable1.STartProgressBar()

            Dim response As String = Nothing
            GlobalVariable1.RequestXML = Nothing

            ' Only failures while reading gReSecFld or inside Response_TallyRequest reach the
            ' handler below, because the inner Try blocks swallow their own errors.
            Try

                GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                response = Nothing
                response = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Strips every question mark from the reply before parsing. If the request
                    ' returned Nothing, Replace throws and the empty handler leaves response as
                    ' Nothing, which the check below catches.
                    response = response.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB a String compared with Nothing also matches "", so an empty response ends here
            ' too.
            If response = Nothing Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Negative Stock: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            'convert xml to tables 
            Try

                Dim xmlDoc = New System.Xml.XmlDocument()
                Try
                    ' The reply is parsed in memory first. When it is not well-formed XML,
                    ' GetNewXMLFile gets the raw text and the document is loaded from test_Db.XML
                    ' under pfFolderPath instead; a failure there falls to the handler below.
                    xmlDoc.Load(New StringReader(response))
                Catch ex As Exception
                    GetNewXMLFile(response)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try


                ' The XPath is absolute, so only a root element named ENVELOPE matches. Any other
                ' root gives an empty list and no rows.
                Dim elementList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim CRDRName As String = ""
                Dim arCRDRName As New ArrayList
                Dim MKupMKDown As String = ""
                Dim MKupMKDownValue As New ArrayList
                Dim prevparentName As String = ""

                For Each element As XmlNode In elementList
                    ' INdex counts DSPACCNAME entries within one envelope. It is also the position
                    ' of the DSPSTKCL entry paired with the current account.
                    Dim INdex As Integer = 0

                    For Each el As XmlNode In element.SelectNodes("DSPACCNAME")
                        ' Reset for each account so that a missing DSPDISPNAME gives an empty name
                        ' rather than the previous account's name.
                        prevparentName = ""
                        Try
                            prevparentName = el.SelectSingleNode("DSPDISPNAME").InnerText

                        Catch ex As Exception

                        End Try

                        Dim index2 As Integer = 0
                        ' Accounts and stock entries are paired by position: the loop walks all
                        ' DSPSTKCL nodes and skips until index2 equals INdex. For INdex = 2, nodes
                        ' 0 and 1 are skipped, node 2 adds a row and index2 becomes 3, so every
                        ' later node is skipped and each account yields at most one row.
                        For Each el2 As Xml.XmlNode In element.SelectNodes("DSPSTKINFO/DSPSTKCL")
                            If Not (INdex = index2) Then
                                index2 = index2 + 1
                                Continue For
                            End If

                            ' Each value stays Nothing when its child element is absent, because
                            ' SelectSingleNode then returns Nothing and reading InnerText throws
                            ' into an empty handler.
                            Dim DSPCLQTY As String = Nothing
                            Dim DSPCLRATE As String = Nothing
                            Dim DSPCLAMTA As String = Nothing
                            Try
                                DSPCLQTY = el2.SelectSingleNode("DSPCLQTY").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                DSPCLRATE = el2.SelectSingleNode("DSPCLRATE").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                DSPCLAMTA = el2.SelectSingleNode("DSPCLAMTA").InnerText
                            Catch ex As Exception

                            End Try

                            ' Set only when a row is added. The sheet-name lookup and the
                            ' empty-sheet deletion below both read it.
                            GlobalVariable1.GFName = "NegativeStock"
                            Try
                                Dgv_Display.Rows.Add()
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = prevparentName
                                Catch ex As Exception


                                End Try
                                Try
                                    ' Cells 1 and 2 read MKupMKDownValue and arCRDRName by account
                                    ' position, and any failed lookup leaves the cell empty. These
                                    ' grid columns become sheet columns B and C, which are deleted
                                    ' below.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = MKupMKDownValue(INdex)
                                Catch ex As Exception


                                End Try
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = arCRDRName(INdex)
                                Catch ex As Exception


                                End Try


                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DSPCLQTY
                                Catch ex As Exception


                                End Try
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = DSPCLRATE
                                Catch ex As Exception


                                End Try

                                Try
                                    ' VB treats Nothing as equal to "", so a missing or empty
                                    ' amount leaves cell 5 blank. Otherwise a minus sign is
                                    ' prefixed to the text, so 1500.00 becomes -1500.00.
                                    If DSPCLAMTA = "" Then
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = "-" & DSPCLAMTA
                                    End If
                                Catch ex As Exception


                                End Try
                            Catch ex As Exception

                            End Try

                            index2 = index2 + 1 'to move to next pointer



                        Next
                        INdex = INdex + 1 'to move to next pointer

                    Next
                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Checked after parsing, so a reply with no usable entries ends before any worksheet
            ' is created.
            If Dgv_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Negative Stock: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub

            End If

            ' With Before omitted and After set to the active sheet, the new sheet is inserted
            ' right after it and becomes active. Every later ActiveSheet call targets this new
            ' sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim gFNameTmp As String = GlobalVariable1.GFName
            Try
                ' If GFName has no entry in ListOfSheetNames, or Excel rejects the name, the error
                ' is ignored and the sheet keeps Excel's default name.
                Dim WsName As String = GlobalVariable1.ListOfSheetNames(gFNameTmp)
                Globals.ThisAddIn.Application.ActiveSheet.Name = WsName
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets the grid's column headers, one per column. The data goes in from row 2.
            For i = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString

            Next
            Dim vrng As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1")
            vrng.EntireRow.Font.Bold = True ' makes bold header

            ' Headers are left out of the copied text because row 1 already holds them.
            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            Dgv_Display.SelectAll()

            ' The grid selection is taken as tab-separated Unicode text and put on the system
            ' clipboard, so that Excel pastes it as separate cells.
            Dim data As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(data, TextDataFormat.UnicodeText)
            ' The paste target matches the grid size, starting at A2. With 6 columns and 10 rows,
            ' ConvertToLetter(6) and 10 + 1 give A2:F11.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Clipboard.Clear()
            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before freezing keeps the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim index1 As Object

            ' After autofit, caps each used column at width 80 and turns on text wrap for capped
            ' columns, so long text grows downward instead of sideways.
            For index1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, index1 + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then


                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, index1 + 1).entirecolumn.wraptext = True

                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, index1 + 1).select()


            Next

            Try
                ' C is deleted before B so that deleting B cannot shift the original third column
                ' into C. Together the two deletions remove grid columns 1 and 2, leaving the
                ' account name and the DSPCLQTY, DSPCLRATE and DSPCLAMTA values in A to D.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete


            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete


            Catch ex As Exception
            End Try

            Try
                ' After the deletions, A:B holds the name and quantity and is left-aligned. C:E
                ' covers the rate and amount and is right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Scans the header cells from column 50 down to column 1 and applies the Comma
                ' style to any column whose header is exactly Rate or Value. Headers beyond column
                ' 50 are not checked.
                Dim n = 50
                Do While (n >= 1)
                    'Formatting
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(n).Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(n).Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    n -= 1
                Loop


            Catch ex As Exception
            End Try


            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            ' Alerts are off so that the worksheet deletion below happens without Excel's
            ' confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                ' An empty A1 means nothing landed on the new sheet. The worksheet named by GFName
                ' is then deleted and the user is told no records were found.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete()
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Negative Stock: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try

            ' Restored on both outcomes, whether the sheet was kept or deleted.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' Catches any failure from sheet creation, the clipboard copy or formatting that no
            ' inner handler took, and restores screen updating before leaving.
            GlobalVariable1.EndProgressBar()

            MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try

    End Sub

End Class
