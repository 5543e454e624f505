' Fetches a response from a shared request helper, parses it as XML into the Dgv_Display grid,
' then copies that grid through the clipboard onto a new Excel worksheet and formats it. The XML
' path gathers three sibling element lists under the ENVELOPE root and pairs them by position into
' grid rows. The Excel path depends on the new sheet staying the active sheet, because every later
' step goes through ActiveSheet. Each early exit stops the progress bar and turns Excel screen
' updating back on before returning, and the outer catch also restores DisplayAlerts.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_Cashwithdraw
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_Cashwithdraw1()
        Dim aURL As String
        Dim ResponseXML As String
        Dim CurrentYear As String
        Try
            Try
                GFName = "Tally_CashWithdrawls"
                GlobalVariable1.STartProgressBar()
                aURL = Nothing
                GlobalVariable1.RequestXML = Nothing
                ResponseXML = Nothing
                CurrentYear = CDbl(CashStartYear) + 1
                Try
                    ' The shared RequestXML field is filled before Response_TallyRequest is
                    ' called, so the request is staged first.
                    GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                    aURL = Nothing
                    aURL = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Every question mark is removed from the response before parsing. If the
                        ' response is Nothing, Replace throws, the inner catch ignores it, and
                        ' aURL stays Nothing for the check below.
                        aURL = aURL.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Only a failure of the request call itself reaches this point. It is reported
                    ' as a connection error and the run ends before anything is parsed or written.
                    GlobalVariable1.EndProgressBar()
                    System.Windows.Forms.MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' In Visual Basic, comparing a String with Nothing is also true for an empty
                ' string. An empty response therefore ends the run here too, with no message
                ' shown.
                If aURL = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If
                Try
                    Dim xmlDoc As New XmlDocument()
                    Try
                        ' The text is first parsed in memory. If it is not well-formed,
                        ' GetNewXMLFile is called with the raw text and the document is loaded
                        ' from a fixed file under pfFolderPath instead.
                        xmlDoc.Load(New StringReader(aURL))
                    Catch ex As Exception
                        GetNewXMLFile(aURL)
                        xmlDoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The absolute path matches only the document root, and only when the root is
                    ' named ENVELOPE. With any other root name, no rows are added and the run ends
                    ' with the no-records message.
                    Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                    For Each node As XmlNode In nodes
                        ' The three lists are filled separately from same-named children and are
                        ' later joined only by their position, so the Nth particulars entry is
                        ' paired with the Nth amount and the Nth voucher value.
                        Dim A1Nodes As XmlNodeList = node.SelectNodes("TNETSACDBAUDITPARTICULARS")
                        Dim A As String = Nothing
                        Dim Alist As New ArrayList()
                        For Each nodekid As XmlNode In A1Nodes
                            Try
                                A = nodekid.InnerText()
                                Alist.Add(A)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim B1Nodes As XmlNodeList = node.SelectNodes("TNETSACDBAUDITTOTALAMT")
                        Dim B As String = Nothing
                        Dim Blist As New ArrayList()
                        For Each nodekid As XmlNode In B1Nodes
                            Try
                                B = nodekid.InnerText()
                                Blist.Add(B)
                            Catch ex As Exception
                            End Try
                        Next


                        Dim C1Nodes As XmlNodeList = node.SelectNodes("TNETSACDBAUDITTOTALVCH")
                        Dim C As String = Nothing
                        Dim Clist As New ArrayList()
                        For Each nodekid As XmlNode In C1Nodes
                            Try
                                C = nodekid.InnerText()
                                Clist.Add(C)
                            Catch ex As Exception
                            End Try
                        Next

                        ' The particulars count sets the number of rows. If the amount or voucher
                        ' list is shorter, Item throws and the per-cell catch leaves that cell
                        ' blank. For example, with 3 particulars and 2 amounts, the third row has
                        ' an empty second column.
                        For countrecord As Integer = 0 To A1Nodes.Count - 1
                            Dgv_Display.Rows.Add()
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = Alist.Item(countrecord)
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Blist.Item(countrecord)
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = Clist.Item(countrecord)
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    System.Windows.Forms.MessageBox.Show(GFName + ex.Message, "eCAAT", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                System.Windows.Forms.MessageBox.Show(GFName + ex.Message, "eCAAT", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' This is also set at the start of the run, so error messages raised above start
            ' with this report's name.
            GFName = "Tally_CashWithdrawls"
            ' This check comes before the worksheet is created, so an empty result never leaves a
            ' blank sheet behind.
            If Dgv_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                System.Windows.Forms.MessageBox.Show(GFName + ": No records meet the criteria", "eCAAT", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' The sheet is added after the currently active sheet and becomes active, which is why
            ' all the later formatting reaches it through ActiveSheet.
            Dim aa = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim newSheets As String = GFName

            Try
                ' If the name lookup or the rename fails, the sheet keeps the default name Excel
                ' gave it.
                Dim shName As String = GlobalVariable1.ListOfSheetNames(newSheets)
                Globals.ThisAddIn.Application.ActiveSheet.Name = shName
            Catch
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try


            ' Row 1 receives the grid's column header texts, so the paste below starts at row 2
            ' and excludes headers.
            For Col = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = Dgv_Display.Columns(Col).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet

                .Range("A1", misValue).EntireRow.Font.Bold = True

                With Dgv_Display
                    ' Headers are left out of the copied text because row 1 already holds them.
                    ' SelectAll makes GetClipboardContent return every cell.
                    .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    .SelectAll()
                End With
                Dim clipObj As String
                clipObj = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(clipObj, TextDataFormat.UnicodeText)
                ' The + binds tighter than &, so the row count is incremented before
                ' concatenation. For example, 3 columns and 5 rows give the target range A2:C6.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).select()
                .Paste()

                ' The clipboard is cleared after the paste so the grid text does not stay on it.
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            ' Row 2 is selected first because FreezePanes freezes everything above the selected
            ' row, which keeps the header row fixed while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap its text, so
            ' long particulars stay readable without stretching the sheet.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next i
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Column A stays left-aligned for the text entries, while columns B through E are
                ' right-aligned for their figures.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try


            Try
                ' The Comma number style is applied to the two numeric columns, which hold the
                ' amount and voucher values taken from the XML.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select
            Catch ex As Exception
            End Try
            Try
                ' Any failure in these two calls is ignored, so the sheet is kept as it already
                ' stands.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Alerts are turned off so that the Delete below runs without Excel asking for
            ' confirmation. Both flags are turned back on after the check.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                ' An empty A1 at this point means the header row did not survive. The sheet is
                ' looked up by the report name, and if no sheet has that name the lookup throws
                ' and the catch leaves the sheet in place.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete
                    GlobalVariable1.EndProgressBar()
                    System.Windows.Forms.MessageBox.Show(GFName + ": No Records Found", "eCAAT", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Any error not handled above ends up here. Both Excel flags are restored so the
            ' application is not left with updating or alerts switched off.
            GlobalVariable1.EndProgressBar()
            System.Windows.Forms.MessageBox.Show(GFName + ex.Message, "eCAAT", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

End Class
