' Builds an Excel worksheet of overdue payable bills by sending an XML export request for the
' "Overdue Payables" report over a from/to year range, parsing the reply, and pasting it into a
' new sheet. Data moves through three stages: the reply's XML nodes are read into parallel lists,
' the lists fill the DGV_OverDue grid with one row per bill date, and the grid is copied through
' the system clipboard into a sheet whose name comes from ListOfSheetNames. After formatting, the
' sheet is filtered on column G for values below 180, and the selected data rows are deleted when
' that column's minimum is below 180. Most steps swallow their own exceptions, so a failing step
' leaves the sheet partly formatted rather than stopping the run.
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Xml
Imports System.Reflection
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass. The early exits are a failed connection, an empty reply,
    ''' a parse failure, or an empty grid once the sheet has been named. Each of these returns
    ''' before the column G filtering at the end. All sheet work acts on whatever sheet is active,
    ''' so the order of the Add, rename and Select calls decides which sheet is changed.
    ''' </summary>
    Private Sub OverDue_CreditorsGreaterThen180Days()
        ' Screen redraw is turned off during the many sheet operations that follow. The
        ' connection-failure path turns it back on before leaving.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The grid is reused on every run and is later copied wholesale to the sheet, so rows left
        ' from an earlier run would be exported again.
        DGV_OverDue.Rows.Clear()

        Dim ik_rows As Integer

        Try
            Dim Response_stream As String = Nothing
            RequestXML = Nothing
            Try
                ' Both source options build the same request, which covers 1 April of year
                ' gReMinVal to 31 March of year gReMaxVal. If neither option is checked,
                ' RequestXML stays Nothing.
                If Rb_TallyGateway.Checked Then
                    RequestXML =
"<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    RequestXML =
"<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                gReSecFld = RequestXML
                Response_stream = Nothing
                Response_stream = Response_TallyRequest()

                Try
                    ' Every "?" is stripped from the reply before parsing. If the reply is
                    ' Nothing, Replace throws, the exception is swallowed, and Response_stream
                    ' stays Nothing for the empty check below.
                    Response_stream = Response_stream.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic a String compared with = Nothing is also True for an empty string,
            ' so an empty reply ends the run here too.
            If Response_stream = Nothing Then
                MessageBox.Show("Creditors - Bill Wise OS > 180 Days: No data received from Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim doc As New XmlDocument
                ' With no resolver, the document does not fetch external DTDs or entities named in
                ' the reply.
                doc.XmlResolver = Nothing
                Try
                    ' If the response string fails to parse, GetNewXMLFile is called and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. If that load
                    ' fails too, the outer catch reports the error and ends the run.
                    doc.Load(New StringReader(Response_stream))
                Catch ex As Exception
                    GetNewXMLFile(Response_stream)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim nodelist As XmlNodeList

                ' The path is absolute, so the list holds the root element only when that root is
                ' ENVELOPE. Any other root yields no nodes, no grid rows and, later, the "No
                ' Records Found" sheet.
                nodelist = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim cnnme As String = Nothing
                Dim ListOfBSill_Date As New ArrayList
                Dim cnadd1 As String = Nothing
                Dim ListOfBill_Ref As New ArrayList
                Dim cntgp As String = Nothing
                Dim ListOfBill_Party As New ArrayList
                Dim cnptn As String = Nothing
                Dim ListOfBill_Amount As New ArrayList
                Dim cnoa1 As String = Nothing
                Dim ListOfBill_CL_days As New ArrayList
                Dim cnoa2 As String = Nothing
                Dim ListOfBill_Due_Date As New ArrayList
                Dim cnbcr As String = Nothing
                Dim ListOfBill_Over_Due_Days As New ArrayList

                ' The seven lists are parallel. Item i of each is assumed to describe the same
                ' bill, because bills are matched by position in document order and not by
                ' nesting.
                For Each r As XmlNode In nodelist

                    Dim node_cnPSTL1 As XmlNodeList = r.SelectNodes("BILLFIXED/BILLDATE")
                    For Each r_cnPSTL1 As XmlNode In node_cnPSTL1
                        Try : cnnme = r_cnPSTL1.InnerText : ListOfBSill_Date.Add(cnnme) : Catch ex As Exception : End Try
                    Next

                    Dim node_cnPSTL2 As XmlNodeList = r.SelectNodes("BILLFIXED/BILLREF")
                    For Each r_cnPSTL2 As XmlNode In node_cnPSTL2
                        Try : cnadd1 = r_cnPSTL2.InnerText : ListOfBill_Ref.Add(cnadd1) : Catch ex As Exception : End Try
                    Next

                    Dim node_cnPSTL3 As XmlNodeList = r.SelectNodes("BILLFIXED/BILLPARTY")
                    For Each r_cnPSTL3 As XmlNode In node_cnPSTL3
                        Try : cntgp = r_cnPSTL3.InnerText : ListOfBill_Party.Add(cntgp) : Catch ex As Exception : End Try
                    Next

                    Dim node_cnPSTL4 As XmlNodeList = r.SelectNodes("BILLOP")
                    For Each r_cnPSTL4 As XmlNode In node_cnPSTL4
                        Try : cnptn = r_cnPSTL4.InnerText : ListOfBill_Amount.Add(cnptn) : Catch ex As Exception : End Try
                    Next

                    Dim node_cnPSTL5 As XmlNodeList = r.SelectNodes("BILLCL")
                    For Each r_cnPSTL5 As XmlNode In node_cnPSTL5
                        Try : cnoa1 = r_cnPSTL5.InnerText : ListOfBill_CL_days.Add(cnoa1) : Catch ex As Exception : End Try
                    Next

                    Dim node_cnPSTL6 As XmlNodeList = r.SelectNodes("BILLDUE")
                    For Each r_cnPSTL6 As XmlNode In node_cnPSTL6
                        Try : cnoa2 = r_cnPSTL6.InnerText : ListOfBill_Due_Date.Add(cnoa2) : Catch ex As Exception : End Try
                    Next

                    Dim node_cnPSTL7 As XmlNodeList = r.SelectNodes("BILLOVERDUE")
                    For Each r_cnPSTL7 As XmlNode In node_cnPSTL7
                        Try : cnbcr = r_cnPSTL7.InnerText : ListOfBill_Over_Due_Days.Add(cnbcr) : Catch ex As Exception : End Try
                    Next

                    ' The row count follows the number of BILLDATE nodes. If another list is
                    ' shorter, indexing past its end throws, the exception is swallowed, and that
                    ' cell stays empty. For example, with 3 dates and 2 BILLOP values, row 3 has
                    ' no amount.
                    For i_Rows As Integer = 0 To node_cnPSTL1.Count - 1
                        DGV_OverDue.Rows.Add()
                        Try
                            ' Grid columns 0 to 6 receive, in order: bill date, reference, party,
                            ' opening amount, BILLCL value, due date and overdue days. The
                            ' alignment, comma style and column G filter below rely on this order.
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(0).Value = ListOfBSill_Date(i_Rows)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(1).Value = ListOfBill_Ref(i_Rows)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(2).Value = ListOfBill_Party(i_Rows)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(3).Value = ListOfBill_Amount(i_Rows)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(4).Value = ListOfBill_CL_days(i_Rows)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(5).Value = ListOfBill_Due_Date(i_Rows)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(6).Value = ListOfBill_Over_Due_Days(i_Rows)
                        Catch ex As Exception
                        End Try

                    Next

                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in reading Tally data: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim i_Loop As Integer

            ' An empty grid still gets its own sheet, placed after the active one, that reads only
            ' "No Records Found" in bold. If naming the sheet fails, control falls through to the
            ' post-processing below.
            If DGV_OverDue.RowCount = 0 Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim NewWsItems_BS_1 As String = "LL_CredOutstandingGr180days"
                Try
                    Dim NewWsItems_BS_1_sheetName As String = ListOfSheetNames(NewWsItems_BS_1)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & NewWsItems_BS_1_sheetName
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
                    ' The new sheet goes after the active one. If that placement fails,
                    ' Worksheets.Add is called with no arguments and Excel's default position is
                    ' used.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try
                Dim NewWsItems_BS_2 As String
                NewWsItems_BS_2 = "LL_CredOutstandingGr180days"
                Try
                    Dim NewWsItems_BS_2_sheetName As String = ListOfSheetNames(NewWsItems_BS_2)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & NewWsItems_BS_2_sheetName
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' Row 1 takes the grid's header texts, one per column, so the data paste must
                ' start at row 2.
                For i_Loop = 0 To DGV_OverDue.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i_Loop + 1) = DGV_OverDue.Columns(i_Loop).HeaderText.ToString
                Next
                Dim wsActive3 As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missing As Object = System.Reflection.Missing.Value
                With wsActive3
                    .Range("A1", missing).EntireRow.Font.Bold = True

                    ' Headers are excluded from the copied text because row 1 is already filled.
                    ' SelectAll makes GetClipboardContent return every cell as tab-separated
                    ' Unicode text.
                    DGV_OverDue.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_OverDue.SelectAll()
                    '' Copy directly from the clipboard's text
                    Dim data As String = TryCast(DGV_OverDue.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(data, TextDataFormat.UnicodeText)

                    ' The paste target spans row 2 to RowCount + 1, so 10 grid rows land in rows 2
                    ' to 11, ending at the column ConvertToLetter gives for the column count.
                    .Range("A2:" & ConvertToLetter(DGV_OverDue.ColumnCount) & DGV_OverDue.RowCount + 1, missing).Select()
                    .Paste()

                    ' The system clipboard was overwritten for the paste and is now emptied, so
                    ' whatever the user had copied before the run is gone.
                    Clipboard.Clear()
                End With
                releaseObject1(wsActive3)

                ' Format over header
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ''this code helps to align the all data in sheet Top
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                ' Row 2 is selected just before, so the freeze falls below the header row and
                ' keeps it in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                'VerticalCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                'HorizontalAlignment as Center
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                'Font Bold
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim iRowCount_New As Object
                ' After autofit, any column wider than 80 is capped at 80 and wrapped. For
                ' example, a party-name column autofitted to 120 becomes 80 wide, and its text
                ' wraps onto more lines.
                For iRowCount_New = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iRowCount_New + 1).entirecolumn.select()

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iRowCount_New + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iRowCount_New + 1).select()
                Next
                'END_FORMAT
            End If

            Try
                ' Column A (bill date) is aligned right, B:C (reference and party) left, and D:G
                ' (the amount, BILLCL, due date and overdue-days columns) right.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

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
                    ' If cells A2 to E2 are all empty after renaming, the sheet is treated as
                    ' having no data. Every cell is cleared and replaced by the "No Records Found"
                    ' message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            ' Alerts are suppressed so the later row deletion does not stop at a confirmation
            ' prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                Globals.ThisAddIn.Application.Activesheet.Columns("D:E").EntireColumn.Select()
                ' Comma style is applied to D:E, which hold the opening amount and the BILLCL
                ' value.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
        Catch ex As Exception
            ' A failure anywhere above still leads into the column G filtering below, which runs
            ' on the active sheet.
            EndProgressBar()
        End Try

        ' Used rows include the header. For example, 1 header and 4 bills give ik_rows = 5.
        ik_rows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("G" & (ik_rows + 1)).Select()
                ' This is a temporary MIN formula written just below the data. With ik_rows = 5 it
                ' goes into G6 as =MIN(R[-4]C:R[-1]C), which covers G2:G5.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(R[-" & (ik_rows - 1) & "]C:R[-1]C)"

                Dim ik_OverDueMinValueText As String = Globals.ThisAddIn.Application.ActiveSheet.Range("G" & (ik_rows + 1)).Value
                ' If the minimum is not a number, CInt throws and the catch skips the filtering
                ' entirely, leaving all rows in place.
                Dim ik_OverDueMinValue As Integer = CInt(ik_OverDueMinValueText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("G" & (ik_rows + 1)).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Filtering and deletion happen only when some overdue-days value is below 180.
                ' For example, a minimum of 200 leaves the sheet unchanged. Rows 2 to ik_rows are
                ' selected before the filter on column G (field 7) for values under 180, and that
                ' selection is then deleted with an upward shift.
                If ik_OverDueMinValue < 180 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & ik_rows).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & ik_rows).AutoFilter(Field:=7, Criteria1:="<180", Operator:=XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' ShowAllData removes the filter's hiding so that all remaining rows show. If no
                ' filter is active it throws, which the catch absorbs.
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        Try
            ' This is a final empty check after the deletion. Under late binding an empty cell
            ' compares equal to both 0 and Nothing, so a blank row 2 clears the sheet down to "No
            ' Records Found".
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0 And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try
    End Sub
End Class
