' Fetches a ledger-wise trial balance for one financial year through a Tally XML export request
' and keeps only the accounts that open and close the year with no balance but have equal debit
' and credit movements. It then writes those accounts to a new Excel worksheet. Squared1 builds
' the request, reads the reply from Response_TallyRequest, and fills Dgv_Display with one row per
' account. It then copies the grid to the sheet through the clipboard and formats the sheet. Rows
' that fail the test are not removed from the grid; their cells are blanked, and later every sheet
' row whose column A is blank is deleted. The method works through shared fields such as
' RequestXML, gReSecFld, GFName and the activity-log fields, and it logs the run unless
' TCAAT_Rerun_Status is "Yes".
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Partial Public Class Frm_AccSquared
    Inherits System.Windows.Forms.Form

    Public Sub Squared1()
        ' Screen updating stays off while the grid and sheet are built; each error or no-data path
        ' below turns it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dgv_Display.Rows.Clear()
        Dim Tally_Output As String = Nothing
        RequestXML = Nothing
        Dim stDatetodate As String
        Try
            stDatetodate = Nothing
            ' The year's end date is one year after the start, so a start year of 2020 gives a
            ' period of 01-Apr-2020 to 31-Mar-2021.
            stDatetodate = (AccSquardStartYear) + 1
            ' The request asks for a ledger-wise trial balance that shows opening balances and
            ' transactions, not net figures. It covers the period above.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowNett>No</DSPShowNett><DSPShowOpening>Yes</DSPShowOpening><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD>  SET: IsLedgerWise :""Yes""</ADD><ADD> SET: SVFROMDATE :""01-Apr-" & AccSquardStartYear & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & stDatetodate & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ' The request text is kept in gReSecFld so the activity log can record it further
            ' down.
            gReSecFld = RequestXML
            Tally_Output = Nothing
            Tally_Output = Response_TallyRequest()
            Try
                ' Question marks are stripped from the reply before it is parsed. If the reply is
                ' Nothing, the exception is swallowed and the Nothing check below handles it.
                Tally_Output = Tally_Output.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any failure while building or sending the request ends the run here, with the
            ' progress bar closed and screen updating restored.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End Try
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        ' In Visual Basic, a string compared with Nothing is also equal when it is empty, so an
        ' empty reply takes this branch as well.
        If Tally_Output = Nothing Or Tally_Output = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            Try
                Dim xDoc As XmlDocument = New XmlDocument()
                xDoc.Load(New StringReader(Tally_Output))
                ' The query selects the root ENVELOPE element, so this outer loop runs once over
                ' the whole reply.
                Dim xnList As XmlNodeList = xDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedgerName As String = ""
                Dim OppBalanceDr As String = ""
                Dim ClosingBalanceCr As String = ""
                For Each xn As XmlNode In xnList
                    ' accNo is the position of the current DSPACCNAME element. It pairs each name
                    ' with the DSPACCINFO element at the same position, so the two lists must be
                    ' in matching order.
                    Dim accNo As Integer = 0
                    Dim accounts As XmlNodeList = xn.SelectNodes("DSPACCNAME")
                    For Each account As XmlNode In accounts
                        LedgerName = ""
                        Try
                            ' A missing DSPDISPNAME leaves the name empty, and such a row is later
                            ' deleted with the other blank column-A rows.
                            LedgerName = account.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim i As Integer = 0
                        Try
                            Dim info As XmlNodeList = xn.SelectNodes("DSPACCINFO")
                            For Each infos As XmlNode In info
                                ' Every DSPACCINFO is walked from the start for each account, and
                                ' all of them except the one at position accNo are skipped.
                                If Not accNo = i Then GoTo ValueOver
                                Dim TrialOB As String = Nothing
                                Dim TrialDR As String = Nothing
                                Dim TrialCR As String = Nothing
                                Dim TrialCB As String = Nothing

                                Try
                                    ' Each amount stays Nothing if its node is missing. A Nothing
                                    ' opening, debit or closing amount then throws in Contains or
                                    ' Replace, and the catch below handles it.
                                    TrialOB = infos.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    TrialDR = infos.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText

                                Catch ex As Exception

                                End Try
                                Try
                                    TrialCR = infos.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    TrialCB = infos.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Dgv_Display.Rows.Add()
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                ' A negative opening amount goes to column 1 without its minus
                                ' sign; any other opening amount goes to column 2. Closing amounts
                                ' are split the same way into columns 5 and 6.
                                If TrialOB.Contains("-") Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = TrialOB.Replace("-", "")
                                Else
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = TrialOB
                                End If
                                ' Only the debit has its minus sign removed, so the debit and
                                ' credit can be compared as plain numbers below.
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = TrialDR.Replace("-", "")
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = TrialCR
                                If TrialCB.Contains("-") Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = TrialCB.Replace("-", "")
                                Else
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = TrialCB
                                End If
                                ' A row is kept only if its debit equals its credit and all four
                                ' balance cells are empty. Cells never assigned are Nothing, which
                                ' compares equal to "". For example, with empty opening and
                                ' closing amounts, a debit of "-5000.00" and a credit of "5000.00"
                                ' both read "5000.00" and the row is kept; a credit of "3000.00"
                                ' blanks the row.
                                If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = "" Then
                                Else
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                End If

                                ' A row with neither debit nor credit would pass the equality test
                                ' above, so it is blanked here as well.
                                If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "" Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                End If
ValueOver:
                                i += 1
                            Next
                        Catch ex As Exception
                            ' If the failure happened on this account's own entry, the row added
                            ' for it loses its name, so the sheet clean-up deletes it.
                            If i = accNo Then Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                        End Try
                        accNo += 1
                    Next
                Next
                ' Every column after the ledger name is right-aligned in the grid.
                For incr As Integer = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(incr).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
                ' GFName serves as the activity-log function name and as the base for the new
                ' sheet's name.
                GFName = "Acc_Squared_Custom"
                Try
                    ' A rerun skips the activity-log entry. Each workbook or sheet property is
                    ' read in its own Try, so a missing active workbook leaves that field unset
                    ' without stopping the entry.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        ALgReActualFuncName = GFName
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception
                        End Try
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try
                ' The grid is empty only when the reply held no accounts at all. Blanked rows
                ' still count, so that case is handled by the row-2 check near the end.
                If Dgv_Display.RowCount = 0 Then
                    ' The new sheet is inserted after the currently active sheet and becomes the
                    ' active sheet, which the following lines rely on.
                    Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim SheetName = GFName
                    Try
                        Dim SampleSheetName = ListOfSheetNames(SheetName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SampleSheetName
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                        Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        ' The early return skips the final EndProgressBar calls, so they are made
                        ' just before it.
                        Return
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                        Dim SheetName = GFName
                        Try
                            Dim SampleSheetName = ListOfSheetNames(SheetName)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = SampleSheetName
                        Catch ex As Exception
                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception
                        End Try
                        For incr As Integer = 0 To Dgv_Display.Columns.Count - 1
                            ' Row 1 gets the grid's column headers, so the data is pasted from row
                            ' 2.
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, incr + 1) = Dgv_Display.Columns(incr).HeaderText.ToString
                        Next
                        Dim xlWkSht As Object = Globals.ThisAddIn.Application.ActiveSheet
                        Dim misValue As Object = System.Reflection.Missing.Value
                        With xlWkSht
                            .Range("A1", misValue).EntireRow.Font.Bold = True
                            ' The grid is copied as Unicode text without headers. Both the copy
                            ' and the paste go through the system clipboard, which is cleared
                            ' afterwards, so the user's clipboard content is lost.
                            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                            Dgv_Display.SelectAll()
                            Dim DataObj As DataObject = Dgv_Display.GetClipboardContent()
                            Dim aString As String = TryCast(DataObj.GetData(DataFormats.UnicodeText), String)
                            Clipboard.SetText(aString, TextDataFormat.UnicodeText)
                            ' The paste range spans the grid's columns and ends at RowCount + 1
                            ' because row 1 holds headers; for example, 40 grid rows end on sheet
                            ' row 41.
                            .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), misValue).Select()
                            .Paste()
                            Clipboard.Clear()
                        End With
                        releaseObject1(xlWkSht)
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ' Selecting row 2 before freezing panes keeps the header row visible while
                        ' scrolling.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        ' Each used column is selected in turn, and any column wider than 80 after
                        ' the autofit is capped at 80.
                        For incr As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, incr + 1).entirecolumn.select
                            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, incr + 1).Select
                        Next
                        Try
                            EmpCol()
                        Catch ex As Exception
                        End Try
                        Try
                        Catch ex As Exception
                        End Try
                        Try
                            ' This removes every row whose column A is blank, which is every row
                            ' that failed the squared-off test. SpecialCells throws when no blank
                            ' cell exists, and that exception is ignored.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                        Catch tex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                            ' Columns B and C take the Comma number style, and columns B through G
                            ' are right-aligned below.
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' An AutoFilter is applied to the data block that starts at A1.
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception
                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Try
                            ' If the first data row is empty in columns A to E after the
                            ' deletions, no account qualified. The whole sheet is then cleared and
                            ' marked "No Records Found".
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                            End If
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        ' Failures while building or formatting the sheet are reported here, and
                        ' screen updating is restored.
                        MessageBox.Show("A/cs Squard off during year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If
                EndProgressBar()
            Catch ex As Exception
                ' This catch covers XML that cannot be parsed and any other failure while filling
                ' the grid.
                MessageBox.Show("A/cs Squard off during year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            EndProgressBar()
        End If
    End Sub
End Class
