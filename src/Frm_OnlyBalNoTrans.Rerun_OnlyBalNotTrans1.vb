' Reruns a Tally query for accounts that carry a balance but no transactions, lists them in the
' form's grid and exports them to a new Excel worksheet. Rerun_OnlyBalNotTrans1 sends the stored
' request through Response_TallyRequest and parses the returned ENVELOPE XML into Dgv_Display. It
' then copies the grid through the clipboard into a sheet and reshapes it by deleting columns and
' blank rows. Screen updating stays off and a progress bar runs from the start, and each exit path
' restores both. Excel work goes through the active sheet, so the sheet added here must stay
' active until formatting ends.
Imports System.Data.OleDb
Imports System.Net.Http
Imports System.Net.WebClient
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_OnlyBalNoTrans
    Inherits System.Windows.Forms.Form

    Sub Rerun_OnlyBalNotTrans1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The grid is cleared first so a rerun never appends to an earlier result.
        Dgv_Display.Rows.Clear()
        Dim TallyResponse As String = Nothing
        RequestXML = Nothing

        Try
            STartProgressBar()

            Dim NextYear As String = Nothing
            NextYear = (NoTransStartYear) + 1
            ' RequestXML is loaded with the saved request before Response_TallyRequest is called,
            ' so these two lines must stay in this order.
            RequestXML = gReSecFld
            TallyResponse = Nothing
            TallyResponse = Response_TallyRequest()
            Try
                ' Question marks are stripped from the whole response before parsing. A Nothing
                ' response makes Replace throw, and that error is swallowed so the empty check
                ' below handles the case.
                TallyResponse = TallyResponse.Replace("?", "")
            Catch ex As Exception
            End Try


            Try
                HttpReplace()
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' A failure while getting the response ends the run here, after the progress bar and
            ' screen updating are restored.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        ' In VB, comparing a String with Nothing is also true for "", so an empty response exits
        ' here too.
        If TallyResponse = Nothing Or TallyResponse = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs with no transactions: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim oDom As New XmlDocument

        Try
            ' The response is loaded as one XML document; a malformed response jumps to the
            ' outermost Catch near the end of the method.
            oDom.Load(New StringReader(TallyResponse))
            Dim taglistEnvelope As XmlNodeList = oDom.DocumentElement.SelectNodes("/ENVELOPE")
            Dim LedName As String = ""
            Dim LedParent As String = ""
            Dim issue As String = ""
            For Each node As XmlNode In taglistEnvelope
                ' Within each ENVELOPE, names (DSPACCNAME) and figures (DSPACCINFO) are sibling
                ' lists matched by position. N counts names, B counts info nodes, and only the
                ' info node with B = N is read for the current name. For example, the third
                ' DSPACCNAME (N = 2) pairs with the third DSPACCINFO. Each name rescans the full
                ' info list, so the work grows with the square of the account count.
                Dim N As Integer = 0
                Dim taglist As XmlNodeList = node.SelectNodes("DSPACCNAME")
                For Each nod1 As XmlNode In taglist
                    LedName = ""
                    Try
                        ' A missing display name leaves LedName empty rather than stopping the
                        ' loop.
                        LedName = nod1.SelectSingleNode("DSPDISPNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Dim B As Integer = 0
                    Try
                        Dim taglist1 As XmlNodeList = node.SelectNodes("DSPACCINFO")
                        For Each nod3 As XmlNode In taglist1
                            If N = B Then
                                Dim OpQty As String = Nothing
                                Dim ClQty As String = Nothing
                                Dim ClRate As String = Nothing
                                Dim value As String = Nothing
                                ' Each amount is read in its own Try, so a missing node leaves
                                ' only that variable Nothing. Opening goes to column 1, debit
                                ' (DSPDRAMT) to column 3, credit (DSPCRAMT) to column 4 and
                                ' closing (DSPCLAMT) to column 5; column 2 is never filled.
                                Try
                                    OpQty = nod3.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    ClRate = nod3.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    value = nod3.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    ClQty = nod3.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception
                                End Try

                                Dgv_Display.Rows.Add()
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedName
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OpQty
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ClRate
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = value
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClQty
                                ' A row keeps its values only when both the debit and credit cells
                                ' are empty or Nothing. Any movement blanks every cell, and those
                                ' blank rows are later removed from the sheet by the blank check
                                ' on the opening column.
                                If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "" Then
                                Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                    End If
                                ' Splits the closing amount by sign: "-1500.00" goes to column 5
                                ' as "1500.00", while "2300.00" goes to column 6 and column 5 is
                                ' cleared. This runs after the blanking above, so a blanked row
                                ' gets its closing amount back but keeps an empty name and
                                ' opening.
                                If ClQty.Contains("-") Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClQty.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ClQty.Replace("-", "")
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    End If
                                ' The Profit & Loss A/c row is always blanked, so it is dropped
                                ' along with the other blank rows.
                                If LedName = "Profit & Loss A/c" Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                End If


                            End If
                            B += 1
                        Next
                    Catch ex As Exception
                    End Try

                    N += 1
                Next


            Next
            ' Column 0 holds the name and keeps its alignment; every amount column is
            ' right-aligned.
            For ro = 1 To Dgv_Display.Columns.Count - 1
                Dgv_Display.Columns(ro).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            ' GFName is the base passed on for naming the new sheet.
            GFName = "Acc_NoTrans_Cusotm"

            ' Blanked rows still count here, so this check only catches a response with no
            ' accounts at all. A result where every row was blanked is caught at the end by the
            ' empty-A2 check.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("A/cs with no transactions: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
                Exit Sub
            End If
            Try
                ' If the active workbook's full name has a path separator, a new workbook is
                ' added; otherwise the current workbook is reused. The new sheet is inserted after
                ' the active sheet and becomes the active sheet.
                If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                    Globals.ThisAddIn.Application.Workbooks.Add()
                Else
                End If

                Dim xlsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim Nname = GFName

                Try
                    ' ListOfSheetNames gets the base name and its result becomes the sheet name; a
                    ' failed rename leaves Excel's default name.
                    Dim RetRenameStr = ListOfSheetNames(Nname)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = RetRenameStr
                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 gets the grid headers here, because the clipboard copy below leaves them
                ' out.
                For col = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).value = Dgv_Display.Columns(col).HeaderText.ToString
                Next
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").EntireRow.Font.Bold = True
                End With

                ' The grid goes to Excel as Unicode text through the clipboard. It is pasted from
                ' A2 across ConvertToLetter(ColumnCount) columns and down to row RowCount + 1, so
                ' 7 columns and 10 rows give A2:G11.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim dataObj As DataObject = Dgv_Display.GetClipboardContent()
                Dim ClipText As String
                ClipText = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(ClipText, TextDataFormat.UnicodeText)

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A2:" & ConvertToLetter(Me.Dgv_Display.ColumnCount) & Me.Dgv_Display.RowCount + 1).Select()
                    .Paste()
                End With


                Clipboard.Clear()

                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
                With Globals.ThisAddIn.Application.ActiveSheet.Tab
                    .ColorIndex = 33
                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Columns("A").HorizontalAlignment = (Excel.XlHAlign.xlHAlignLeft)
                End With
                ' Selecting row 2 before setting FreezePanes keeps the header row fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .cells(1, 1).EntireRow.font.bold = True
                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' After the autofit, each used column wider than 80 is capped at 80.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next

                Try

                Catch ex As Exception

                End Try
                ' Columns are deleted right to left (E credit, D debit, C unused) so earlier
                ' deletions do not shift the letters of later ones. Afterwards A holds the name, B
                ' the opening, C the sign-stripped closing and D the other closing.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                Catch ex As Exception
                End Try
                Try
                    ' Rows with a blank opening, meaning the blanked rows, are removed.
                    ' SpecialCells raises an error when there are no blanks, and the Catch absorbs
                    ' it. The opening column is then deleted, leaving A for the name and B and C
                    ' for the two closing columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete()
                Catch ex As Exception
                End Try
                Try
                    ' Removes a leftover empty first data row.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").EntireRow.Delete()
                    End If
                Catch ex As Exception
                End Try
                Try
                Catch ex As Exception
                End Try
                Try
                Catch ex As Exception
                End Try
                ' Comma style on B and C formats the two closing-amount columns.
                Try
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
                    HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try
                    ' Right-aligns columns B to G by selecting their row-2 cells and widening the
                    ' selection to entire columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                Try
                    ' If no data row survived, the sheet is deleted and the user is told that no
                    ' records were found.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Delete
                            EndProgressBar()
                            MessageBox.Show("A/cs with no transactions: No Records Found", "eCAAT", MessageBoxButtons.OK)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                        End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failure while building the sheet is reported here, and the method then carries
                ' on to the closing EndProgressBar calls.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("A/cs with no transactions: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' Catches parse failures from the XML load and the grid filling above.
            MessageBox.Show("A/cs with no transactions: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' Runs on every path that reaches the end, so screen updating and the progress bar are
        ' restored even after a handled error; EndProgressBar may run more than once.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        EndProgressBar()
    End Sub

End Class
