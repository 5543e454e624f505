' Builds an export request for negative-stock data over a financial-year range, fetches the XML
' reply, and fills DGV_NegativeStock with one row per stock name and its closing quantity, rate
' and value. The value is shown as negative. The grid is then copied through the clipboard onto a
' new worksheet added after the active one and formatted there; when nothing is found, the sheet
' says "No Records Found" instead. The shared fields RequestXML, gReSecFld, GFName and
' Ary_Exception_NegativeStock are set along the way, and the grid must be filled before the sheet
' is built because the sheet is written only from the grid.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole report in one pass: request, response, parse, grid, then worksheet. Most
    ''' steps sit in their own empty handlers, so a failing step is skipped and the rest still run.
    ''' </summary>
    Private Sub NegativeStock()
        ' Screen updating stays off while the sheet is built. Only the connection-failure handler
        ' and the outermost handler switch it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Emptied on each run so stock names from an earlier run do not carry over into this one.
        Ary_Exception_NegativeStock.Clear()
        Try
            Dim ResponseXML As String = Nothing
            RequestXML = Nothing
            Try
                ' Both branches build the same envelope. If neither option is checked, RequestXML
                ' stays Nothing from the line above, and that Nothing is what gets stored and
                ' sent.
                If Rb_TallyGateway.Checked Then
                    ' The period runs from 1 April of gReMinVal to 31 March of the following
                    ' value, gReMaxVal. For example, 2022 and 2023 give SVFROMDATE "01-Apr-2022"
                    ' and SVTODATE "31-Mar-2023".
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>NegativeStock</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>No</DSPShowAllAccounts><DSPShowOpening>No</DSPShowOpening><DSPShowInwards>No</DSPShowInwards><DSPShowOutwards>No</DSPShowOutwards><ShowConsumption>No</ShowConsumption></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "NegativeStock" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & gReMinVal & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & gReMaxVal & Chr(34) & "</ADD><ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD><ADD> SET: IsItemWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>NegativeStock</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>No</DSPShowAllAccounts><DSPShowOpening>No</DSPShowOpening><DSPShowInwards>No</DSPShowInwards><DSPShowOutwards>No</DSPShowOutwards><ShowConsumption>No</ShowConsumption></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "NegativeStock" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & gReMinVal & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & gReMaxVal & Chr(34) & "</ADD><ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD><ADD> SET: IsItemWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                ' The request is copied into gReSecFld before Response_TallyRequest is called, and
                ' that call takes no arguments.
                gReSecFld = RequestXML
                ResponseXML = Nothing
                ResponseXML = Response_TallyRequest()
                Try
                    ' Every question mark is stripped from the reply before parsing. If the reply
                    ' is Nothing, Replace throws and the empty handler leaves it as Nothing, which
                    ' the check further down catches.
                    ResponseXML = ResponseXML.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failure while fetching ends the progress display, reports the message,
                ' restores screen updating and leaves before any sheet is added.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' For a String, comparing with Nothing in VB also matches "", so both a missing reply
            ' and an empty reply stop here without adding a sheet.
            If ResponseXML = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim xdoc As XmlDocument = New XmlDocument()
                ' With no resolver, external DTDs or entities named in the reply are not fetched
                ' while the document loads.
                xdoc.XmlResolver = Nothing

                Try
                    xdoc.Load(New StringReader(ResponseXML))
                Catch ex As Exception
                    ' If the text does not parse as given, it goes to GetNewXMLFile and the
                    ' document is reloaded from test_Db.XML under pfFolderPath. A failure there is
                    ' caught by the outer handler, which reports it, and the sheet is still built
                    ' from whatever rows exist.
                    GetNewXMLFile(ResponseXML)
                    xdoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The path is absolute from the root, so the list holds the ENVELOPE root element,
                ' and the loop below reads its children.
                Dim xNodes As XmlNodeList = xdoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim StockIteName As String = ""
                Dim Ary_Date As New ArrayList()
                Dim StockDAte As String = ""
                Dim Ary_Vouc_No As New ArrayList()
                Dim StockName As String = ""
                For Each xNode As XmlNode In xNodes

                    '       StockName
                    Dim m As Integer = 0
                    ' Stock names and closing blocks are separate sibling lists under the
                    ' envelope, so they are matched by position. m counts names and n counts
                    ' closing blocks.
                    Dim xStockName As XmlNodeList = xNode.SelectNodes("DSPACCNAME")
                    For Each Stock As XmlNode In xStockName
                        ' Reset for each name, so a name node without DSPDISPNAME gives a row with
                        ' an empty name and is not added to Ary_Exception_NegativeStock.
                        StockName = ""
                        Try
                            StockName = Stock.SelectSingleNode("DSPDISPNAME").InnerText
                            Ary_Exception_NegativeStock.Add(StockName)
                        Catch ex As Exception

                        End Try
                        '       Closing
                        Dim n As Integer = 0
                        ' Every closing block is scanned for each name, and only the one whose
                        ' index equals the name's index is used. With names A and B and blocks C0
                        ' and C1, A pairs with C0 and B with C1. A name with no block at its
                        ' position gets no row.
                        Dim xClsng As XmlNodeList = xNode.SelectNodes("DSPSTKINFO/DSPSTKCL")
                        For Each Clsng As XmlNode In xClsng
                            If Not m = n Then
                                GoTo NextStatement1
                            End If
                            '           ClosingQty
                            Dim ClsngQy As String = Nothing
                            Dim ClsngRte As String = Nothing
                            Dim ClsngVal As String = Nothing

                            ' Each field is read separately, so a missing child node leaves only
                            ' that value as Nothing and the row is still added.
                            Try
                                ClsngQy = Clsng.SelectSingleNode("DSPCLQTY").InnerText
                            Catch ex As Exception

                            End Try
                            '           ClosingRate
                            Try
                                ClsngRte = Clsng.SelectSingleNode("DSPCLRATE").InnerText
                            Catch ex As Exception

                            End Try
                            '           Closing Value
                            Try
                                ClsngVal = Clsng.SelectSingleNode("DSPCLAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            ' GFName is a shared field. It is changed to "LL_NegativeStock" once
                            ' parsing ends, and that later value is what names the sheet.
                            GFName = "NegativeStock"
                            Try
                                ' Each new row is the last one, so RowCount - 1 addresses the row
                                ' just added for the cells that follow.
                                DGV_NegativeStock.Rows.Add()
                                Try
                                    DGV_NegativeStock.Rows(DGV_NegativeStock.RowCount - 1).Cells(0).Value = StockName
                                Catch ex As Exception

                                End Try
                                Try
                                    DGV_NegativeStock.Rows(DGV_NegativeStock.RowCount - 1).Cells(1).Value = Ary_Vouc_No(m)

                                Catch ex As Exception

                                End Try
                                Try
                                    DGV_NegativeStock.Rows(DGV_NegativeStock.RowCount - 1).Cells(2).Value = Ary_Date(m)
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_NegativeStock.Rows(DGV_NegativeStock.RowCount - 1).Cells(3).Value = ClsngQy
                                Catch ex As Exception

                                End Try
                                Try
                                    DGV_NegativeStock.Rows(DGV_NegativeStock.RowCount - 1).Cells(4).Value = ClsngRte
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Nothing also compares equal to "" here, so an absent or
                                    ' empty value leaves cell 5 blank. Otherwise the value gets a
                                    ' leading minus sign, for example "1250.00" becomes
                                    ' "-1250.00".
                                    If ClsngVal = "" Then
                                    Else
                                        DGV_NegativeStock.Rows(DGV_NegativeStock.RowCount - 1).Cells(5).Value = "-" & ClsngVal

                                    End If
                                Catch ex As Exception

                                End Try

                            Catch ex As Exception

                            End Try
NextStatement1:
                            n = n + 1
                        Next
                        ' m advances once per name node whether or not a row was added, which
                        ' keeps the positional pairing with the closing blocks in step.
                        m = m + 1
                    Next

                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            GFName = "LL_NegativeStock"
            ' An empty grid takes the first branch: a placeholder sheet with only "No Records
            ' Found".
            If DGV_NegativeStock.RowCount = 0 Then
                ' Worksheets.Add places the new sheet right after the current active sheet and
                ' makes it active, so the ActiveSheet calls that follow act on the new sheet.
                Dim Shnew As Object = (Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
                       (After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)))
                Dim GFName1 As String = GFName
                'Renaming Sheet
                Try
                    ' The sheet is named "Vch_" plus whatever ListOfSheetNames returns for
                    ' "LL_NegativeStock".
                    Dim Sheet_Name_LL1 As String = ListOfSheetNames(GFName1)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & Sheet_Name_LL1
                    Globals.ThisAddIn.Application("A1").select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                    Globals.ThisAddIn.Application("A1").select
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Reached only if every line above succeeds. If renaming or writing throws,
                    ' the handler lets control fall through to the shared formatting after the If
                    ' block.
                    Exit Sub
                Catch ex As Exception

                End Try
            Else

                ' For a non-empty grid, the same new-sheet step runs, followed by the headers, the
                ' pasted data and the formatting.
                Dim Shnew As Object = (Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
                                      (After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)))
                Dim GFname2 As String = GFName
                Try
                    Dim Sheet_Name_LL1 As String = ListOfSheetNames(GFname2)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & Sheet_Name_LL1
                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                Dim k As Integer

                ' Row 1 takes the grid's header texts, so the data is pasted from row 2 down.
                For k = 0 To DGV_NegativeStock.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = DGV_NegativeStock.Columns(k).HeaderText.ToString()
                Next
                Dim shColTitle As Object = Globals.ThisAddIn.Application.ActiveSheet
                shColTitle.Range("A1").EntireRow.Font.Bold = True
                ' Headers are left out of the clipboard copy because row 1 already holds them;
                ' otherwise they would be pasted twice.
                DGV_NegativeStock.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_NegativeStock.SelectAll()

                ' The selected grid cells are read back as Unicode tab-separated text and put on
                ' the system clipboard, replacing whatever the user had there, until it is cleared
                ' after the paste.
                Dim DataInClipboard As String = TryCast(DGV_NegativeStock.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(DataInClipboard, TextDataFormat.UnicodeText)
                ' The paste area starts at A2 and ends at the last grid column on row RowCount +
                ' 1. With 10 grid rows, for example, it ends on row 11.
                shColTitle.Range("A2:" & ConvertToLetter(DGV_NegativeStock.ColumnCount) & DGV_NegativeStock.RowCount + 1).Select()
                shColTitle.Paste()
                Clipboard.Clear()
                releaseObject1(shColTitle)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Freezing panes with row 2 selected keeps the header row in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                    .Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim row_count_ExportExcel1 As Object
                ' Columns autofitted wider than 80 are capped at 80, and text in them wraps so
                ' that long names stay readable.
                For row_count_ExportExcel1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (row_count_ExportExcel1 + 1)).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, (row_count_ExportExcel1 + 1)).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (row_count_ExportExcel1 + 1)).select
                Next
                ' C is deleted before B so that removing B does not shift the intended column C
                ' into B's place. Grid cells 1 and 2 are dropped, and the values from grid cells
                ' 3, 4 and 5 move to columns B, C and D.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete()
                Catch ex As Exception

                End Try

            End If
            ' With the two columns removed, A and B are left-aligned and C through E
            ' right-aligned. This runs for the empty-sheet path too when that path falls through.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Only the first 50 header cells are checked. Any column headed exactly "Rate" or
                ' "Value" gets the built-in "Comma" number style.
                For p = 50 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, p).Value = "Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(p).Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, p).Value = "Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(p).Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    End If

                Next
            Catch ex As Exception

            End Try
            Try
                ' Calling AutoFilter with no arguments on A1 toggles the filter on the block of
                ' data around it.
                Globals.ThisAddIn.Application("A1").Select
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception

            End Try

            Try
                ' This looks at row 2, columns A to E, as Object values compared with Nothing. An
                ' empty cell, an empty string or a numeric 0 all compare equal here, and And
                ' evaluates all five reads.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                    ' This range covers the full worksheet grid, so every cell is cleared before
                    ' the placeholder text is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            ' On this normal path, the routine returns with alerts and screen updating both
            ' switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            EndProgressBar()
        Catch ex As Exception
            ' The outermost handler catches any failure not handled above, reports it and restores
            ' screen updating. A sheet that was already added stays in the workbook.
            EndProgressBar()
            MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub

End Class
