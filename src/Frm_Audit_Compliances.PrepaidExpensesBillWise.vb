' Pulls bill-wise records from Tally through an XML export request, lists them in the
' DGV_PrepaidExpBillWise grid, then copies the grid onto a new worksheet in the active Excel
' workbook and formats it. The steps run in a fixed order: build RequestXML, call
' Response_TallyRequest, parse the reply with XmlDocument (with a file-based fallback), gather
' each field into its own list, fill grid rows by position, then add the sheet, paste through the
' clipboard and format. It shares class state with the rest of the form: RequestXML, gReSecFld,
' gReMinVal, gReMaxVal and pfFolderPath. Most failures are caught and ignored step by step, so a
' partial result still reaches the sheet; only connection errors and parse errors show a message
' box.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Compliances

    Private Sub PrepaidExpensesBillWise()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' DataSource is cleared before Rows.Clear because a DataGridView that is still data-bound
        ' throws InvalidOperationException when its rows are cleared directly.
        DGV_PrepaidExpBillWise.DataSource = Nothing
        DGV_PrepaidExpBillWise.Rows.Clear()
        Try
            Dim Response As String = Nothing
            Try
                RequestXML = Nothing
                'Request XML
                If (Rb_TallyGateway.Checked = True) Then
                    ' Asks Tally to export the "Overdue Receivables" report as XML, with inline
                    ' TDL changing the report's period to 1 April of gReMinVal through 31 March of
                    ' gReMaxVal and turning on ShowOpBillAmt. For example, gReMinVal 2022 and
                    ' gReMaxVal 2023 give 01/04/2022 to 31/03/2023. Doubled quotes in the VB
                    ' literal become single quote characters in the request.
                    RequestXML = "<ENVELOPE>" &
                                                     "<HEADER>" &
                                                        "<VERSION>1</VERSION>" &
                                                            "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                                            "<TYPE>Data</TYPE>" &
                                                            "<ID>Overdue Receivables</ID>" &
                                                    "</HEADER>" &
                                             "<BODY>" &
                                            "<DESC>" &
                                            "<STATICVARIABLES>" &
                                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                            "</STATICVARIABLES>" &
                                             "<TDL>" &
                                            "<TDLMESSAGE>" &
                                                 "<REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes"">" &
                                                    "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" &
                                                    "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" &
                                                    "<ADD> SET: ShowOpBillAmt :""Yes""</ADD>" &
                                                "</REPORT>" &
                                            "</TDLMESSAGE>" &
                                        "</TDL>" &
                                            "</DESC>" &
                                            "</BODY>" &
                                    "</ENVELOPE>"
                ElseIf (Rb_Custom.Checked = True) Then
                    ' The Rb_Custom branch builds the same envelope. If neither radio button is
                    ' checked, RequestXML stays Nothing when the request is sent.
                    RequestXML = "<ENVELOPE>" &
                                                     "<HEADER>" &
                                                        "<VERSION>1</VERSION>" &
                                                            "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                                            "<TYPE>Data</TYPE>" &
                                                            "<ID>Overdue Receivables</ID>" &
                                                    "</HEADER>" &
                                             "<BODY>" &
                                            "<DESC>" &
                                            "<STATICVARIABLES>" &
                                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                            "</STATICVARIABLES>" &
                                             "<TDL>" &
                                            "<TDLMESSAGE>" &
                                                 "<REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes"">" &
                                                     "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" &
                                                    "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" &
                                                    "<ADD> SET: ShowOpBillAmt :""Yes""</ADD>" &
                                                "</REPORT>" &
                                            "</TDLMESSAGE>" &
                                        "</TDL>" &
                                            "</DESC>" &
                                            "</BODY>" &
                                    "</ENVELOPE>"
                End If
                ' The request text is stored in gReSecFld as well as RequestXML before
                ' Response_TallyRequest is called, and that call's return value becomes the
                ' response text.
                gReSecFld = RequestXML
                Response = Nothing
                Response = Response_TallyRequest()
                Try
                    ' Every "?" is stripped from the reply before parsing. If Response is Nothing,
                    ' Replace throws and the exception is swallowed here, which leaves the empty
                    ' check further down to stop the run.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any exception while building or sending the request ends up here. The progress
                ' bar is closed, the message is shown, screen updating is restored, and the method
                ' returns before any sheet is created.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB a String compared with Nothing is also equal when it is "", so an empty reply
            ' exits here as well, and no worksheet is added.
            If Response = Nothing Then
                EndProgressBar()
                MessageBox.Show("No data received from Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                Dim XmlDoc As XmlDocument = New XmlDocument()
                Try
                    ' The reply is parsed from memory first. If that load fails, GetNewXMLFile is
                    ' handed the raw reply and the document is loaded from test_Db.XML under
                    ' pfFolderPath\PRISAREX\T_CAAT instead. A failure of that second load falls to
                    ' the catch block that reports reading errors.
                    XmlDoc.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    XmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path "/ENVELOPE" can match only the document root, so the outer
                ' loop runs once when the root is ENVELOPE and not at all otherwise.
                Dim oXmlNodeList As XmlNodeList = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim Bill_Date As String = Nothing
                ' Each output column gets its own ArrayList, and rows are rebuilt by index. The
                ' r-th BILLDATE is paired with the r-th BILLREF, BILLPARTY and so on, so the
                ' pairing depends on Tally emitting these elements in matching order and number.
                Dim BillDateArr As New ArrayList
                Dim Ref As String = Nothing
                Dim RefArr As New ArrayList
                Dim Party As String = Nothing
                Dim PartyArr As New ArrayList
                Dim BillOP As String = Nothing
                Dim BillOPArr As New ArrayList
                Dim BillCl As String = Nothing
                Dim BillClArr As New ArrayList
                Dim BillDue As String = Nothing
                Dim BillDueArr As New ArrayList
                Dim BillOverDue As String = Nothing
                Dim BillOverDueArr As New ArrayList
                For Each outer As XmlNode In oXmlNodeList
                    ' Date, reference and party come from BILLFIXED children, while the amount and
                    ' due fields below are read as direct children of ENVELOPE.
                    Dim oXmlDateNodeList As XmlNodeList = outer.SelectNodes("BILLFIXED/BILLDATE")
                    For Each Node As XmlNode In oXmlDateNodeList
                        Try
                            Bill_Date = Node.InnerText
                            BillDateArr.Add(Bill_Date)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim oXmlRefNodeList As XmlNodeList = outer.SelectNodes("BILLFIXED/BILLREF")
                    For Each Node As XmlNode In oXmlRefNodeList
                        Try
                            Ref = Node.InnerText
                            RefArr.Add(Ref)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim oXmlpartyNodeList As XmlNodeList = outer.SelectNodes("BILLFIXED/BILLPARTY")
                    For Each Node As XmlNode In oXmlpartyNodeList
                        Try
                            Party = Node.InnerText
                            PartyArr.Add(Party)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim oXmlBillOPNodeList As XmlNodeList = outer.SelectNodes("BILLOP")
                    For Each Node As XmlNode In oXmlBillOPNodeList
                        Try
                            BillOP = Node.InnerText
                            BillOPArr.Add(BillOP)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim oXmlBillNodeList As XmlNodeList = outer.SelectNodes("BILLCL")
                    For Each Node As XmlNode In oXmlBillNodeList
                        Try
                            BillCl = Node.InnerText
                            ' Every minus sign is removed from the closing amount, so "-1500.00"
                            ' becomes "1500.00". A hyphen anywhere else in the text is removed
                            ' too.
                            BillCl = BillCl.Replace("-", "")
                            BillClArr.Add(BillCl)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim oXmlDueNodeList As XmlNodeList = outer.SelectNodes("BILLDUE")
                    For Each Node As XmlNode In oXmlDueNodeList
                        Try
                            BillDue = Node.InnerText
                            BillDueArr.Add(BillDue)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim oXmloverDueNodeList As XmlNodeList = outer.SelectNodes("BILLOVERDUE")
                    For Each Node As XmlNode In oXmloverDueNodeList
                        Try
                            BillOverDue = Node.InnerText
                            BillOverDueArr.Add(BillOverDue)
                        Catch ex As Exception

                        End Try
                    Next
                    ' The row count comes from the BILLDATE nodes only. A shorter list for another
                    ' field throws on indexing, and that throw is caught per cell, leaving the
                    ' cell blank. Extra entries in a longer list are never shown. For example, 3
                    ' dates and 2 references give 3 rows, and the third row has no reference.
                    Dim r As Integer = 0
                    For r = 0 To oXmlDateNodeList.Count - 1
                        ' Add row
                        DGV_PrepaidExpBillWise.Rows.Add()
                        Try
                            ' Cells 0 to 6 receive date, reference, party, opening, closing, due
                            ' and overdue in that order, so the grid's column order must match
                            ' these indices.
                            DGV_PrepaidExpBillWise.Rows(DGV_PrepaidExpBillWise.RowCount - 1).Cells(0).Value = BillDateArr(r)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_PrepaidExpBillWise.Rows(DGV_PrepaidExpBillWise.RowCount - 1).Cells(1).Value = RefArr(r)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_PrepaidExpBillWise.Rows(DGV_PrepaidExpBillWise.RowCount - 1).Cells(2).Value = PartyArr(r)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_PrepaidExpBillWise.Rows(DGV_PrepaidExpBillWise.RowCount - 1).Cells(3).Value = BillOPArr(r)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_PrepaidExpBillWise.Rows(DGV_PrepaidExpBillWise.RowCount - 1).Cells(4).Value = BillClArr(r)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_PrepaidExpBillWise.Rows(DGV_PrepaidExpBillWise.RowCount - 1).Cells(5).Value = BillDueArr(r)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_PrepaidExpBillWise.Rows(DGV_PrepaidExpBillWise.RowCount - 1).Cells(6).Value = BillOverDueArr(r)
                        Catch ex As Exception
                        End Try

                    Next
                Next
            Catch ex As Exception
                ' A reading error is reported, but execution continues into sheet creation with
                ' whatever rows were added before the failure.
                EndProgressBar()
                MessageBox.Show("Error in reading Tally data: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' RowCount = Nothing compares the row count with 0, because Nothing converts to 0 for
            ' Integer, so this branch handles an empty grid.
            If (DGV_PrepaidExpBillWise.RowCount = Nothing) Then
                ' A new sheet is inserted after the active one and named "Vch_" plus the value
                ' ListOfSheetNames returns for "LL_PrepaidExpBillWise". A bold "No Records Found"
                ' is written in A1, and the method then returns.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ShtName As String = "LL_PrepaidExpBillWise"
                Try
                    Dim RetShtName As String = ListOfSheetNames(ShtName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & RetShtName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub
                Catch
                End Try
            Else
                Try
                    ' If placing the sheet after the active sheet fails, the sheet is added at
                    ' Excel's default position instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try
                Dim ShtName As String = "LL_PrepaidExpBillWise"
                Try
                    Dim RetShtName As String = ListOfSheetNames(ShtName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & RetShtName
                Catch
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim ix As Integer
                ' Headers go into row 1 from each grid column's HeaderText. The offset ix + 1 is
                ' needed because Excel cells are 1-based.
                For ix = 0 To DGV_PrepaidExpBillWise.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ix + 1) = DGV_PrepaidExpBillWise.Columns(ix).HeaderText.ToString
                Next
                Dim usedSheet As Object = Globals.ThisAddIn.Application.ActiveSheet 'Copy to active sheet and header bold
                Dim misValue As Object = System.Reflection.Missing.Value
                With usedSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    'Copy DataGridView
                    DGV_PrepaidExpBillWise.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    ' Grid data is moved to Excel through the clipboard: every cell is selected,
                    ' the selection is taken as tab-separated Unicode text without headers, and
                    ' that text replaces whatever the clipboard held. After the paste,
                    ' Clipboard.Clear empties the clipboard.
                    DGV_PrepaidExpBillWise.SelectAll()
                    Dim s As String = TryCast(DGV_PrepaidExpBillWise.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(s, TextDataFormat.UnicodeText)
                    ' The paste target spans from A2 to the last grid column and row. For example,
                    ' 7 columns and 10 rows give A2:G11, since row 1 holds the headers.
                    .Range("A2:" & ConvertToLetter(DGV_PrepaidExpBillWise.ColumnCount) & DGV_PrepaidExpBillWise.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' releaseObject1 is called on the sheet reference once the paste is done. Later
                ' steps reach the sheet again through ActiveSheet.
                releaseObject1(usedSheet)
                ' Formatting order matters here. Everything is first aligned top and left, then
                ' the header row is centred and bolded, and selecting row 2 before FreezePanes
                ' freezes the header row in place.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Each used column that autofits wider than 80 is capped at 80 with wrap text on,
                ' so long party names wrap instead of stretching the sheet.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count() - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If

            ' This overrides the earlier blanket left alignment: column A (date) is right-aligned,
            ' B:C (reference and party) left-aligned, and D:G (the numeric fields) right-aligned.
            ' Each range is set by selecting its row-2 cells and widening the selection to the
            ' whole columns.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                'Number field Right
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Applying AutoFilter from A1 adds filter buttons to the header row of the
                    ' pasted block. A failure here, such as on an empty region, is ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    ' HormoniseColName and HormoniseWorksheetName run after the data is in place,
                    ' and any exception from them is swallowed.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
            Catch ex As Exception

            End Try

            ' Alerts and screen updating are off for the remaining formatting steps. This method
            ' does not switch them back on in the paths that reach this point.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                'Cell Position A1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                'Center alignment
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            EndProgressBar()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select
                ' The Comma number style is applied to columns D:E, which hold the opening and
                ' closing amounts.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                ' Even when the grid had rows, the paste can leave row 2 empty. If the first five
                ' cells of row 2 are all empty, the whole sheet is cleared and replaced with "No
                ' Records Found", so an empty result never leaves a header-only table behind.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                                                 Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                                                 Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                                                 Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                                                 Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            EndProgressBar()
        Catch ex As Exception
            ' Any exception not caught by an inner handler ends the run here. Only the progress
            ' bar is closed, and no message is shown.
            EndProgressBar()
        End Try
    End Sub
End Class
