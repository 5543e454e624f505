' Builds an overdue-payables sheet in the active Excel workbook from an XML export. The request
' XML is placed in shared fields, a shared helper returns the response, and the response's flat
' bill elements are matched by position into rows of Dgv_Display. The grid is then pasted through
' the clipboard into a new sheet and formatted. Text cells are turned into numbers so a MIN over
' the overdue-days column can decide whether rows under 180 days are filtered out and deleted.
' Most steps swallow their own exceptions, so a failed step leaves the sheet partly formatted
' rather than stopping the run.
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export-to-sheet flow: request, parse, grid fill, paste, formatting and the
    ''' under-180-days cut. Screen updating is turned off at the start, and only the
    ''' connection-error path turns it back on before returning.
    ''' </summary>
    Private Sub OverDue_PayablesGreaterThen180Days()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Clearing the grid first keeps rows from an earlier run out of the positional fill and
        ' out of the clipboard copy.
        Dgv_Display.Rows.Clear()
        Dim filename As String = Nothing
        Try
            Dim XMLResponseString As String = Nothing
            ' RequestXML stays Nothing when neither radio button is checked, and that Nothing is
            ' still handed on as the request.
            RequestXML = Nothing
            Try
                If Rb_TallyGateway.Checked Then
                    ' The gateway option asks for the report with only opening bill amounts
                    ' switched on, so the report's own period applies.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    ' Dates are written as day/month/year with no zero padding: day 5 and month 3
                    ' become 5/3 followed by the four-digit year.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                ' Response_TallyRequest takes no argument, so the request must be stored in
                ' gReSecFld before that call is made.
                gReSecFld = RequestXML
                XMLResponseString = Nothing
                XMLResponseString = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Strips every question mark before parsing, including any that appear inside
                    ' data values.
                    XMLResponseString = XMLResponseString.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failure while building or sending the request closes the progress bar,
                ' restores screen updating and ends the run before any sheet is added.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' A missing or empty response ends the run quietly, with no sheet and no message.
            If XMLResponseString = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim XMLDoc As New XmlDocument()
                Try
                    ' The response is parsed in memory first; the file fallback is used only if
                    ' that parse throws.
                    XMLDoc.
Load(New StringReader(XMLResponseString))
                Catch ex As Exception
                    ' Falls back to loading test_Db.XML under pfFolderPath after handing the
                    ' response to GetNewXMLFile, so these two calls must keep this order.
                    GetNewXMLFile(XMLResponseString)
                    XMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' The absolute path matches only the document root, so this loop runs at most once
                ' and the lists are not shared across envelopes.
                Dim XMLNodeList As XmlNodeList = XMLDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim BillDateNew As String = Nothing
                ' Each field goes into its own list, and the lists are read back by position, so
                ' the nth date, reference, party, amounts, due date and overdue value form one
                ' row.
                Dim ListOfBillDate As New ArrayList()
                Dim BillRefNo As String = Nothing
                Dim ListOfBillRef As New ArrayList()
                Dim Party As String = Nothing
                Dim ListOfParty As New ArrayList()
                Dim BillOp As String = Nothing
                Dim ListOfBillOp As New ArrayList()
                Dim BillClosing As String = Nothing
                Dim ListOfBillClosing As New ArrayList()
                Dim DueOn As String = Nothing
                Dim ListOfDueOn As New ArrayList()
                Dim OverDue As String = Nothing
                Dim ListOfOverDue As New ArrayList()
                For Each SingleNodeList As XmlNode In XMLNodeList
                    ' BILLDATE and the other BILLFIXED children, plus the BILLOP, BILLCL, BILLDUE
                    ' and BILLOVERDUE elements, sit flat under the envelope; nothing in the XML
                    ' ties them into a bill except their order.
                    Dim NodeCol_BillDate As XmlNodeList = SingleNodeList.SelectNodes("BILLFIXED/BILLDATE")
                    For Each _node As XmlNode In NodeCol_BillDate
                        Try
                            BillDateNew = _node.InnerText
                            ListOfBillDate.Add(BillDateNew)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NodeCol_BillRef As XmlNodeList = SingleNodeList.SelectNodes("BILLFIXED/BILLREF")
                    For Each _node As XmlNode In NodeCol_BillRef
                        Try
                            BillRefNo = _node.InnerText
                            ListOfBillRef.Add(BillRefNo)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NodeCol_Party As XmlNodeList = SingleNodeList.SelectNodes("BILLFIXED/BILLPARTY")
                    For Each _node As XmlNode In NodeCol_Party
                        Try
                            Party = _node.InnerText
                            ListOfParty.Add(Party)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NodeCol_BillOp As XmlNodeList = SingleNodeList.SelectNodes("BILLOP")
                    For Each _node As XmlNode In NodeCol_BillOp
                        Try
                            BillOp = _node.InnerText
                            ListOfBillOp.Add(BillOp)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NodeCol_BillClosing As XmlNodeList = SingleNodeList.SelectNodes("BILLCL")
                    For Each _node As XmlNode In NodeCol_BillClosing
                        Try
                            BillClosing = _node.InnerText
                            ListOfBillClosing.Add(BillClosing)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NodeCol_DueOn As XmlNodeList = SingleNodeList.SelectNodes("BILLDUE")
                    For Each _node As XmlNode In NodeCol_DueOn
                        Try
                            DueOn = _node.InnerText
                            ListOfDueOn.Add(DueOn)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NodeCol_OverDue As XmlNodeList = SingleNodeList.SelectNodes("BILLOVERDUE")
                    For Each _node As XmlNode In NodeCol_OverDue
                        Try
                            OverDue = _node.InnerText
                            ListOfOverDue.Add(OverDue)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The row count follows the number of bill dates. If another list is shorter,
                    ' its index throws, and that cell's own Try leaves it blank while the rest of
                    ' the row still fills.
                    For i = 0 To (NodeCol_BillDate.Count - 1)
                        ' A new row is added and then addressed as the last row, RowCount - 1, so
                        ' the seven Try blocks below all write to the same row.
                        Dgv_Display.Rows.Add()
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ListOfBillDate(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ListOfBillRef(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ListOfParty(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ListOfBillOp(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ListOfBillClosing(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ListOfDueOn(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ListOfOverDue(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in reading Tally response: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            ' With no rows, the sheet gets only a message. A new sheet is inserted after the
            ' active one and becomes the active sheet.
            If Dgv_Display.RowCount = 0 Then
                Dim WS As Object
                WS = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                filename = "Cr_OutstandingGr180days"
                Try
                    ' If ListOfSheetNames or any later line here throws, the Exit Sub is skipped
                    ' and the run falls through to the shared formatting steps on this near-empty
                    ' sheet.
                    Dim ur_sheet As String = GlobalVariable1.ListOfSheetNames(filename)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ur_sheet
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                Catch ex As Exception
                End Try
            Else
                Dim WS As Object
                Try
                    ' Passing the current active sheet as the After argument places the report
                    ' just to its right; if that throws, a plain Add is used, which inserts the
                    ' sheet before the active one instead.
                    WS = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                        Globals.ThisAddIn.Application.ActiveWorkbook.
Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    WS = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try
                filename = "Cr_OutstandingGr180days"
                Try
                    Dim ur_sheet As String = GlobalVariable1.ListOfSheetNames(filename)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ur_sheet
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try

                ' Row 1 gets the grid's column header texts, so the sheet's columns follow the
                ' grid's column order.
                For i As Integer = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns.Item(i).HeaderText.ToString()
                Next

                ' Get the active sheet
                Dim sheet As Excel.Worksheet = Globals.ThisAddIn.Application.ActiveSheet
                sheet.Range("A1").EntireRow.Font.Bold = True

                ' Copying without header text leaves only data, which is pasted from row 2 under
                ' the headers written above.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                ' The grid's selection is read as tab-separated Unicode text and put on the system
                ' clipboard, replacing whatever the user had there; it is cleared after the paste.
                Dim copy_data As String = Convert.ToString(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText))
                Clipboard.SetText(CType(copy_data, String), TextDataFormat.UnicodeText)
                ' The paste target starts at A2 and ends at row RowCount + 1 in the column given
                ' by ConvertToLetter(ColumnCount); for 10 grid rows, the last row is 11.
                sheet.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                sheet.Paste()
                Clipboard.Clear()

                sheet = Nothing
                releaseObject1(sheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.
                    UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.
                    Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.
                    Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.
                    Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.
                    Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.
                    Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.
                    cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.
                    columns.autofit

                ' Each used column is autofitted and then capped at a width of 80 with wrapping
                ' turned on, so long party names do not stretch the sheet.
                For colwidth = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colwidth + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colwidth + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colwidth + 1).select
                Next
            End If
            Try
                ' Grid row 0 maps to sheet row 2 and grid column 0 to column A, which matches the
                ' paste. This also runs on the no-records fall-through, where an empty grid
                ' converts nothing.
                ConvertDataStylR_Sum(Dgv_Display, 2, 1)

            Catch ex As Exception
            End Try
            ' The date column A and the amount and day columns D through G are right-aligned. The
            ' reference and party columns B and C are left-aligned.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.
                    HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.
                    HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.
                    HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' AutoFilter is switched on over the data starting at A1. The later filter on
                ' column G depends on the sheet having this header row.
                Try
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
                    ' If row 2 is blank in A through E after formatting, the whole sheet is
                    ' cleared and replaced with the no-records message. VB's And evaluates all
                    ' five cell reads.
                    If Globals.ThisAddIn.Application.
                        ActiveSheet.Cells(2, 1).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.
                        Cells(2, 2).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.
                        Cells(2, 3).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.
                        Cells(2, 4).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.
                        Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            ' Excel prompts are switched off for the steps that follow, including the row
            ' deletion.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.
                    HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
            Try
                ' The Comma style applies to columns D and E, the opening and closing bill
                ' amounts.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        ' UsedRange.Rows.Count includes the header, so the data sits in rows 2 through
        ' intRowCount. This runs even after errors above and reads whichever sheet is now active.
        Dim intRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Try
                ' A temporary MIN formula goes one row below the data in column G. With
                ' intRowCount 11, it lands in G12 as R[-10]C:R[-1]C, which covers G2 through G11.
                ' It is cleared right after its value is read.
                Globals.ThisAddIn.Application.ActiveSheet.Range("G" & intRowCount + 1 & "").select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(R[-" & intRowCount - 1 & "]C:R[-1]C)"
                Dim oCurValue As String = CType(Globals.ThisAddIn.Application.ActiveSheet.Range("G" & intRowCount + 1 & "").Value, String)
                ' If the result cannot be turned into an Integer, the Catch skips the whole cut,
                ' and the formula cell is not cleared.
                Dim oInt As Integer = CType(oCurValue, Integer)
                Globals.ThisAddIn.Application.ActiveSheet.Range("G" & intRowCount + 1 & "").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select
                ' Only when at least one overdue value is under 180 are rows 2 to intRowCount
                ' selected, filtered on column 7 with "<180" and deleted while the filter is on.
                ' ShowAllData then lifts the filter so the remaining rows show.
                If oInt < 180 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & intRowCount & "").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & intRowCount & "").AutoFilter(Field:=7, Criteria1:="<180", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                End If
                Globals.ThisAddIn.Application.
                    ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            ' A second empty check after the deletion: an empty A2 compares equal to 0 here, so if
            ' C2 and D2 are also empty, the sheet is cleared and shows the no-records message.
            If Globals.ThisAddIn.Application.
                ActiveSheet.Cells(2, 1).Value = 0 And
                Globals.ThisAddIn.Application.ActiveSheet.
                Cells(2, 3).Value = Nothing And
                Globals.ThisAddIn.Application.ActiveSheet.
                Cells(2, 4).Value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Turns the text that the clipboard paste left in the sheet into numbers, for each grid
    ''' column whose filled cells are all numeric, so that the amount and overdue-days columns
    ''' sum, sort and compare as numbers (the MIN over column G that follows relies on it). The
    ''' grid's rows start on sheet row StartRow and its first column is sheet column StartCol.
    ''' </summary>
    Private Sub ConvertDataStylR_Sum(ByVal Grid As DataGridView, ByVal StartRow As Integer, ByVal StartCol As Integer)
        ' Each grid column is judged on its own. If one non-blank value is not numeric, the whole
        ' column stays text, and a column with only blanks is never marked numeric.
        For c As Integer = 0 To Grid.ColumnCount - 1
            Dim Numeric As Boolean = False
            For r As Integer = 0 To Grid.RowCount - 1
                ' Concatenating with an empty string turns a Nothing cell value into "" so that
                ' Trim and IsNumeric never see Nothing.
                Dim v As String = "" & Grid.Rows(r).Cells(c).Value
                ' Blank cells are skipped and neither prove nor disprove the column; for example,
                ' "300", "" and "1250.5" still make the column numeric.
                If v.Trim() = "" Then Continue For
                If Not IsNumeric(v) Then
                    Numeric = False
                    Exit For
                End If
                Numeric = True
            Next
            If Not Numeric Then Continue For
            For r As Integer = 0 To Grid.RowCount - 1
                ' The values are read back from the sheet cell, not from the grid, so the
                ' conversion applies to what the paste actually left there.
                Dim Cell As Object = Globals.ThisAddIn.Application.ActiveSheet.Cells(StartRow + r, StartCol + c)
                Dim v As String = "" & Cell.Value
                If v.Trim() <> "" AndAlso IsNumeric(v) Then
                    ' CDbl parses using the current culture, the same one IsNumeric used above.
                    ' Blank or non-numeric cells in a numeric column are left as they are.
                    Cell.Value = CDbl(v)
                End If
            Next
        Next
    End Sub
End Class
