' Fetches a ledger-wise trial balance from Tally with an XML export request, loads it into the
' DGV_NoTrans grid, and writes the accounts that show no debit or credit amount to a new Excel
' worksheet. The request text goes through GlobalVariable1 to Response_TallyRequest, and the
' cleaned reply is parsed with XmlDocument, where each account name is paired by position with its
' amount block. Rows with any movement, and the Profit & Loss row, are blanked in the grid rather
' than removed. The Excel stage then drops those rows by deleting every row whose opening-balance
' column is blank. Screen updating is switched off at the start and restored on the error paths,
' and EndProgressBar closes the progress bar.
Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports System.Xml
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; it reads the year bounds GReMinVal and GReMaxVal and
    ''' the two radio buttons, and leaves its result only in the grid and on the new sheet.
    ''' </summary>
    Private Sub OnlyBalNotTrans()
        ' Switched off so the many Select and column operations below are not redrawn one by one;
        ' each error path sets it back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Cleared first so rows from an earlier run cannot reach the sheet; the RowCount check
        ' further down depends on this.
        Me.DGV_NoTrans.Rows.Clear()

        Dim Data As String = Nothing
        ' Reset so that a request from an earlier call is not reused; if neither radio button is
        ' checked, the request stays Nothing when it is sent.
        GlobalVariable1.RequestXML = Nothing

        Try

            If Me.Rb_TallyGateway.Checked = True Then
                ' The period runs from 01-Apr of GReMinVal to 31-Mar of GReMaxVal. For example,
                ' 2023 and 2024 give 01-Apr-2023 to 31-Mar-2024. Opening and transaction amounts
                ' are requested separately, not netted, because the loop reads the opening, debit,
                ' credit and closing nodes on their own.
                GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                  "<HEADER>" & _
                                  "<VERSION>1</VERSION>" & _
                                  "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                  "<TYPE>Data</TYPE>" & _
                                  "<ID>Trial Balance</ID>" & _
                                  "</HEADER>" & _
                                  "<BODY>" & _
                                  "<DESC>" & _
                                  "<STATICVARIABLES>" & _
                                  "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                  "<DSPShowNett>No</DSPShowNett>" & _
                                  "<DSPShowOpening>Yes</DSPShowOpening>" & _
                                  "<DSPShowTrans>Yes</DSPShowTrans>" & _
                                  "</STATICVARIABLES>" & _
                                  "<TDL>" & _
                                  "<TDLMESSAGE>" & _
                                  "<REPORT NAME=""TrialBalance"" ISMODIFY=""Yes"">" & _
                                  "<ADD>  SET: IsLedgerWise :""Yes""</ADD>" & _
                                   "<ADD> SET: SVFROMDATE :""01-Apr-" & GReMinVal & """</ADD>" & _
                                  "<ADD> SET: SVTODATE :""31-Mar-" & GReMaxVal & """</ADD>" & _
                                  "</REPORT>" & _
                                  "</TDLMESSAGE>" & _
                                  "</TDL>" & _
                                  "</DESC>" & _
                                  "</BODY>" & _
                                  "</ENVELOPE>"

            ElseIf Me.Rb_Custom.Checked = True Then
                ' Builds the same request text as the gateway branch, with the same 01-Apr to
                ' 31-Mar dates.
                GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                             "<HEADER>" & _
                             "<VERSION>1</VERSION>" & _
                             "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                             "<TYPE>Data</TYPE>" & _
                             "<ID>Trial Balance</ID>" & _
                             "</HEADER>" & _
                             "<BODY>" & _
                             "<DESC>" & _
                             "<STATICVARIABLES>" & _
                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                             "<DSPShowNett>No</DSPShowNett>" & _
                             "<DSPShowOpening>Yes</DSPShowOpening>" & _
                             "<DSPShowTrans>Yes</DSPShowTrans>" & _
                             "</STATICVARIABLES>" & _
                             "<TDL>" & _
                             "<TDLMESSAGE>" & _
                             "<REPORT NAME=""TrialBalance"" ISMODIFY=""Yes"">" & _
                             "<ADD>  SET: IsLedgerWise :""Yes""</ADD>" & _
                              "<ADD> SET: SVFROMDATE :""01-Apr-" & GReMinVal & """</ADD>" & _
                             "<ADD> SET: SVTODATE :""31-Mar-" & GReMaxVal & """</ADD>" & _
                             "</REPORT>" & _
                             "</TDLMESSAGE>" & _
                             "</TDL>" & _
                             "</DESC>" & _
                             "</BODY>" & _
                             "</ENVELOPE>"
            End If

            ' The request text is also stored in gReSecFld before Response_TallyRequest is called,
            ' and that call returns the reply as a string.
            GlobalVariable1.gReSecFld = RequestXML
            Data = Nothing
            Data = Response_TallyRequest()


            Try
                ' Removes every "?" from the reply before parsing; when the reply is Nothing,
                ' Replace throws, the empty Catch swallows it, and Data stays Nothing for the
                ' check below.
                Data = Data.Replace("?", "")
            Catch ex As Exception
            End Try

            Try
                ' HttpReplace is called here and again after this outer Try; a failure in either
                ' call is ignored.
                HttpReplace()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any failure while building or sending the request ends here: the progress bar is
            ' closed, screen updating is restored, a message is shown, and nothing is written to
            ' the grid or the workbook.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End Try

        Try
            HttpReplace()
        Catch ex As Exception

        End Try

        ' In Visual Basic, comparing a String to Nothing with = is also true for an empty string,
        ' so a null reply and an empty reply both stop here.
        If Data = Nothing Or Data = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs with no transactions: No data received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try

            Dim xmlDoc As XmlDocument = New XmlDocument()
            xmlDoc.Load(New StringReader(Data))
            ' The absolute XPath selects the single ENVELOPE root, so DSPACCNAME and DSPACCINFO
            ' are read as its direct children.
            Dim xmlNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim GroupName As String = ""
            Dim BalanceInfo As String = ""
            Dim ClosingInfo As String = ""
            For Each xmlNode1 As XmlNode In xmlNodes
                Dim TempS As Integer = 0
                ' TempS counts the names already seen, and it is the position matched against
                ' TempRow below.
                For Each xmlNodes1 As XmlNode In xmlNode1.SelectNodes("DSPACCNAME")
                    GroupName = ""
                    Try
                        GroupName = xmlNodes1.SelectSingleNode("DSPDISPNAME").InnerText
                    Catch ex As Exception
                    End Try

                    Dim TempRow As Integer = 0
                    Try
                        For Each xmlNodes2 As XmlNode In xmlNode1.SelectNodes("DSPACCINFO")
                            ' Pairs the nth DSPACCNAME with the nth DSPACCINFO. For the third name
                            ' TempS is 2, so only the third info block (TempRow 2) is read, and
                            ' each name rescans the info blocks from the start.
                            If TempS = TempRow Then
                                Dim OPBal As String = Nothing
                                Dim ClBal As String = Nothing
                                Dim DrAmt As String = Nothing
                                Dim CrAmt As String = Nothing
                                Try
                                    ' When a node is missing, SelectSingleNode returns null and
                                    ' InnerText then throws, so the empty Catch leaves the amount
                                    ' as Nothing; the three reads below work the same way.
                                    OPBal = xmlNodes2.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText

                                Catch ex As Exception
                                End Try
                                Try
                                    DrAmt = xmlNodes2.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    CrAmt = xmlNodes2.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    ClBal = xmlNodes2.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText

                                Catch ex As Exception
                                End Try


                                ' Fills cell 0 with the name, cell 1 with the opening amount, cell
                                ' 3 with debit, cell 4 with credit and cell 5 with closing; cell 2
                                ' is only ever set to "", and its column is deleted from the sheet
                                ' later.
                                Me.DGV_NoTrans.Rows.Add()
                                Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(0).Value = (GroupName)
                                Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(1).Value = (OPBal)
                                Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(3).Value = (DrAmt)
                                Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(4).Value = (CrAmt)
                                Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(5).Value = (ClBal)

                                ' Keeps the row only when both the debit and the credit cell are
                                ' empty, and under late binding a Nothing cell compares equal to
                                ' "". A row with any movement has all seven cells blanked, but it
                                ' stays in the grid and still counts in RowCount.
                                If DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(3).Value = "" And DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(4).Value = "" Then
                                Else

                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(0).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(1).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(2).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(3).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(4).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(5).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(6).Value = ("")
                                End If
                                ' A closing amount containing "-" goes to cell 5 with the sign
                                ' removed; any other goes to cell 6 and cell 5 is cleared. For
                                ' example, "-1500.00" gives cell 5 "1500.00", and "1500.00" gives
                                ' cell 6 "1500.00". This runs after the blanking above, so a
                                ' blanked row can get a closing amount back while its name and
                                ' opening stay empty.
                                If ClBal Is Nothing Then
                                ElseIf ClBal.Contains("-") Then
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(5).Value = ClBal.Replace("-", "")
                                Else
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(6).Value = ClBal.Replace("-", "")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(5).Value = ("")
                                End If


                                ' The Profit & Loss A/c row is blanked fully, including the
                                ' closing amount placed just above.
                                If GroupName = "Profit & Loss A/c" Then
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(0).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(1).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(2).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(3).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(4).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(5).Value = ("")
                                    Me.DGV_NoTrans.Rows(DGV_NoTrans.RowCount - 1).Cells(6).Value = ("")
                                End If

                            End If
                            TempRow += 1
                        Next
                    Catch ex As Exception
                    End Try
                    ' Advances once per name even when the inner loop threw, so later names stay
                    ' aligned with their info blocks by position.
                    TempS += 1
                Next
            Next

            ' Starts at 1, so every column except the name column is right-aligned in the grid.
            For AutoC As Integer = 1 To Me.DGV_NoTrans.Columns.Count - 1
                Me.DGV_NoTrans.Columns(AutoC).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next

            ' GFName is the key looked up in GlobalVariable1.ListOfSheetNames, which supplies the
            ' sheet-name suffix after "Vch_".
            GFName = "LL_AccountWithNoTrans"


            ' RowCount is 0 only when the reply held no DSPACCNAME entries, because filtered rows
            ' remain as blank rows. A result in which every row was filtered out is caught by the
            ' row-2 check further down.
            If DGV_NoTrans.RowCount = 0 Then

                ' With the first argument omitted and the active sheet passed second,
                ' Worksheets.Add places the new sheet after the active one and makes it active,
                ' which the ActiveSheet calls that follow rely on.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GFNName As String = GFName
                Try
                    Dim aName As String = GlobalVariable1.ListOfSheetNames(GFNName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & aName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    ' Exit Sub inside this Try returns before the EndProgressBar calls at the end
                    ' of the method.
                    Exit Sub
                Catch ex As Exception
                End Try
            Else
                Try
                    Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim GFNName As String = GFName
                    Try
                        Dim aName As String = GlobalVariable1.ListOfSheetNames(GFNName)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & aName
                    Catch ex As Exception
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    ' Row 1 gets each grid column's header text, and the data rows are pasted
                    ' below it through the clipboard.
                    For i As Integer = 0 To Me.DGV_NoTrans.Columns.Count - 1

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Me.DGV_NoTrans.Columns(i).HeaderText.ToString()
                    Next

                    Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With xlWorkSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True

                        ' Copies without header text because row 1 already holds the headers. The
                        ' grid text replaces the clipboard contents, is pasted, and then the
                        ' clipboard is cleared.
                        Me.DGV_NoTrans.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Me.DGV_NoTrans.SelectAll()
                        Dim strXLCopy As String = TryCast(Me.DGV_NoTrans.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(strXLCopy, TextDataFormat.UnicodeText)

                        ' The paste target starts at A2 and ends at row RowCount + 1 because of
                        ' the header row; for example, 40 grid rows end at row 41.
                        .Range("A2:" & ConvertToLetter(DGV_NoTrans.ColumnCount) & DGV_NoTrans.RowCount + 1, misValue).Select()
                        .Paste()
                        Clipboard.Clear()
                    End With

                    releaseObject1(xlWorkSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    ' After autofit, every used column wider than 80 is cut back to 80.
                    For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                    Next

                    Try
                        ' Deletes E, D and C from right to left so each letter still points at the
                        ' grid column it held: E credit, D debit, and C the unused cell 2. This
                        ' leaves A name, B opening, C the "-" closing amount and D the other
                        ' closing amount.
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
                        ' Deletes every row whose opening amount in B is blank, which removes the
                        ' rows blanked for movement or for Profit & Loss and any account without
                        ' an opening amount. When B has no blank cells, SpecialCells throws and
                        ' the empty Catch leaves all rows in place.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception
                    End Try

                    Try
                        ' Once the filter has used it, the opening column is removed, leaving A
                        ' name, B the closing amounts that had "-" and C the other closing
                        ' amounts.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete()
                    Catch ex As Exception
                    End Try

                    Try
                        ' Removes the first row under the header only when it holds no account name.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").EntireRow.Delete()
                    Catch ex As Exception
                    End Try

                    ' Applies the Comma style to the two closing-amount columns, B and C, left
                    ' after the deletions.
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

                    Try
                        ' Sets an AutoFilter on the header row, starting from A1.
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try

                    Try
                        ' When the first five cells of row 2 are all empty, no account survived
                        ' the deletions. The whole sheet is then cleared and marked "No Records
                        ' Found", matching the empty-grid branch.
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
                        ' Right-aligns whole columns B through G, and the selection then returns
                        ' to A1.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try

                    ' On this success path, alerts and screen updating are both left off; they are
                    ' not set back to True here.
                    Globals.ThisAddIn.Application.DisplayAlerts = False


                    Globals.ThisAddIn.Application.ScreenUpdating = False
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("A/cs with no transactions: " & ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
            ' On success, EndProgressBar runs here and again at the end of the method, and the
            ' outer Catch below does not call it.
            EndProgressBar()
        Catch ex As Exception
            MessageBox.Show("A/cs with no transactions: " & ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try


        EndProgressBar()

    End Sub


End Class
