' Builds a Tally XML export request for a ledger-wise trial balance covering one April-to-March
' year, sends it through Response_TallyRequest, and loads the returned accounts into Dgv_Display,
' one row per account name paired by position with its amount block. Some rows get their account
' name cleared: those whose balance did not change unless they have both a debit and a credit, the
' profit and loss row, and rows with no opening or closing balance. On the sheet, that empty name
' makes them get deleted. Unless the run is a rerun, the request and workbook details are logged
' through TCAAT_AddTo_Table. The grid is then pasted into a new sheet after the active one, the
' debit and credit columns are removed, and the sheet is formatted or marked "No Records Found".
Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Partial Public Class Frm_UsedOnlyCurrentYear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Screen updating is switched off first and turned back on in the handlers that show an error
    ''' message and in the early exit for an empty response; the grid is cleared so rows from an
    ''' earlier run do not mix with this one.
    ''' </summary>
    Public Sub UsedOnlyCurrentYear1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dgv_Display.Rows.Clear()
        Dim XmlResponse As String = Nothing
        RequestXML = Nothing
        Dim CrtYearEndYear As String = Nothing
        ' The period ends a year after it starts: start year N gives a request from 01-Apr-N to
        ' 31-Mar-N+1.
        CrtYearEndYear = CrtYearStartYear + 1
        Try
            ' Asks Tally for the Trial Balance report as XML with opening balances and
            ' transactions shown, and uses TDL to modify the report so it lists ledgers
            ' individually and uses the from and to dates set here.
            RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Trial Balance</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<DSPShowNett>No</DSPShowNett>" & "<DSPShowOpening>Yes</DSPShowOpening>" & "<DSPShowTrans>Yes</DSPShowTrans>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=""" & "TrialBalance" & """ ISMODIFY=""" & "Yes" & """>" & "<ADD>  SET: IsLedgerWise :""" & "Yes" & """</ADD>" & "<ADD> SET: SVFROMDATE :""" & "01-Apr-" & CrtYearStartYear & """</ADD>" & "<ADD> SET: SVTODATE :""" & "31-Mar-" & CrtYearEndYear & """</ADD>" & "</REPORT>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
            ' The request text is kept in gReSecFld so it can be copied into the activity log
            ' fields further down for a rerun.
            GlobalVariable1.gReSecFld = RequestXML 'added for Re-Running
            XmlResponse = Nothing
            ' Any exception from the request call lands in the outer Catch, which ends the
            ' progress bar, restores screen updating, reports a connection error and leaves the
            ' method.
            XmlResponse = Response_TallyRequest()
            Try
                ' Every question mark is stripped before parsing; if the response is Nothing the
                ' Replace throws, the empty Catch leaves it Nothing, and the check below ends the
                ' run.
                XmlResponse = XmlResponse.Replace("?", "")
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
        ' In Visual Basic a string compared with = Nothing is also true for an empty string, so
        ' both a missing and an empty response stop here without a message.
        If XmlResponse = Nothing Or XmlResponse = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If
        Try
            Dim doc As New XmlDocument()
            ' A malformed response makes Load throw, which the handler at the end of the method
            ' shows as a message.
            doc.Load(New StringReader(XmlResponse))
            ' Selecting "/ENVELOPE" gives the root element, so the outer loop runs once for a
            ' well-formed response.
            Dim xNodeList As System.Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim ledger As String = ""
            Dim PureAmount As String = ""
            Dim taxAmt As String = ""
            For Each xNode As XmlNode In xNodeList
                'added point 14
                Dim xxNodeCount1 As Integer = 0
                ' Account names (DSPACCNAME) and amount blocks (DSPACCINFO) are sibling lists
                ' under the envelope; the nth name belongs to the nth block, and xxNodeCount1
                ' holds the position of the current name.
                Dim xnNodeListLedger As System.Xml.XmlNodeList = xNode.SelectNodes("DSPACCNAME")
                For Each xnInnLedger As XmlNode In xnNodeListLedger

                    ledger = ""
                    Try
                        ledger = xnInnLedger.SelectSingleNode("DSPDISPNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Dim mINX As Integer = 0
                    'added point 14
                    Try
                        'changes at point 14
                        Dim xnNodeListxx As System.Xml.XmlNodeList = xNode.SelectNodes("DSPACCINFO")
                        ' For each name the whole list of amount blocks is walked and only the
                        ' block whose position mINX equals xxNodeCount1 is used; for the third
                        ' name (xxNodeCount1 = 2) only the third block writes a row. A name with
                        ' no block at its position adds no row.
                        For Each xnInnLedgerAmount As XmlNode In xnNodeListxx

                            Dim opBalAmount As String = Nothing
                            Dim dramount As String = Nothing
                            Dim cramount As String = Nothing
                            Dim clbalance As String = Nothing

                            ' changes point 14
                            If xxNodeCount1 = mINX Then

                                Try
                                    ' Each amount is read in its own Try, so a missing element
                                    ' leaves that value Nothing instead of skipping the account.
                                    opBalAmount = xnInnLedgerAmount.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText

                                Catch ex As Exception

                                End Try
                                Try
                                    dramount = xnInnLedgerAmount.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    cramount = xnInnLedgerAmount.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    clbalance = xnInnLedgerAmount.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Dgv_Display.Rows.Add()
                                ' Grid columns by index: 0 account name, 1 and 2 opening amount, 3
                                ' debit, 4 credit, 5 and 6 closing amount; the opening and closing
                                ' values are split between their two columns further down.
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ledger
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = opBalAmount
                                ' Minus signs are removed from the debit amount; If(dramount, "")
                                ' keeps a missing debit from throwing.
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = If(dramount, "").Replace("-", "")
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = cramount
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = clbalance

                                ' An account whose opening equals its closing balance is cleared
                                ' unless it has both a debit and a credit amount; opening 1000 and
                                ' closing 1000 with no credit is cleared, while equal balances
                                ' with debit 500 and credit 500 keep the row.
                                If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value Then
                                    If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value <> "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value <> "" Then

                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                    End If

                                End If
                                ' InnerText has already turned the XML escape into a plain
                                ' ampersand, so the Profit & Loss ledger matches this literal and
                                ' is cleared.
                                If ledger.Contains("Profit & Loss") Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                End If
                                ' A row with neither an opening nor a closing balance has its
                                ' cells emptied. A row already cleared above also meets this test.
                                If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = "" Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                                End If

                                ' The opening amount is split by sign: "-2500.00" goes into column
                                ' 1 as "2500.00", while "2500.00" goes into column 2 with column 1
                                ' emptied. This uses the local value even after a clear above, so
                                ' a cleared row can get amounts back; only the empty account name
                                ' in column 0 marks it for deletion on the sheet.
                                If (If(opBalAmount, "").Contains("-")) Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = opBalAmount.Replace("-", "")
                                Else
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = opBalAmount
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                End If
                                ' The closing amount is split the same way, between column 5 with
                                ' the minus sign stripped and column 6.
                                If (If(clbalance, "").Contains("-")) Then
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = clbalance.Replace("-", "")
                                Else
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = clbalance
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                End If
                            End If
                            ' mINX advances on every amount block, matched or not, so it stays
                            ' equal to the block's position.
                            mINX = mINX + 1

                        Next
                    Catch ex As Exception

                    End Try
                    ' Advanced even when the inner Try stopped early, so later names stay aligned
                    ' with their blocks.
                    xxNodeCount1 = xxNodeCount1 + 1
                Next
            Next
            ' Every column after the account name is right-aligned in the grid.
            For Itt As Integer = 1 To Dgv_Display.Columns.Count - 1
                Dgv_Display.Columns(Itt).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            ' GFName identifies this function; it is logged below and passed to ListOfSheetNames
            ' to name the new sheet.
            GlobalVariable1.GFName = "Acc_OnlyCurrentYear_Custom"
            Try
                ' On a rerun (TCAAT_Rerun_Status "Yes") nothing is logged; otherwise the function
                ' name, the request fields and the active workbook name, sheet name and full path
                ' go into the activity log fields before TCAAT_AddTo_Table(1) is called.
                If TCAAT_Rerun_Status = "Yes" Then

                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try


                    ' code added for Version 2
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld

                    ' Code for ReRun function
                    Try
                        ' Each workbook detail is read in its own Try, so one that cannot be read
                        ' does not stop the others or the logging call.
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try

                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try

            Dim xWorksheet As Object

            ' With no grid rows, the new sheet holds only a bold "No Records Found" in A1, and the
            ' Exit Sub returns from there.
            If Dgv_Display.RowCount = 0 Then
                xWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim xxfn As String = GlobalVariable1.GFName
                Try
                    Dim xxListName As String = ListOfSheetNames(xxfn)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = xxListName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub
                Catch ex As Exception

                End Try
            Else

                Try
                    ' Worksheets.Add with the active sheet as the After argument places the new
                    ' sheet right after it and makes it active, so every ActiveSheet call below
                    ' works on the new sheet.
                    xWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim xxfn As String = GlobalVariable1.GFName
                    Try


                        Dim xxListName As String = ListOfSheetNames(xxfn)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = xxListName

                    Catch ex As Exception

                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    For ij As Integer = 0 To Dgv_Display.Columns.Count - 1
                        ' Row 1 gets the grid's header texts, one per column, so the pasted data
                        ' must start at row 2.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ij + 1) = Dgv_Display.Columns(ij).HeaderText.ToString
                    Next
                    Dim ExcelApp = Globals.ThisAddIn.Application.ActiveSheet
                    Dim ExcelRange As Object = ExcelApp.Range("A1")
                    ExcelRange.EntireRow.Font.Bold = True
                    ' The grid goes through the clipboard as Unicode text without headers,
                    ' replacing what the user had on it, and the clipboard is cleared after
                    ' pasting. The target starts at A2 and spans RowCount rows, so 10 grid rows
                    ' fill rows 2 to 11.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    ' Add the selection to the clipboard.
                    Dim tmpStringToCopy As String
                    tmpStringToCopy = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(tmpStringToCopy, TextDataFormat.UnicodeText)
                    ExcelApp.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                    ExcelApp.Paste()
                    Clipboard.Clear()

                    ' Clear references and release the Excel object.
                    ExcelRange = Nothing
                    ' ExcelApp holds the active sheet, not the application; it is handed to
                    ' releaseObject1 once pasting is done.
                    releaseObject1(ExcelApp)

                    ' Sheet formatting
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' Each used column, already autofitted above, is held to a width of at most
                    ' 80.
                    For GJ = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, GJ + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, GJ + 1).select()
                    Next
                    Try

                    Catch ex As Exception
                    End Try
                    Try
                        ' Column E (credit) is deleted before column D (debit) so the second
                        ' deletion still hits the intended column; the sheet keeps the account
                        ' name, the two opening columns and the two closing columns as A to E.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
                    Catch ex As Exception
                    End Try
                    Try

                    Catch ex As Exception

                    End Try
                    Try
                        ' Deletes sheet row 2 only when its column A is empty.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").EntireRow.Delete
                    Catch ex As Exception
                    End Try

                    Try
                        ' Blank cells in column A are the accounts cleared in the grid, and their
                        ' rows are deleted at once. SpecialCells raises an error when there are no
                        ' blank cells, which the empty Catch absorbs.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                    Catch ex As Exception
                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:E").EntireColumn.Select
                        ' Comma style goes on B to E, the four amount columns left after the
                        ' deletions.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter

                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try

                    Try
                        ' Adding for point 13
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            ' When the first data row is empty in all five columns, nothing
                            ' survived the filtering, so the whole sheet is cleared and marked "No
                            ' Records Found".
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Try
                        ' Columns B to G are right-aligned by selecting the whole columns through
                        ' their row 2 cells.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    ' A failure while building the sheet ends the progress bar, restores screen
                    ' updating and reports the message, then the method carries on to the progress
                    ' bar call below.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("A/cs used only in Current Year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
            EndProgressBar()
        Catch ex As Exception
            ' Errors from parsing, filling the grid or logging land here; screen updating is
            ' restored after the message.
            MessageBox.Show("A/cs used only in Current Year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        EndProgressBar()

    End Sub

End Class
