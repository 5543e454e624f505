' Builds a ledger-wise trial balance export request for Tally, sends it, and turns the XML reply
' into a grid of ledgers whose debit and credit totals match and that show no opening or closing
' amount. Squared fills Dgv_Display by pairing each DSPACCNAME element with the DSPACCINFO element
' at the same position. Rows that fail the test are blanked rather than removed. The grid is then
' pasted into a new worksheet, where every row with a blank column A is deleted, so blanking a
' ledger's name is what drops it from the report. Module state such as gReSecFld, GFName and the
' activity log fields is set before the logging call and the sheet naming run. Screen updating is
' switched off at the start, and the finishing and error branches switch it back on.
Imports System.IO
Imports System.Linq
Imports System.Xml
Imports Microsoft.Office.Interop



Partial Public Class Frm_AccSquared
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does the whole report in one pass: request, parse into Dgv_Display, log the activity, then
    ''' write a new worksheet. Dgv_Display needs at least seven columns, since cells 0 to 6 of each
    ''' added row are written.
    ''' </summary>
    Sub Squared()
       Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Clearing first keeps a rerun from mixing in rows from an earlier reply.
        Dgv_Display.Rows.Clear()

        Dim RESPONSE_STRING As String = Nothing
        RequestXML = Nothing
        Try
            'Get Value From Generated XML
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowNett>No</DSPShowNett><DSPShowOpening>Yes</DSPShowOpening><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD>  SET: IsLedgerWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ' The request asks for the trial balance with opening and transaction amounts shown
            ' and nett display off, and the TDL addition sets IsLedgerWise on the report.
            ' gReSecFld keeps the request text, and it is copied into ALgReSecFld for the activity
            ' log.
            gReSecFld = RequestXML

            'Request Data from Tally
            RESPONSE_STRING = Nothing
            ' Any exception from Response_TallyRequest reaches the outer catch, which ends the
            ' progress bar, restores screen updating, shows a connection message and leaves the
            ' method.
            RESPONSE_STRING = Response_TallyRequest()
            Try
                ' Question marks are stripped from the reply before parsing. The catch keeps a
                ' Nothing reply from failing here, so it reaches the empty check below.
                RESPONSE_STRING = RESPONSE_STRING.Replace("?", "")
            Catch ex As Exception

            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception

        End Try

        ' In Visual Basic a string compared with Nothing also matches "", so an empty reply is
        ' handled like no reply: the progress bar ends and screen updating returns, with no
        ' message shown.
        If RESPONSE_STRING = Nothing Or RESPONSE_STRING = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Else
            Try
                Dim responseXmlDoc As XmlDocument = New XmlDocument
                responseXmlDoc.Load(New StringReader(RESPONSE_STRING))
                ' The XPath is absolute, so the list holds at most the root ENVELOPE element, and
                ' the outer loop runs once for a reply rooted there.
                Dim ss As XmlNodeList = responseXmlDoc.DocumentElement.SelectNodes("/ENVELOPE")


                Dim LedgerName = ""
                Dim parent = ""
                Dim AcctType = ""

                ' Ledger names and amounts are separate sibling lists under ENVELOPE. Node_Count
                ' is the position of the current DSPACCNAME, and the third name pairs with the
                ' third DSPACCINFO. Each ledger rescans the whole info list, so the work grows
                ' with the square of the ledger count.
                For Each Node As XmlNode In ss
                    Dim Node_Count = 0
                    For Each node1 As XmlNode In Node.SelectNodes("DSPACCNAME")
                        LedgerName = ""
                        Try
                            ' A missing display name leaves LedgerName empty, and a row with an
                            ' empty name is deleted from the sheet later.
                            LedgerName = node1.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Dim Info_Count = 0
                        ' A missing amount element leaves its variable Nothing. The string calls
                        ' below then throw, and this catch ends the info scan for the current
                        ' ledger and blanks the row already added for it.
                        Try
                            For Each node12 As XmlNode In Node.SelectNodes("DSPACCINFO")
                                ' Only the info element at the same position as the ledger is
                                ' read. Every other one just advances Info_Count.
                                If Node_Count = Info_Count Then
                                    Dim Amount As String = Nothing
                                    Dim Debit_YearEnd As String = Nothing
                                    Dim Credit_YearEnd As String = Nothing
                                    Dim Credit_Balance As String = Nothing


                                    Try
                                        ' The four reads take the A sub-element of DSPOPAMT,
                                        ' DSPDRAMT, DSPCRAMT and DSPCLAMT. Each one is guarded on
                                        ' its own, and they feed cells 1 or 2, cell 3, cell 4, and
                                        ' cells 5 or 6.
                                        Amount = node12.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        Debit_YearEnd = node12.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        Credit_YearEnd = node12.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        Credit_Balance = node12.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' The row just added is always the last one, so RowCount - 1
                                    ' addresses it for the rest of this block.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                    ' The sign picks the column: "-1200.00" goes to cell 1 as
                                    ' "1200.00", "1200.00" goes to cell 2 unchanged, and the other
                                    ' cell stays Nothing.
                                    If Amount.Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Amount.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = Amount
                                    End If

                                    ' Only this value loses its minus sign. A value of "-5000.00"
                                    ' here and "5000.00" in the next read both end up as "5000.00"
                                    ' in cells 3 and 4, and they compare equal below.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = Debit_YearEnd.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = Credit_YearEnd

                                    ' Same sign split as the first amount, this time into cells 5
                                    ' and 6.
                                    If Credit_Balance.Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = Credit_Balance.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = Credit_Balance
                                    End If

                                    ' The row stays only when cells 3 and 4 hold the same text and
                                    ' cells 1, 2, 5 and 6 are all empty. An unwritten cell is
                                    ' Nothing, which this late-bound comparison treats as equal to
                                    ' "". Example: cells 3 and 4 both "5000.00" with empty first
                                    ' and last amounts is kept. The same totals with "-10.00" as
                                    ' the last amount put text in cell 5, so the row is blanked.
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

                                    ' A surviving row whose cells 3 and 4 are both empty shows no
                                    ' movement, so it is blanked as well.
                                    If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "" Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                    End If
                                End If
                                ' Info_Count advances for every info element, matched or not, so
                                ' the positions stay aligned with Node_Count.
                                Info_Count += 1
                            Next
                        Catch ex As Exception
                            ' Only column A is cleared here. That is enough to drop the row,
                            ' because rows with a blank column A are deleted from the sheet later.
                            If Info_Count = Node_Count Then Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                        End Try

                        Node_Count += 1
                    Next
                Next

                ' Starting at 1 leaves the name column at its default alignment and right-aligns
                ' every amount column.
                For c = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                ' GFName is used both as the activity log function name and as the name passed to
                ' ListOfSheetNames for the new sheet.
                GFName = "Acc_Squared"
                Try
                    ' On a rerun, Exit Try leaves the logging block, so no company lookup or log
                    ' entry happens.
                    If TCAAT_Rerun_Status = "Yes" Then
                        Exit Try
                    End If
                    Try
                        Call GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    ' Each workbook read is guarded on its own. With no active workbook, the
                    ' fields keep whatever values they held before.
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
                    ' A failure anywhere in logging is swallowed, so the report still goes on to
                    ' the worksheet.
                    Call TCAAT_AddTo_Table(1)
                Catch ex As Exception

                End Try

                ' Blanked rows still count here. A grid holding only blanked rows takes the other
                ' branch, where the final check on row 2 reports no records.
                If Dgv_Display.RowCount = 0 Then
                    ' The second argument of Worksheets.Add is After, so the new sheet is placed
                    ' right after the active one and becomes the active sheet.
                    Dim ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Dim objname As String = GFName
                    Try
                        Dim Sname As String = ListOfSheetNames(objname)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = Sname
                        Globals.ThisAddIn.Application.Range("A1").Select()

                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                        Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    Catch

                    End Try

                Else
                    Try

                        Dim ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                        Dim objname As String = GFName
                        Try
                            Dim Sname As String = ListOfSheetNames(objname)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = Sname
                        Catch
                        End Try

                        Try
                            Call Delimiters()
                        Catch ex As Exception

                        End Try


                        For c As Integer = 0 To Dgv_Display.Columns.Count - 1

                            ' Row 1 gets the grid's header texts, one per column.
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = Dgv_Display.Columns(c).HeaderText.ToString
                        Next


                        Dim ObjExcel, objSelect, objSheet As Object
                        ObjExcel = Globals.ThisAddIn.Application.ActiveSheet
                        objSelect = System.Reflection.Missing.Value
                        objSheet = ObjExcel
                        objSheet.Range("A1", objSelect).EntireRow.Font.Bold = True

                        ' Copying without header text leaves only the data rows, since the headers
                        ' already sit in row 1.
                        Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_Display.SelectAll()

                        ' The selected grid cells are taken as tab-separated Unicode text and
                        ' placed on the system clipboard, replacing what it held. Clipboard.Clear
                        ' after the paste empties it.
                        Dim dataObj As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)

                        ' The target runs from A2 to the column numbered ColumnCount and row
                        ' RowCount + 1, with ConvertToLetter giving the column part. For example,
                        ' 7 columns and 40 rows fill rows 2 to 41.
                        objSheet.Range("A2:" & ConvertToLetter((Dgv_Display.ColumnCount)) & CStr(Dgv_Display.RowCount + 1), objSelect).Select()
                        objSheet.Paste()
                        Clipboard.Clear()

                        objSheet = Nothing
                        releaseObject1(ObjExcel)
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        ' Adjust the Header Row and Screen Freezing
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        ' Selecting row 2 before setting FreezePanes keeps row 1 in view while
                        ' scrolling.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        ' After autofit, each used column wider than 80 is cut back to 80.
                        For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                        Next

                        Try
                            EmpCol()
                        Catch ex As Exception

                        End Try

                        Try

                        Catch ex As Exception

                        End Try

                        Try
                            ' This is where rows blanked during parsing disappear: every row whose
                            ' column A is empty is deleted. SpecialCells raises an error when
                            ' there are no blank cells, and the catch absorbs it.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception

                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Try

                            ' Columns B to G are set back to right alignment, overriding the left
                            ' alignment applied to the used range earlier.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Catch ex As Exception

                        End Try

                        Try


                            Globals.ThisAddIn.Application.Range("A1").Select()

                            ' AutoFilter on A1 covers the contiguous block around it, which is the
                            ' header row plus the pasted rows.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()

                        Catch ex As Exception

                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Try
                            ' If columns A to E of row 2 are empty after the deletions, no ledger
                            ' passed the test. The sheet is then cleared and shows "No Records
                            ' Found", as in the empty-grid branch.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                            End If
                        Catch ex As Exception

                        End Try


                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        ' Any failure while building the sheet ends up here, after the progress
                        ' bar is ended and screen updating is restored.
                        MessageBox.Show("A/cs Squard off during year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try

                End If
                EndProgressBar()
            Catch ex As Exception

                ' A reply that fails to load as XML lands here. The message is shown, and the
                ' progress bar is ended just after this block.
                MessageBox.Show("A/cs Squard off during year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try

            EndProgressBar()
        End If
    End Sub

End Class
