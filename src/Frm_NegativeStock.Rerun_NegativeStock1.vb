' Builds a negative-stock report for Excel from an XML response. The request text in
' GlobalVariable1.gReSecFld is placed in RequestXML and sent through Response_TallyRequest. The
' ENVELOPE in the reply is parsed, and each DSPACCNAME entry is paired by position with a
' DSPSTKINFO/DSPSTKCL block to add one row to Dgv_Display. The grid is then pasted through the
' clipboard into a new worksheet after the active one, which is formatted and trimmed.
' StartProgressBar opens the run and every exit path calls EndProgressBar, so a new early exit
' must do the same.
Imports System
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Imports System.Drawing.Rectangle
Imports System.Data.Sql
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_NegativeStock
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_NegativeStock1()
        Dim SYear As String = Nothing
        SYear = NSYearStartYear + 1
        Try
            ' The progress bar started here is closed on every return path below, including each
            ' error handler.
            Call GlobalVariable1.STartProgressBar()
            Dim s_value As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' RequestXML must hold the request text before Response_TallyRequest is called,
                ' because the response call takes no arguments.
                GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                s_value = Nothing
                s_value = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Question marks are stripped before parsing. If the response is Nothing,
                    ' Replace throws, the error is swallowed, and the Nothing check further down
                    ' ends the run.
                    s_value = s_value.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only a failure while building or sending the request reaches here.
                ' ScreenUpdating is turned back on so Excel is not left frozen after the early
                ' exit.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB, comparing a string with Nothing also matches an empty string, so both a null
            ' and an empty response end here.
            If s_value = Nothing Then
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Negative Stock: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                Dim xmlAcDoc As XmlDocument = New XmlDocument()
                Try
                    ' The response is first parsed straight from memory. If that fails, it is
                    ' handed to GetNewXMLFile and a fixed file under pfFolderPath is loaded
                    ' instead. If the file load also fails, the outer handler shows the message
                    ' and exits.
                    xmlAcDoc.Load(New StringReader(s_value))
                Catch ex As Exception
                    GetNewXMLFile(s_value)
                    xmlAcDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' The absolute path "/ENVELOPE" matches only a root element of that name, so this
                ' list has at most one node.
                Dim NodeList As XmlNodeList = xmlAcDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim vShort As String = ""
                Dim Arr_Qty As New ArrayList
                Dim vDetail As String = ""
                Dim Arr_Train As New ArrayList
                Dim testVoucher As String = ""
                For Each ac As XmlNode In NodeList
                    ' K counts the DSPACCNAME entries within one envelope and picks which
                    ' closing-stock block belongs to the current name.
                    Dim K As Integer = 0
                    Dim NodeList1 As XmlNodeList = ac.SelectNodes("DSPACCNAME")
                    For Each ac1 As XmlNode In NodeList1
                        testVoucher = ""
                        Try
                            testVoucher = ac1.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim J As Integer = 0
                        ' The stock blocks are read from the envelope, not from the name node, so
                        ' pairing is purely by position. With names A, B and blocks X, Y: for K=0
                        ' only X is used, and for K=1 X is skipped and Y is used. A name with no
                        ' block at its index adds no row.
                        Dim NodeList2 As XmlNodeList = ac.SelectNodes("DSPSTKINFO/DSPSTKCL")
                        For Each ac2 As XmlNode In NodeList2
                            ' Blocks before index K are skipped while J is advanced, so exactly
                            ' one block per name reaches the row-building code.
                            If Not K = J Then
                                J = J + 1
                                Continue For
                            End If
                            Dim vClosingQty As String = Nothing
                            Dim vClosingRate As String = Nothing
                            Dim vClosingValue As String = Nothing
                            Try
                                ' Each field read is wrapped separately, so a missing child node
                                ' leaves that value as Nothing instead of aborting the row.
                                vClosingQty = ac2.SelectSingleNode("DSPCLQTY").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                vClosingRate = ac2.SelectSingleNode("DSPCLRATE").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                vClosingValue = ac2.SelectSingleNode("DSPCLAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            ' GFName is set before any sheet work. It later selects the sheet name
                            ' and also names the worksheet that is deleted when the output turns
                            ' out empty.
                            GlobalVariable1.GFName = "NegativeStock_Custom"
                            Try
                                ' Every cell write targets the last row, which is the one just
                                ' added. A failing cell stays blank without losing the rest of the
                                ' row.
                                Dgv_Display.Rows.Add()
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = testVoucher
                                Catch ex As Exception

                                End Try
                                Try
                                    ' Columns 1 and 2 come from the two lists at index K; an index
                                    ' outside the list is swallowed and the cell stays empty. Both
                                    ' columns are removed from the sheet later.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Arr_Train.Item(K)
                                Catch ex As Exception

                                End Try
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = Arr_Qty.Item(K)
                                Catch ex As Exception

                                End Try
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = vClosingQty
                                Catch ex As Exception

                                End Try
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = vClosingRate
                                Catch ex As Exception

                                End Try
                                Try
                                    ' Nothing also equals "" here, so a missing amount leaves the
                                    ' cell blank. A present amount is shown negated as text, for
                                    ' example "1200.00" becomes "-1200.00".
                                    If Not vClosingValue = "" Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = "-" & vClosingValue
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            ' J must advance after a processed block too, so later blocks fail the
                            ' K = J test for this name.
                            J = J + 1
                        Next
                        ' K advances per name, so the next name takes the next block position.
                        K = K + 1
                    Next
                Next
            Catch ex As Exception
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            If Dgv_Display.RowCount = 0 Then
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Negative Stock: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else
                Dim objSheet As Object
                ' Excel activates a newly added worksheet, so every following ActiveSheet
                ' reference means this new sheet.
                objSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
                                                                          (After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = GFName
                Try
                    ' If the name lookup or the rename fails, the sheet keeps the name Excel gave
                    ' it.
                    Dim ShtName As String = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName
                Catch ex As Exception

                End Try
                Try
                    Call GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                Dim k As Integer
                ' Row 1 gets the grid's header texts, and the data is pasted from row 2 without
                ' headers so the two do not overlap.
                For k = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = Dgv_Display.Columns(k).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    ' The grid's own clipboard text is tab-separated Unicode, which Excel splits
                    ' into cells on paste. This replaces whatever the user had on the clipboard,
                    ' and the clipboard is cleared afterwards.
                    Dim tb As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(tb, TextDataFormat.UnicodeText)
                    ' The target range spans the grid's size below the header. With 6 columns and
                    ' 10 rows this is "A2:F11".
                    .Range("A2" & ":" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & CStr((Dgv_Display.RowCount + 1)), misValue).Select()
                    .Paste()
                    Windows.Forms.Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                With Globals.ThisAddIn.Application.ActiveSheet.Columns("A")
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With
                ' Selecting row 2 before FreezePanes freezes the split above it, so header row 1
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                With Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow
                    .FreezePanes = True
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                    .bold = True
                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim colNo As Object
                ' After autofit, any column wider than 80 is capped at 80 and wrapped, so long
                ' names do not make columns run off the screen.
                For colNo = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNo + 1).entirecolumn.select()
                    If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNo + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNo + 1).select()
                Next
                Try
                    ' Column C is deleted before B. Deleting B first would shift the original C
                    ' into B, so the second delete would remove the wrong column.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete()
                Catch ex As Exception

                End Try

            End If

            ' These letters refer to positions after the two deletes: the first two remaining
            ' columns are left-aligned and the next three are right-aligned.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                ' Header cells are scanned in row 1 up to column 50. Any column headed "Rate" or
                ' "Value" gets the Comma number style.
                For k As Integer = 50 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Next
            Catch ex As Exception

            End Try
            Try
                Call GlobalVariable1.HormoniseColName()
                Call GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Alerts are off so deleting a worksheet does not raise Excel's confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' An empty A1 means the sheet got no headers. The sheet registered under GFName is
                ' then removed and the user is told nothing was found.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty) Then
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete()
                    Call GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Negative Stock: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception

            End Try
            ' Alerts and screen updating are restored whether or not the sheet was deleted.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Call GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' Any error not handled above lands here, ending the progress bar and turning screen
            ' updating back on before the message is shown.
            Call GlobalVariable1.EndProgressBar()
            MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Call GlobalVariable1.EndProgressBar()
        End Try

    End Sub

End Class
