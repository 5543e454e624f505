' Builds a report of per-account closing balances and variances from an XML response and writes it
' to a new Excel worksheet. The request text in GlobalVariable1.gReSecFld is sent through
' Response_TallyRequest, and the cleaned reply is parsed into rows of Dgv_Display. The grid is
' then copied through the clipboard into a worksheet added after the active one. That sheet is
' formatted, some columns are removed, and the form closes. Screen updating is off for the whole
' run and is restored in the Finally block, so every early Exit Sub still turns it back on.
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Periodic
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_Periodic1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim Filename As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Dim fYearTo As String = CStr(PerYearStartYear + 1)
            Try
                ' RequestXML must be set before Response_TallyRequest is called. If the call
                ' throws, the user sees a connection error and the method ends.
                GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                Filename = Nothing
                Filename = GlobalVariable1.Response_TallyRequest()
                Try
                    ' A Nothing reply makes Replace throw here, and that error is swallowed. The
                    ' check below then ends the method.
                    Filename = Filename.Replace("?", "")
                Catch ex As Exception
                End Try
                Try

                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic, comparing a String with Nothing is also true for an empty string,
            ' so both a missing reply and an empty reply stop here without a message.
            If Filename = Nothing Then Exit Sub
            Try
                Dim strr As String = Filename
                Dim rgx As Regex
                ' Encoded CR/LF and &quot; entities are removed before parsing. For example,
                ' "A&#13;&#10;B" becomes "AB".
                Dim myRegExp As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                rgx = New Regex(myRegExp, RegexOptions.Compiled)
                Dim strResult As String = rgx.Replace(strr, "")
                Filename = strResult
            Catch ex As Exception

            End Try
            Try
                Dim Doc As New System.Xml.XmlDocument
                Try
                    ' The reply is parsed from memory first. Only if that parse fails does the
                    ' code call GetNewXMLFile and load test_Db.XML under pfFolderPath. That file
                    ' is deleted near the end of the method.
                    Doc.Load(New System.IO.StringReader(Filename))
                Catch ex As Exception
                    GetNewXMLFile(Filename)
                    Doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The path is absolute, so only a root element named ENVELOPE is matched. Each
                ' TNETSAACCNAME child of it starts one account.
                Dim NodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim columnname As String = ""
                Dim tnetsaaccname As String = ""
                For Each Node1 As XmlNode In NodeList
                    Dim i As Integer = 0
                    Dim NodeList1 = Node1.SelectNodes("TNETSAACCNAME")
                    For Each Node11 As XmlNode In NodeList1
                        tnetsaaccname = ""
                        Try
                            ' SelectSingleNode returns Nothing when TNETSADISPNAME is absent. The
                            ' InnerText call then throws, the error is caught, and the account
                            ' name stays "".
                            tnetsaaccname = Node11.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim j As Integer = 0
                        i = 0
                        ' The balance and variance nodes are siblings of the account node. These
                        ' paths, like the two below, take only the one that follows this account
                        ' name before the next account name, so each account gets its own.
                        Dim NodList = Node11.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBCURRYRBAL][1][self::TNETSATBCURRYRBAL]/TNETSATBCURRYRCLBAL")
                        For Each Node3 As XmlNode In NodList

                            ' Despite its name, this variable and the one below hold the Dr and Cr
                            ' values under the current-year closing node (TNETSATBCURRYRCLDRBAL
                            ' and TNETSATBCURRYRCLCRBAL). A missing Dr node leaves "", while a
                            ' missing Cr node leaves Nothing in its cell.
                            Dim PrevYrClosingByDr As String = ""
                            Dim PrevYrClosingByCr As String = Nothing

                            Try
                                PrevYrClosingByDr = Node3.SelectSingleNode("TNETSATBCURRYRCLDRBAL").InnerText
                            Catch ex As Exception

                            End Try

                            Try
                                PrevYrClosingByCr = Node3.SelectSingleNode("TNETSATBCURRYRCLCRBAL").InnerText

                            Catch ex As Exception

                            End Try

                            Dim nodlst = Node11.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBPREVYRBAL][1][self::TNETSATBPREVYRBAL]/TNETSATBPREVYRCLBAL")
                            For Each Node2 As XmlNode In nodlst
                                ' These hold the previous-year closing Dr and Cr for the same
                                ' account. A missing node leaves "".
                                Dim PrevYrClosingBalDr As String = ""
                                Dim PrevYrClosingBalCr As String = ""
                                Try
                                    PrevYrClosingBalDr = Node2.SelectSingleNode("TNETSATBPREVYRCLDRBAL").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    PrevYrClosingBalCr = Node2.SelectSingleNode("TNETSATBPREVYRCLCRBAL").InnerText
                                Catch ex As Exception

                                End Try

                                Dim nodList1 = Node11.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBVARIANCE][1][self::TNETSATBVARIANCE]")
                                For Each Node4 As XmlNode In nodList1
                                    ' A row is added only when j equals i. The i counter counts
                                    ' previous-year nodes and the j counter every variance node
                                    ' passed; both restart for each account name. So each
                                    ' previous-year pass yields at most one matching variance
                                    ' node.
                                    If i = j Then


                                        Dim VarianceRupees As String = ""
                                        Dim VariancePercent As String = ""
                                        Dim VariancePercen As String = ""
                                        Try
                                            VarianceRupees = Node4.SelectSingleNode("TNETSATBVARIANCEAMT").InnerText

                                        Catch ex As Exception

                                        End Try

                                        Try
                                            VariancePercent = Node4.SelectSingleNode("TNETSATBVARIANCEPERCANTAGE").InnerText
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            VariancePercen = Node4.SelectSingleNode("TNETSATBVARIANCEPERC").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' GFName is the key for the sheet-name lookup after the
                                        ' loop and also the name used when the empty sheet is
                                        ' deleted.
                                        GlobalVariable1.GFName = "PeriodicPayments_Custom"
                                        Try
                                            ' Each value goes into the newly added last row
                                            ' through RowCount - 1. Any exception while filling
                                            ' the row is swallowed, so the row may be left partly
                                            ' filled.
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = (tnetsaaccname)
                                            ' Minus signs are stripped from the Dr value. For
                                            ' example, "-1500.00" becomes "1500.00".
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = (PrevYrClosingByDr.Replace("-", ""))
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = (PrevYrClosingByCr)
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = (PrevYrClosingBalDr)
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = (PrevYrClosingBalCr)

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = VarianceRupees
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = VariancePercent
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = VariancePercen

                                        Catch ex As Exception

                                        End Try
                                    End If
                                    j = j + 1
                                Next
                                i = i + 1
                            Next
                        Next
                    Next
                Next

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Periodic Payments & Receipts: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            ' With no rows, the method stops before any worksheet is created.
            If Dgv_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Periodic Payments & Receipts: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Worksheets.Add makes the new sheet active, so every later ActiveSheet call formats
            ' this sheet.
            Dim objectobject = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim itoname As String = GlobalVariable1.GFName
            Try
                ' If the lookup or the rename fails, the sheet keeps the default name Excel gave
                ' it.
                Dim GetName As String = GlobalVariable1.ListOfSheetNames(itoname)
                Globals.ThisAddIn.Application.ActiveSheet.Name = GetName
            Catch ex As Exception
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 gets the grid's column headers, which is why the grid is copied without header
            ' text below.
            For k = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = Dgv_Display.Columns(k).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                ' GetClipboardContent only returns selected cells, so every cell is selected
                ' first.
                Dgv_Display.SelectAll()
                Dim dataObj As DataObject = Dgv_Display.GetClipboardContent

                Dim tt As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)

                Clipboard.SetText(tt, System.Windows.Forms.TextDataFormat.UnicodeText)

                ' The paste range starts at A2 and ends at row RowCount + 1, because row 1 holds
                ' the headers. For example, 10 grid rows fill rows 2 to 11.
                .Range("A2:" + GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) + CStr(Dgv_Display.RowCount + 1), misValue).Select()
                .Paste()
                ' The clipboard is cleared once the paste is done, so the report text does not
                ' stay on it.
                Clipboard.Clear()
            End With


            ' After this release, the sheet is reached only through ActiveSheet and never through
            ' xlWorkSheet again.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the panes above it, so the header
            ' row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            ' Columns are autofitted a second time because the header row was bolded and recentred
            ' after the first pass.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Any used column wider than 80 is narrowed to 80 and set to wrap text, so long
            ' account names grow taller instead of wider.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            ' Columns are deleted from right to left, G, then F, then E, then D. This order keeps
            ' each remaining target at its letter. Deleting D first would shift E, F and G one
            ' place left. With the eight cells written above, grid cells 0, 1 and 2 stay in A to
            ' C, and the grid columns from cell 7 onward move left to start at D.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Delete
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
            Catch ex As Exception

            End Try

            ' After the deletions, column B holds the Dr values that had their minus signs
            ' stripped, and it gets the Comma number style.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Column A stays left-aligned and columns B to G are right-aligned for the
                ' numbers.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Try
                    ' These two calls have their own Try, so if they fail, the final select of A1
                    ' still runs.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try



            Try
                ' If A1 is empty after the steps above, the sheet named by GFName is deleted and
                ' the user is told no records were found.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then

                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete


                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Periodic Payments & Receipts: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)

                    Globals.ThisAddIn.Application.ScreenUpdating = True

                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' The fallback file is removed whether or not this run read it, so a later run
                ' cannot read it by mistake.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' The form only closes when this point is reached. The earlier Exit Sub paths leave it
            ' open.
            Me.Close()
        Catch ex As Exception
            ' Any error not handled above ends the progress bar and shows its message. Screen
            ' updating is then restored here and again in Finally.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Periodic Payments & Receipts: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
End Class
