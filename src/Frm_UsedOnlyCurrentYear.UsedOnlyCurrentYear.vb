' Builds a report of ledger accounts from an exported trial balance and writes it to a new Excel
' worksheet. UsedOnlyCurrentYear sends an XML export request through Response_TallyRequest, parses
' the returned envelope, pairs each DSPACCNAME node with the DSPACCINFO node at the same position,
' and fills one Dgv_Display row per pair, blanking the account name on rows it means to drop. The
' grid is then copied through the clipboard into a sheet added after the active one. There the two
' movement columns and the rows with an empty column A are deleted, and the rest is formatted. It
' reads and writes shared state such as RequestXML, gReSecFld, GFName and TCAAT_Rerun_Status, and
' logs the run through TCAAT_AddTo_Table unless a rerun is flagged.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Partial Public Class Frm_UsedOnlyCurrentYear
    Inherits System.Windows.Forms.Form

    Public Sub UsedOnlyCurrentYear()
        ' Screen updating is switched off for the whole run; each error path below switches it
        ' back on before showing its message.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Clearing first keeps rows from an earlier run out of this report, since rows are only
        ' ever appended below.
        Dgv_Display.Rows.Clear()
        Dim BalanceSheetXML As String = Nothing
        RequestXML = Nothing
        'Trial Balance
        Try
            ' The request asks for the Trial Balance report as XML, with opening balances and
            ' transactions shown and amounts not netted, and modifies the report to set
            ' IsLedgerWise so the export lists ledgers.
            RequestXML = "<ENVELOPE>" +
                        "<HEADER>" +
                            "<VERSION>1</VERSION>" +
                            "<TALLYREQUEST>Export</TALLYREQUEST>" +
                            "<TYPE>Data</TYPE>" +
                            "<ID>Trial Balance</ID>" +
                        "</HEADER>" +
                        "<BODY>" +
                            "<DESC>" +
                                "<STATICVARIABLES>" +
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                                    "<DSPShowNett>No</DSPShowNett>" +
         "<DSPShowOpening>Yes</DSPShowOpening>" +
         "<DSPShowTrans>Yes</DSPShowTrans>" +
                                 "</STATICVARIABLES>" +
                                "<TDL>" +
                                    "<TDLMESSAGE>" +
                                        "<REPORT NAME=""TrialBalance"" ISMODIFY=""Yes"">" +
                                           "<ADD>  SET: IsLedgerWise :""Yes""</ADD>" +
                                        "</REPORT>" +
                                      "</TDLMESSAGE>" +
                                "</TDL>" +
                             "</DESC>" +
                        "</BODY>" +
                    "</ENVELOPE>"
            ' The request text is kept in gReSecFld so the activity log can record it later as
            ' ALgReSecFld.
            gReSecFld = RequestXML
            BalanceSheetXML = Nothing
            BalanceSheetXML = Response_TallyRequest()
            ' Strips every question mark from the response before parsing. If the response is
            ' Nothing, Replace throws, the error is swallowed and BalanceSheetXML stays Nothing,
            ' which the check below then catches.
            Try : BalanceSheetXML = BalanceSheetXML.Replace("?", "") : Catch ex As Exception : End Try
            Try : HttpReplace() : Catch ex As Exception : End Try
        Catch ex As Exception
            ' Any failure while building or sending the request closes the progress bar, restores
            ' screen updating and reports the connection error before leaving.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try : HttpReplace() : Catch ex As Exception : End Try


        ' With no response there is nothing to parse, so the method stops silently after restoring
        ' the screen state.
        If BalanceSheetXML = Nothing Or BalanceSheetXML = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        Try
            Dim xmlTdv As Xml.XmlDocument = New System.Xml.XmlDocument()
            xmlTdv.Load(New StringReader(BalanceSheetXML))
            ' Selecting the root ENVELOPE gives one outer pass. DSPACCNAME and DSPACCINFO are read
            ' as sibling lists under it and matched up by position.
            Dim xNodesTdv As Xml.XmlNodeList = xmlTdv.DocumentElement.SelectNodes("/ENVELOPE")
            Dim AccountName As String = ""
            Dim assets As String = ""
            Dim liabilities As String = ""

            For Each xNode As Xml.XmlNode In xNodesTdv
                Dim NodesAccountName As Integer = 0
                For Each xSubNode As Xml.XmlNode In xNode.SelectNodes("DSPACCNAME")
                    AccountName = ""
                    ' A missing display name leaves AccountName empty, so the row gets a blank
                    ' column 0 and is removed later with the other blank-name rows.
                    Try : AccountName = xSubNode.SelectSingleNode("DSPDISPNAME").InnerText : Catch ex As Exception : End Try
                    Dim NodesAccountInfo As Integer = 0
                    ' An error ends the pass for this account name, and its row keeps whatever
                    ' was filled in so far.
                    Try
                        For Each xSubNode2 As Xml.XmlNode In xNode.SelectNodes("DSPACCINFO")
                            ' Only the info node whose position equals the current name's position
                            ' is used. For example, the third name is paired with the third info
                            ' node, and every other node jumps straight to the counter increment.
                            If Not NodesAccountName = NodesAccountInfo Then GoTo PLAMTPLAMT
                            Dim OpBalance As String = Nothing
                            Dim ClBalance As String = Nothing
                            Dim ClDrAmt As String = Nothing
                            Dim ClCrAmt As String = Nothing
                            ' Each amount is read on its own, so a missing element leaves just
                            ' that value as Nothing.
                            Try : OpBalance = xSubNode2.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText : Catch ex As Exception : End Try
                            Try : ClDrAmt = xSubNode2.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText : Catch ex As Exception : End Try
                            Try : ClCrAmt = xSubNode2.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText : Catch ex As Exception : End Try
                            Try : ClBalance = xSubNode2.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText : Catch ex As Exception : End Try


                            Dgv_Display.Rows.Add()
                            ' Column 0 holds the name, 1 the opening value, 3 the debit amount
                            ' with any minus sign removed, 4 the credit amount as read, and 5 the
                            ' closing value. Columns 2 and 6 are filled by the sign split further
                            ' down.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = AccountName
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OpBalance
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = If(ClDrAmt, "").Replace("-", "")
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ClCrAmt
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClBalance

                            ' An account whose opening equals its closing is blanked unless both
                            ' the debit and credit cells hold text. For example, opening
                            ' "-500.00", closing "-500.00" and an empty debit is blanked.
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

                            ' Any row whose name contains "Profit & Loss" is blanked whatever its
                            ' amounts.
                            If AccountName.Contains("Profit & Loss") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                            End If
                            ' A row with neither an opening nor a closing value is blanked.
                            If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = "" Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                            End If
                            ' The sign split works from the OpBalance variable, not the cell, so
                            ' it refills balances even on blanked rows. A minus sign sends the
                            ' value without its sign to column 1; otherwise it goes to column 2
                            ' and column 1 is cleared. Example: "-500.00" gives column 1 "500.00".
                            ' A blanked row still keeps an empty column 0, and that is what
                            ' removes it from the sheet later.
                            If If(OpBalance, "").Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OpBalance.Replace("-", "")
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = OpBalance
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                            End If
                            ' Same split for the closing value: with a minus sign it goes to
                            ' column 5, otherwise to column 6 and column 5 is cleared.
                            If If(ClBalance, "").Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClBalance.Replace("-", "")
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ClBalance
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                            End If
PLAMTPLAMT:
                            NodesAccountInfo += 1
                        Next xSubNode2
                    Catch ex As Exception
                    End Try
                    ' Moves to the next name position. This runs even when an error cut the inner
                    ' loop short, so the pairing stays aligned for the following names.
                    NodesAccountName += 1
                Next xSubNode
            Next xNode

            ' Starting at 1 leaves the account-name column at its default alignment and
            ' right-aligns every amount column.
            For K = 1 To Dgv_Display.Columns.Count - 1
                Dgv_Display.Columns(K).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            ' GFName keys both the sheet-name lookup in ListOfSheetNames and the function name
            ' written to the activity log.
            GFName = "Acc_OnlyCurrentYear"
            Try
                ' A rerun skips logging. Otherwise the company name, request text and active
                ' workbook, sheet and path are gathered, each guarded in case no workbook is open,
                ' and then written through TCAAT_AddTo_Table.
                If TCAAT_Rerun_Status = "Yes" Then

                Else
                    Try : GetCompanyName() : Catch ex As Exception : End Try
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try : ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name : Catch ex As Exception : End Try
                    Try : ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name : Catch ex As Exception : End Try
                    Try : ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName : Catch ex As Exception : End Try
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try

            If Dgv_Display.RowCount = 0 Then
                ' Worksheets.Add with the first argument omitted and the active sheet as the
                ' second inserts the new sheet after the active one, and the new sheet becomes
                ' active, so the ActiveSheet calls that follow act on it.
                Dim wBook As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ArrName As String = GFName
                Try
                    ' A failure naming the sheet or writing the message skips the rest of this
                    ' block, including its Exit Sub.
                    Dim ShtName As String = ListOfSheetNames(ArrName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub
                Catch
                End Try
            Else
                Try
                    Dim wBook As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim ArrName As String = GFName
                    Try
                        Dim ShtName As String = ListOfSheetNames(ArrName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName
                    Catch : End Try

                    Dim V1 As Integer
                    Try : Delimiters() : Catch ex As Exception : End Try
                    For V1 = 0 To Dgv_Display.Columns.Count - 1
                        ' Row 1 receives the grid's header texts, one per grid column, in grid
                        ' order.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, V1 + 1) = Dgv_Display.Columns(V1).HeaderText.ToString
                    Next


                    Dim wSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With wSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True

                        ' Copying without headers, the grid's Unicode text comes out as
                        ' tab-separated rows. These are pasted from A2 so they sit under the
                        ' header row. The end row is RowCount + 1 because of that header; for
                        ' example, 40 grid rows fill rows 2 to 41. The clipboard is cleared after
                        ' the paste.
                        Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_Display.SelectAll()
                        Dim s As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Windows.Forms.Clipboard.SetText(s, TextDataFormat.UnicodeText)
                        .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & CType(Dgv_Display.RowCount + 1, String), misValue).Select()
                        .Paste()
                        System.Windows.Forms.Clipboard.Clear()
                    End With
                    releaseObject1(wSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Dim cnt As Object
                    ' Column widths are capped at 80 after the autofit.
                    For cnt = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt + 1).select()
                    Next

                    Try
                        ' E is deleted before D because deleting D first would shift E left into
                        ' D. Grid columns 0 to 6 land in A to G, so this removes the debit and
                        ' credit movement columns. That leaves the name in A, the opening pair in
                        ' B and C, and the closing pair in D and E.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete()
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete()
                    Catch ex As Exception
                    End Try

                    Try
                        ' Row 2 is dropped if its first cell is empty.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").EntireRow.Delete()
                    Catch ex As Exception
                    End Try


                    Try
                        ' Deletes every row whose column A cell is blank, which removes all rows
                        ' blanked in the grid. SpecialCells throws when there are no blanks, and
                        ' that error is ignored.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception
                    End Try

                    Try
                        ' B to E are the four balance columns left after the deletions, so all of
                        ' them get the Comma number style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:E").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    Try
                        ' If row 2 is empty in its first five cells after the deletions, no
                        ' account remained. The whole sheet is cleared and replaced with the "No
                        ' Records Found" message.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Try
                        ' Columns B to G are right-aligned by selecting their row-2 cells and
                        ' widening the selection to whole columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                Catch ex As Exception
                    ' An error in the sheet output closes the progress bar, restores screen
                    ' updating and reports the error.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("A/cs used only in Current Year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
            EndProgressBar()
        Catch ex As Exception
            ' Parsing or grid-filling errors land here and are reported with the same caption as
            ' the output errors.
            MessageBox.Show("A/cs used only in Current Year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' This call is also reached after the outer handler above, so the progress bar is closed
        ' on that path too.
        EndProgressBar()
    End Sub

End Class
