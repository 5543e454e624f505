' Fetches a ledger report from Tally, turns it into grid rows for accounts that have activity, and
' copies the result into a new, formatted Excel worksheet. Rerun_UsedOnlyCurrentYear1 starts by
' sending gReSecFld as the request, then parses the ENVELOPE response into Dgv_Display. In the
' grid, rows to drop are marked by clearing their name cell. The grid is then pasted onto a sheet
' via the clipboard, and Excel deletes the rows whose column A is blank. Screen updating and the
' progress bar are switched off or on around the work, and each exit path puts them back.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports Microsoft.Office.Interop

Partial Public Class Frm_UsedOnlyCurrentYear
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_UsedOnlyCurrentYear1()
        ' Screen updating stays off while the grid is filled and the sheet is built, and the exit
        ' paths below set it back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dgv_Display.Rows.Clear()
        Dim CCBSName As String = Nothing
        RequestXML = Nothing
        Dim FinYearCrt As String = Nothing
        FinYearCrt = CrtYearStartYear + 1
        Try
            STartProgressBar()
            ' The request text is taken from gReSecFld and assigned before the Tally call is made.
            RequestXML = gReSecFld
            CCBSName = Nothing
            'Read Tally Response
            CCBSName = (Response_TallyRequest())
            Try
                ' If the response is Nothing, Replace throws and the exception is swallowed, so
                ' CCBSName stays Nothing and the check further down ends the run.
                CCBSName = CCBSName.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' A failure while contacting Tally stops the run here, after the progress bar and
            ' screen updating are restored.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try
        ' In VB, a String compared with Nothing using = also matches the empty string, so both a
        ' null response and an empty response end the run without a message.
        If CCBSName = Nothing Or CCBSName = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        Try
            Dim doc As New XmlDocument()
            ' Malformed XML makes Load throw, and that exception is reported by the outer handler
            ' at the end of the method.
            doc.Load(New StringReader(CCBSName))
            Dim Nodes As XmlNodeList =
            doc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim Dispname As String = ""
            Dim Prt As String = ""
            Dim Lvl As String = ""
            For Each Nde As XmlNode In Nodes

                ' This counter is the position of the current DSPACCNAME. It pairs each name with
                ' the DSPACCINFO at the same position.
                Dim dspaccname1 As Integer = 0
                For Each DispNames As XmlNode In Nde.SelectNodes("DSPACCNAME")
                    Dispname = ""
                    Try
                        Dispname = DispNames.SelectSingleNode("DSPDISPNAME").InnerText
                    Catch ex As Exception

                    End Try

                    Dim dspaccname As Integer = 0
                    Try
                        ' Every DSPACCINFO is walked, but only the one whose position equals
                        ' dspaccname1 is used. With three names and three infos, the second name
                        ' (counter 1) takes only the second info. An exception here skips just the
                        ' current name.
                        For Each AMTS As XmlNode In Nde.SelectNodes("DSPACCINFO")
                            If Not dspaccname1 = dspaccname Then
                            Else
                                Dim OpBal As String = Nothing
                                Dim drAMT As String = Nothing
                                Dim CrAmt As String = Nothing
                                Dim ClsBal As String = Nothing
                                Try
                                    ' A missing amount node makes InnerText throw on Nothing, so
                                    ' that amount stays Nothing and the row is still added.
                                    OpBal = AMTS.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    drAMT = AMTS.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Try

                                    CrAmt = AMTS.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    ClsBal = AMTS.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                Dgv_Display.Rows.Add()


                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = Dispname
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OpBal
                                ' Minus signs are stripped from the debit amount. A missing debit
                                ' becomes "" instead of Nothing.
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = If(drAMT, "").Replace("-", "")
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = CrAmt
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClsBal

                                ' When the opening and closing balances are equal and the row does
                                ' not have both a debit and a credit, the row is blanked. For
                                ' example, opening 100 and closing 100 with no debit text is
                                ' cleared.
                                If Not Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value Then
                                Else
                                    If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value <> "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value <> "" Then
                                    Else
                                        ' A blank column 0 marks the row for removal. The later
                                        ' SpecialCells step in Excel deletes every pasted row
                                        ' whose column A is empty.
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                    End If
                                End If
                                ' Rows whose name contains "Profit & Loss" are always marked for
                                ' removal, whatever their amounts.
                                If Dispname.Contains("Profit & Loss") Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                End If
                                ' A row with neither an opening nor a closing balance is marked
                                ' for removal.
                                If (Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = "") Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                End If

                                ' The sign decides the column. "-2500.00" is written to column 1
                                ' as "2500.00", while "1200.00" goes to column 2 and column 1 is
                                ' cleared. This runs after the blanking steps, so a marked row
                                ' gets balances back but keeps its empty name cell.
                                If OpBal IsNot Nothing AndAlso OpBal.Contains("-") Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OpBal.Replace("-", "")
                                Else
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = OpBal
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                End If

                                ' The closing balance is split the same way: a negative value goes
                                ' unsigned into column 5, anything else into column 6. A Nothing
                                ' closing balance lands in column 6 as Nothing.
                                If If(ClsBal, "").Contains("-") Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClsBal.Replace("-", "")
                                Else
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ClsBal
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""

                                End If
                            End If
                            dspaccname = dspaccname + 1
                        Next

                    Catch ex As Exception

                    End Try
                    ' Moves the pairing on to the next DSPACCNAME. It is incremented even when the
                    ' inner loop failed, so the later names stay aligned with their infos.
                    dspaccname1 = dspaccname1 + 1
                Next

            Next

            ' Column 0 holds the names, so right alignment starts from column 1.
            For ColumnCount = 1 To Dgv_Display.Columns.Count - 1
                Dgv_Display.Columns(ColumnCount).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next

            GFName = "Acc_OnlyCurrentYear_Custom"

            ' RowCount includes rows that were blanked, so this message appears only when no row
            ' was added at all.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("A/cs used only in Current Year: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
                Exit Sub
            Else

                Try
                    ' A workbook saved with a path gets a new workbook for the report. An
                    ' unsaved one, whose FullName has no backslash or forward slash, receives the sheet
                    ' directly.
                    If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else
                    End If

                    ' The second argument of Worksheets.Add is After, so the new sheet goes right
                    ' after the active sheet and becomes the active sheet.
                    Dim WS As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
                    Dim gfname2 As String = GFName
                    Try
                        ' If ListOfSheetNames fails, the sheet keeps the name Excel gave it.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(gfname2)
                    Catch
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    For i = 0 To Dgv_Display.Columns.Count - 1
                        ' Grid column i becomes sheet column i + 1, so grid columns 3 and 4 (debit
                        ' and credit) land in sheet columns D and E.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
                    Next
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range("A1").EntireRow.Font.Bold = True
                    End With

                    ' The copy is made without header text, because row 1 already holds the
                    ' headers written above.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    Dim myCopyString As System.String
                    myCopyString = TryCast(Me.Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(myCopyString, TextDataFormat.UnicodeText)
                    ' The target spans all grid columns and rows starting at row 2. With 10 grid
                    ' rows, it ends on row 11 in the column returned by ConvertToLetter for the
                    ' column count.
                    WS.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                    WS.Paste
                    Clipboard.Clear()
                    releaseObject1(WS)
                    WS = Nothing
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' Selecting row 2 before setting FreezePanes keeps the header row fixed while
                    ' scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Dim ColI1 As Object
                    ' After autofit, any column wider than 80 is capped at 80.
                    For ColI1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColI1 + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColI1 + 1).select
                    Next


                    Try
                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try


                    Try
                        ' E is deleted before D so that D still refers to the debit column.
                        ' Deleting D first would shift the credit column into D. After both
                        ' deletions, B:E hold the opening and closing balance columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try
                    Try
                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try
                    Try
                        ' If the first pasted row has no name, it is deleted before the blank-name
                        ' sweep.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").EntireRow.Delete
                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try
                    Try
                        ' This removes every row that was marked in the grid by an empty name.
                        ' SpecialCells throws when there are no blank cells, and that exception is
                        ' ignored.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:E").EntireColumn.Select
                        ' The Comma number style is applied to the four balance columns that
                        ' remain after the deletions.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try

                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Try
                        ' If no data is left under the header, the sheet is removed and the user
                        ' is told that no records were found.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = VariantType.Empty Then
                            Globals.ThisAddIn.Application.ActiveSheet.Delete

                            EndProgressBar()
                            MessageBox.Show("A/cs used only in Current Year: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                        End If
                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try
                    Try
                        ' Right alignment is applied to the whole of columns B to G, with the
                        ' selection returned to A1 afterwards.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                        Dim Exc1 As Exception = ex
                    End Try
                Catch ex As Exception
                    ' A failure while building the sheet is reported, and the method then falls
                    ' through to the cleanup below.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("A/cs used only in Current Year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If

        Catch ex As Exception
            MessageBox.Show("A/cs used only in Current Year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' Reached after both the normal and the error paths, so the progress bar is always closed.
        EndProgressBar()
    End Sub
End Class
