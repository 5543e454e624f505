' Fetches a ledger-wise trial balance from Tally through its XML export request, pairs each
' account name with its balances in DGV_UsedCurrentYear, and writes the surviving rows to a new
' Excel worksheet. UsedOnlyCurrentYear runs the whole path in order: it builds the request string,
' gets the reply from Response_TallyRequest, parses the XML into the grid, then pastes the grid
' into a sheet and reshapes it there. Rows rejected during parsing keep an empty name in the first
' column. The later SpecialCells blank-row deletion on column A relies on that empty name to
' remove them.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.IO
Imports System.Math

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Produces no return value; its results are the filled grid and a new active worksheet. Every
    ''' failure is reported through a message box rather than thrown to the caller.
    ''' </summary>
    Private Sub UsedOnlyCurrentYear()
        ' Screen updating stays off through the many Select and format calls below. The error
        ' paths turn it back on before returning.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Clearing first keeps a rerun from appending to earlier rows, and the later RowCount = 0
        ' test relies on this.
        DGV_UsedCurrentYear.Rows.Clear()
        Dim Response As String = Nothing
        ' If neither radio button is checked, RequestXML stays Nothing.
        RequestXML = Nothing
        Try
            ' Both branches build the same request: the Trial Balance report in XML, ledger-wise,
            ' with opening and transaction columns, for 01-Apr-gReMinVal to 31-Mar-gReMaxVal. For
            ' example, 2022 and 2023 give 01-Apr-2022 to 31-Mar-2023.
            If Rb_TallyGateway.Checked = True Then
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowNett>No</DSPShowNett><DSPShowOpening>Yes</DSPShowOpening><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD>  SET: IsLedgerWise :""Yes""</ADD><ADD> SET: SVFROMDATE :""01-Apr-" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & gReMaxVal & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ElseIf Rb_Custom.Checked = True Then
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowNett>No</DSPShowNett><DSPShowOpening>Yes</DSPShowOpening><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD>  SET: IsLedgerWise :""Yes""</ADD><ADD> SET: SVFROMDATE :""01-Apr-" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & gReMaxVal & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            End If

            ' Response_TallyRequest takes no arguments, so it can reach the request only through
            ' shared fields such as RequestXML and gReSecFld. Both are set before the call.
            gReSecFld = RequestXML
            Response = Nothing
            Response = Response_TallyRequest()

            Try
                ' Removes every "?" before parsing. A Nothing reply makes Replace throw, which is
                ' swallowed here, and the empty-response check below then handles that case.
                Response = Response.Replace("?", "")
            Catch ex As Exception

            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' A connection failure ends the run before any parsing, with the progress bar closed
            ' and screen updating restored.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try

        ' Under VB string comparison, an empty response also equals Nothing, so both end the run
        ' with a message.
        If (Response = Nothing) Or (Response = Nothing) Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs used only in Current Year: No data received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            'Creating XmlDocument object
            Try
                ' Malformed XML throws from Load and lands in the outermost Catch of this block,
                ' which shows the message.
                Dim _Doc As New XmlDocument()
                _Doc.Load(New StringReader(Response))
                ' The absolute path selects only the root element, so the outer loop runs at most
                ' once.
                Dim _nodeList As XmlNodeList = _Doc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim Dummy1 As String = ""
                Dim Dummy2 As String = ""
                Dim Dummy3 As String = ""

                For Each _nodeAll As XmlNode In _nodeList ' Reads Complete Nodes

                    ' Dummy counts DSPACCNAME nodes, and the inner loop's Dummy0 counts DSPACCINFO
                    ' nodes. The nth name is paired with the nth info node purely by position, so
                    ' the two sequences must match in order and count. Each name rescans every
                    ' info node: with 300 accounts, that is 90,000 visits.
                    Dim Dummy As Integer = 0
                    For Each _node As XmlNode In _nodeAll.SelectNodes("DSPACCNAME")
                        Dummy1 = ""
                        Try
                            ' A missing DSPDISPNAME makes InnerText throw on Nothing, so the name
                            ' stays "". That leaves the row unnamed, and it is later deleted from
                            ' the sheet.
                            Dummy1 = _node.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try


                        Dim Dummy0 As Integer = 0
                        Try
                            For Each _NodeNew As XmlNode In _nodeAll.SelectNodes("DSPACCINFO")
                                ' Only the info node whose position equals Dummy is processed.
                                ' Every other node jumps straight to the counter increment at
                                ' GoTo1.
                                If Dummy <> Dummy0 Then
                                    GoTo GoTo1
                                End If
                                ' A missing amount node leaves its variable Nothing.
                                Dim Op_Amt As String = Nothing
                                Dim Cl_Amt As String = Nothing
                                Dim Dr_Amt As String = Nothing
                                Dim Cr_Amt As String = Nothing

                                Try
                                    ' Each amount read sits in its own Try, so one missing node
                                    ' does not stop the others from being read.
                                    Op_Amt = _NodeNew.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    Dr_Amt = _NodeNew.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    Cr_Amt = _NodeNew.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    Cl_Amt = _NodeNew.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                ' Row layout: 0 holds the name, 1 the raw opening amount, 3 the
                                ' debit with minus signs removed, 4 the credit and 5 the raw
                                ' closing amount. Cells 2 and 6 are filled by the sign split
                                ' further down.
                                DGV_UsedCurrentYear.Rows.Add()
                                DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(0).Value = Dummy1
                                DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(1).Value = Op_Amt
                                DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(3).Value = If(Dr_Amt, "").Replace("-", "")
                                DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(4).Value = Cr_Amt
                                DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(5).Value = Cl_Amt

                                ' This is a late-bound object comparison. If opening equals
                                ' closing (for example both "-500.00"), the row survives only when
                                ' both debit and credit are non-empty. A Nothing credit compares
                                ' equal to "", so it counts as empty.
                                If DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(1).Value = DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(5).Value Then
                                    If DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(3).Value <> "" And DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(4).Value <> "" Then
                                    Else
                                        ' Blanking the name is what marks the row for removal on
                                        ' the sheet. The sign split below may write amounts back
                                        ' into cells 1, 2, 5 or 6, but the empty name still gets
                                        ' the row deleted.
                                        DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(0).Value = ""
                                        DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(1).Value = ""
                                        DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(2).Value = ""
                                        DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(3).Value = ""
                                        DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(4).Value = ""
                                        DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(5).Value = ""
                                        DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(6).Value = ""
                                    End If
                                End If


                                ' Any account whose name contains this exact, case-sensitive text
                                ' is rejected, regardless of its amounts.
                                If Dummy1.Contains("Profit & Loss") Then
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(0).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(1).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(2).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(3).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(4).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(5).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(6).Value = ""
                                End If

                                ' Rejects rows with neither an opening nor a closing value. Under
                                ' VB comparison a Nothing cell also equals "".
                                If DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(1).Value = "" And DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(5).Value = "" Then
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(0).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(1).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(2).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(3).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(4).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(5).Value = ""
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(6).Value = ""
                                End If

                                ' Splits the opening amount by sign. "-2500.00" goes to cell 1 as
                                ' "2500.00", while "1200.00" goes to cell 2 and cell 1 is cleared.
                                ' This runs for rejected rows too, which is why the empty name,
                                ' not empty amounts, marks a row for removal.
                                If If(Op_Amt, "").Contains("-") Then
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(1).Value = Op_Amt.Replace("-", "")
                                Else
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(2).Value = Op_Amt
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(1).Value = ""
                                End If

                                ' Same split for the closing amount: minus-signed values go to
                                ' cell 5 without the sign, and all others go to cell 6.
                                If If(Cl_Amt, "").Contains("-") Then
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(5).Value = Cl_Amt.Replace("-", "")
                                Else
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(6).Value = Cl_Amt
                                    DGV_UsedCurrentYear.Rows(DGV_UsedCurrentYear.RowCount - 1).Cells(5).Value = ""
                                End If

GoTo1:
                                ' The GoTo1 label makes the counter advance for skipped info nodes
                                ' as well, keeping Dummy0 equal to the node's position.
                                Dummy0 = Dummy0 + 1
                            Next
                        Catch ex As Exception

                        End Try
                        ' Dummy advances even when the inner block threw, so later names stay
                        ' aligned with their info nodes.
                        Dummy = Dummy + 1
                    Next

                Next

                ' The name column (index 0) keeps its default alignment, and every amount column
                ' is right-aligned.
                For i = 1 To DGV_UsedCurrentYear.Columns.Count - 1
                    DGV_UsedCurrentYear.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                ' ListOfSheetNames turns this key into the suffix of the new sheet's name, which
                ' is then prefixed with "Vch_".
                GFName = "LL_AcsUsedOnlyCurrentYrs"
                ' With no grid rows, the new sheet gets only a bold "No Records Found" in A1.
                If (DGV_UsedCurrentYear.RowCount = 0) Then
                    ' Worksheets.Add activates the new sheet, so every later ActiveSheet call
                    ' works on it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim US As String = GFName
                    Try
                        Dim Sheet_Name = ListOfSheetNames(US)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & Sheet_Name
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
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                        Dim US As String = GFName
                        Try
                            Dim Sheet_Name = ListOfSheetNames(US)
                            Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & Sheet_Name
                        Catch
                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try

                        ' Excel cells are 1-based, so grid column i goes to sheet column i + 1 in
                        ' the header row.
                        For i = 0 To DGV_UsedCurrentYear.Columns.Count - 1
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_UsedCurrentYear.Columns(i).HeaderText.ToString
                        Next

                        Dim ExcelWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                        Dim misValue As Object = System.Reflection.Missing.Value
                        With ExcelWorkSheet
                            .Range("A1", misValue).EntireRow.Font.Bold = True
                            ' GetClipboardContent copies only selected cells, hence SelectAll.
                            ' Without header text, the rows come out as tab-separated lines that
                            ' paste under the headers. For example, 25 grid rows fill sheet rows 2
                            ' to 26.
                            DGV_UsedCurrentYear.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                            DGV_UsedCurrentYear.SelectAll()
                            Dim dataObj As String = TryCast(DGV_UsedCurrentYear.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                            Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
                            .Range("A2:" & ConvertToLetter(DGV_UsedCurrentYear.ColumnCount) & DGV_UsedCurrentYear.RowCount + 1, misValue).Select()
                            .Paste()
                            Clipboard.Clear()

                        End With
                        releaseObject1(ExcelWorkSheet)
                        With Globals.ThisAddIn.Application.ActiveSheet
                            .Tab.ColorIndex = 33
                            .columns.autofit
                            With .UsedRange
                                .VerticalAlignment = XlVAlign.xlVAlignTop
                                .HorizontalAlignment = XlHAlign.xlHAlignLeft
                            End With

                            .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                            ' Selecting row 2 before setting FreezePanes freezes exactly the
                            ' header row.
                            .Rows(2).Select()
                            .Application.ActiveWindow.FreezePanes = True
                            .cells(1, 1).select()

                            With .Cells(1, 1)

                                With .Entirerow
                                    .VerticalAlignment = XlVAlign.xlVAlignCenter
                                    .HorizontalAlignment = XlHAlign.xlHAlignCenter
                                    .font.bold = True
                                End With
                            End With
                            .columns.autofit
                            ' After autofit, any column wider than 80 is capped at 80.
                            For col As Integer = 0 To .UsedRange.columns.count - 1
                                .cells(1, col + 1).entirecolumn.select()
                                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                                .cells(1, col + 1).select()
                            Next
                        End With


                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet
                                ' E is deleted before D because deleting D first would shift E
                                ' left and remove the wrong column. These are grid columns 3 and 4
                                ' (debit and credit). Afterwards A holds the name, B and C the
                                ' opening split, and D and E the closing split.
                                .Columns("E:E").EntireColumn.Delete()
                            End With
                        Catch ex As Exception

                        End Try
                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet
                                .Columns("D:D").EntireColumn.Delete()
                            End With
                        Catch ex As Exception

                        End Try

                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet
                                ' An empty A2 means the first data row was rejected, so it is
                                ' removed at once.
                                If .Cells(2, 1).Value Is Nothing Then .Rows("2:2").EntireRow.Delete()
                            End With

                        Catch ex As Exception

                        End Try

                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet
                                ' Deletes every row whose column-A cell is blank within the used
                                ' range, which are the rows rejected during parsing. SpecialCells
                                ' raises an error when no blanks exist, and that error is
                                ' swallowed here.
                                .Columns("A:A").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                            End With
                        Catch ex As Exception

                        End Try
                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet
                                .Columns("B:E").EntireColumn.Select()
                                ' After the two deletions, B through E are exactly the four amount
                                ' columns.
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            End With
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
                            ' If row 2 is empty from A to E, nothing survived. The whole sheet
                            ' grid (A1:XFD1048576) is cleared and only the message is left.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet
                                ' Selecting B2:G2 and widening the selection to entire columns
                                ' right-aligns columns B through G.
                                .Range("B2:G2").Select()
                                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                                .cells(1, 1).select()
                            End With
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                    Catch ex As Exception
                        ' A failure while building the sheet is reported with this report's title,
                        ' and the sheet is left as far as it got.
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("A/cs used only in Current Year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If
                EndProgressBar()
            Catch ex As Exception
                ' This catches failures in XML loading and grid filling, such as an unparsable
                ' reply.
                MessageBox.Show("A/cs used only in Current Year: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try

            EndProgressBar()
        End If


    End Sub
End Class
