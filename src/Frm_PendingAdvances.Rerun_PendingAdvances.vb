' Builds a pending-advances report. It sends the request held in gReSecFld through
' Response_TallyRequest and parses the XML reply into per-field lists. It then fills one
' Dgv_Display row per particulars entry and pastes the grid into a new worksheet of the active
' Excel workbook, which it formats. The grid, GFName, RequestXML and pfFolderPath are form or
' shared state. RequestXML must be set before the request is sent, and GFName must be set before
' the sheet is named or deleted.
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PendingAdvances
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_PendingAdvances()
        Try
            ' Every early exit below calls EndProgressBar before leaving, so the bar started here
            ' never stays running.
            STartProgressBar()
            Dim ResponseData As String = Nothing
            RequestXML = Nothing
            Try
                ' The request field is filled from gReSecFld before Response_TallyRequest runs,
                ' and is first cleared so no earlier request value survives.
                RequestXML = gReSecFld

                ResponseData = Nothing
                ResponseData = Response_TallyRequest()
                Try
                    ' Question marks are stripped from the reply. If ResponseData is Nothing,
                    ' Replace throws, the error is swallowed and the value stays Nothing, so the
                    ' check further down returns.
                    ResponseData = ResponseData.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed request stops the bar, restores screen updating and reports the
                ' connection error before leaving.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End Try
            Try
                ' HttpReplace also runs on the success path here; as above, its failures are
                ' ignored.
                HttpReplace()
            Catch ex As Exception

            End Try
            ' VB treats a Nothing string as equal to an empty string here, so both a Nothing and
            ' an "" reply end the run quietly.
            If (ResponseData = Nothing) Then
                EndProgressBar()
                Return
            End If
            Try
                Dim dooct As New XmlDocument()
                Try
                    ' If the reply is not well-formed XML, it is handed to GetNewXMLFile and the
                    ' document is reloaded from test_Db.XML under pfFolderPath. A failure of that
                    ' reload reaches the outer catch and shows the Pending Advances error.
                    dooct.Load(New StringReader(ResponseData))
                Catch ex As Exception
                    GetNewXMLFile(ResponseData)
                    dooct.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim pa As String = Nothing
                ' DebnAL holds particulars, Credal opening balances, Debal transaction credits,
                ' IsDealerTRad transaction debits and AdCl_All closing balances. Rows are built by
                ' lining these lists up by position.
                Dim DebnAL = New ArrayList()
                Dim opbal As String = Nothing
                Dim opstatustype As String = Nothing
                Dim clbal As String = Nothing
                Dim Credal = New ArrayList()
                Dim Crcl = New ArrayList()
                Dim daldeb = New ArrayList()
                Dim clstatustype As String = Nothing
                Dim Countercol As String = Nothing
                Dim Debit_All As String = Nothing
                Dim AdCl_All = New ArrayList()
                Dim ADcrcl = New ArrayList()
                Dim Adcrd = New ArrayList()
                Dim clbal_Amt As String = Nothing
                Dim IsDealerTRad As ArrayList = New ArrayList()
                Dim amt As String = Nothing
                Dim Debal = New ArrayList()


                ' An absolute path from the document root matches only the root element, so this
                ' yields at most one ENVELOPE node.
                Dim lstinner As XmlNodeList = dooct.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node_aom As XmlNode In lstinner


                    ' Only direct children of ENVELOPE are taken, in document order, so the nth
                    ' particulars entry pairs with the nth entry of each other list.
                    Dim opssubstitle_part As XmlNodeList = node_aom.SelectNodes("TNETSAPENDINGADVANCEPARTICULARS")
                    For Each opssubtitle_part_loop As XmlNode In opssubstitle_part
                        Try
                            pa = opssubtitle_part_loop.InnerText
                            DebnAL.Add(pa)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim OpSubTitleam_Col As Integer = 0
                    Dim OpSubTitleam_rw As Integer = 0

                    Dim lstopbal_SLAm As XmlNodeList = node_aom.SelectNodes("TNETSAPENDINGADVANCEOPBAL")
                    For Each opbal_SLAm_loop As XmlNode In lstopbal_SLAm
                        Try
                            opbal = opbal_SLAm_loop.InnerText
                            Credal.Add(opbal)
                        Catch ex As Exception
                        End Try
                    Next


                    Dim lsttranscreadebit As XmlNodeList = node_aom.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCECREDIT")
                    For Each lsttranscreadebitloop As XmlNode In lsttranscreadebit
                        Try
                            amt = lsttranscreadebitloop.InnerText
                            ' Minus signs are removed, so "-1,200.00" is stored as "1,200.00" and
                            ' the credit column shows unsigned amounts.
                            amt = amt.Replace("-", "")
                            Debal.Add(amt)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim lsttranscreadebit1 As XmlNodeList = node_aom.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCEDEBIT")
                    For Each lsttranscreadebitloop As XmlNode In lsttranscreadebit1
                        Try
                            clbal_Amt = lsttranscreadebitloop.InnerText
                            ' Debit amounts are made unsigned the same way before going into the
                            ' debit column.
                            clbal_Amt = clbal_Amt.Replace("-", "")
                            IsDealerTRad.Add(clbal_Amt)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim lstCLAm_All As XmlNodeList = node_aom.SelectNodes("TNETSAPENDINGADVANCECLBAL")
                    For Each CLAm_All_loop As XmlNode In lstCLAm_All
                        Try
                            clstatustype = CLAm_All_loop.InnerText
                            AdCl_All.Add(clstatustype)
                        Catch ex As Exception
                        End Try
                    Next

                    ' One grid row is appended per particulars element. If another list is
                    ' shorter, indexing it throws ArgumentOutOfRangeException, which is caught,
                    ' leaving that cell blank. For example, three particulars but two closing
                    ' balances gives a third row with no closing balance.
                    For p1 As Integer = 0 To opssubstitle_part.Count - 1
                        Dgv_Display.Rows.Add()

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = DebnAL(p1)
                        Catch ex As Exception
                        End Try

                        Try
                            ' The sign picks the column: "-5000.00" goes to cell 1 (sheet column
                            ' B) and "5000.00" to cell 2 (column C). The minus is stripped later
                            ' in Excel, so only the column position keeps the sign.
                            If Credal(p1).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Credal(p1)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = Credal(p1)
                            End If

                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = Debal(p1)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = IsDealerTRad(p1)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Closing balances split the same way: values with a minus go to cell
                            ' 5 (column F), which is later stripped of minus signs, and the others
                            ' go to cell 6.
                            If AdCl_All(p1).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = AdCl_All(p1)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = AdCl_All(p1)
                            End If
                        Catch ex As Exception

                        End Try

                    Next
                Next

                ' GFName is used below both as the basis for the new sheet's name and as the name
                ' of the sheet deleted when it comes out empty.
                GFName = "PendingAdvances"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Pending Advances: " + ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' With no rows built there is nothing to export, so no worksheet is created.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("Pending Advances: No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End If
            ' The new sheet is added after the active sheet and becomes the active sheet, so every
            ' later ActiveSheet call targets it.
            Dim oBook As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim listoffilename As String = GFName
            Try
                ' Any failure in getting or applying the name is ignored, and the sheet keeps
                ' Excel's default name.
                Dim FName1 As String = ListOfSheetNames(listoffilename)
                Globals.ThisAddIn.Application.ActiveSheet.Name = FName1
            Catch
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 receives the grid's header texts, one per column, starting at column A.
            For cols As Integer = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, cols + 1) = Dgv_Display.Columns(cols).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid body is copied as tab-separated Unicode text without headers and pasted
                ' from A2. The range ends at row RowCount + 1, for example row 11 for 10 grid
                ' rows, because row 1 holds the headers.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim result As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Windows.Forms.Clipboard.SetText(result, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                .Paste()
                ' The clipboard is emptied after the paste, so whatever the user had on it before
                ' the run is gone.
                Windows.Forms.Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column wider than 80 is capped at 80 and wrapped. For example, a width of
            ' 120 becomes 80 with wrapped text, while a width of 30 is left as autofit set it.
            For trz5 As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, trz5 + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, trz5 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, trz5 + 1).select()
            Next
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Columns B to E are right-aligned as amount columns, while column A, the
                ' particulars, stays left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                'For Amount Column
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                ' The Comma number style is applied to all amount columns, B through G.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            ' Alerts are turned off so the replacements below run without Excel dialogs.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                ' Column B holds the opening balances that carried a minus. The minus is removed
                ' here so those amounts show unsigned, with the column marking their side.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
                ' Column F likewise holds minus-signed closing balances, which are made unsigned
                ' here.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Try
                ' Column and sheet name harmonising run after the data is in place, and any
                ' failure there is ignored.
                HormoniseColName()
                HormoniseWorksheetName()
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
            ' Alerts stay off around the delete below, so Excel asks for no confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' If A1 ended up empty, the sheet looked up by GFName is deleted and the user is
                ' told no records were found. A failed lookup or delete is ignored.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    EndProgressBar()
                    MessageBox.Show("Pending Advances: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try
            ' Alerts and screen updating are restored on the normal path before the bar is
            ' stopped.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            EndProgressBar()
        Catch ex As Exception
            ' Any other failure stops the bar, reports the message and restores screen updating.
            EndProgressBar()
            MessageBox.Show("Pending Advances: " + ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Exit Sub

        End Try
    End Sub
End Class
