' Asks Tally for its "Overdue Payables" report as XML, loads the bill fields into the Dgv_Display
' grid and copies that grid onto a new Excel worksheet. The request text goes into
' GlobalVariable1.RequestXML and gReSecFld before Response_TallyRequest is called. The reply is
' parsed from the string, or from a file that GetNewXMLFile writes when the string does not parse.
' The grid is moved to the sheet through the clipboard, formatted, and then cut back to bills
' overdue by 45 days or more. Screen updating is switched off at the start and is switched back on
' only on the connection-error path.
Imports System.IO
Imports System.Math
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order: build the request, fetch and parse, fill the grid, build the
    ''' sheet, format, filter on column G, then check for an empty result. Only the connection,
    ''' empty-reply, parse-error and no-rows paths leave early, so every other error lets the later
    ''' steps still run.
    ''' </summary>
    Private Sub OverDue_PayablesGreaterThen45Days()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim ColumnCount As Integer
        Try
            Dim HttpResult As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' If neither radio button is checked, RequestXML stays Nothing and that Nothing is
                ' what gets sent.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                      "<HEADER>" & _
                      "<VERSION>1</VERSION>" & _
                      "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                      "<TYPE>Data</TYPE>" & _
                      "<ID>Overdue Payables</ID>" & _
                      "</HEADER>" & _
                      "<BODY>" & _
                      "<DESC>" & _
                      "<STATICVARIABLES>" & _
                      "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                      "</STATICVARIABLES>" & _
                      "<TDL>" & _
                      "<TDLMESSAGE>" & _
                      "<REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes"">" & _
                      "<ADD>" & _
                     " SET: ShowOpBillAmt :" & Chr(34) & "Yes" & Chr(34) & "" & _
                      "</ADD>" & _
                      "</REPORT>" & _
                      "</TDLMESSAGE>" & _
                      "</TDL>" & _
                      "</DESC>" & _
                      "</BODY>" & _
                      "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are built from Day, Month and Year with no zero padding, so 5 March
                    ' 2023 is sent as "5/3/2023". Only this branch limits the report to a date
                    ' range.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                      "<HEADER>" & _
                      "<VERSION>1</VERSION>" & _
                      "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                      "<TYPE>Data</TYPE>" & _
                      "<ID>Overdue Payables</ID>" & _
                      "</HEADER>" & _
                      "<BODY>" & _
                      "<DESC>" & _
                      "<STATICVARIABLES>" & _
                      "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                      "</STATICVARIABLES>" & _
                      "<TDL>" & _
                      "<TDLMESSAGE>" & _
                      "<REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes"">" & _
                      "<ADD>" & _
                      " SET: SVFROMDATE :" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "" & _
                      "</ADD>" & _
                      "<ADD>" & _
                      " SET: SVTODATE :" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "" & _
                      "</ADD>" & _
                      "<ADD>" & _
                     " SET: ShowOpBillAmt :" & Chr(34) & "Yes" & Chr(34) & "" & _
                      "</ADD>" & _
                      "</REPORT>" & _
                      "</TDLMESSAGE>" & _
                      "</TDL>" & _
                      "</DESC>" & _
                      "</BODY>" & _
                      "</ENVELOPE>"
                End If

                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                HttpResult = Nothing
                HttpResult = GlobalVariable1.Response_TallyRequest()
                Try
                    ' This strips every "?" from the reply. If HttpResult is Nothing, Replace
                    ' throws, the empty Catch leaves it as Nothing, and the check below ends the
                    ' method.
                    HttpResult = HttpResult.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any failure while building or sending the request shows one message, turns
                ' screen updating back on and leaves before any sheet is made.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' For a String, comparing with Nothing also matches "", so an empty reply ends the
            ' method as well, with no message and no sheet.
            If HttpResult = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim xmlDocument As XmlDocument = New XmlDocument()
                Try
                    ' When the text does not parse, GetNewXMLFile gets the raw response and the
                    ' document is read from a fixed file under pfFolderPath instead. If that load
                    ' also fails, the outer Catch ends the progress bar, shows the error and ends
                    ' the method.
                    xmlDocument.Load(New StringReader(HttpResult))

                Catch ex As Exception
                    Call GetNewXMLFile(HttpResult)
                    ' The fallback reads the file at this fixed path, which GetNewXMLFile is
                    ' expected to have written from the raw reply.
                    xmlDocument.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try
                ' The path "/ENVELOPE" is absolute, so it finds at most the root element. If the
                ' root has any other name, the loop never runs and the grid gets no rows.
                Dim xmlEnvelope As XmlNodeList = xmlDocument.DocumentElement.SelectNodes("/ENVELOPE")
                Dim billdate As String = Nothing
                ' These are parallel lists, one per grid column. Entry i of each list is taken to
                ' belong to the same bill.
                Dim lst_billdate As New ArrayList
                Dim billref As String = Nothing
                Dim lst_billref As New ArrayList
                Dim billparty As String = Nothing
                Dim lst_billparty As New ArrayList
                Dim billop As String = Nothing
                Dim lst_billop As New ArrayList
                Dim billcl As String = Nothing
                Dim lst_billcl As New ArrayList
                Dim billdue As String = Nothing
                Dim lst_billdue As New ArrayList
                Dim billoverdue As String = Nothing
                Dim lst_billoverdue As New ArrayList

                For Each xSubNode As XmlNode In xmlEnvelope
                    ' BILLDATE, BILLREF and BILLPARTY sit under BILLFIXED, while BILLOP, BILLCL,
                    ' BILLDUE and BILLOVERDUE are read directly under ENVELOPE. Each list is
                    ' gathered on its own, so rows only line up if every bill supplies every
                    ' element in the same order.
                    Dim xList_billdate As XmlNodeList = xSubNode.SelectNodes("BILLFIXED/BILLDATE") '-------Create Node List-----------

                    For Each xSubList_billdate As XmlNode In xList_billdate '----Loop the result by Node

                        Try
                            billdate = xSubList_billdate.InnerText
                            lst_billdate.Add(billdate)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xList_billref As XmlNodeList = xSubNode.SelectNodes("BILLFIXED/BILLREF") '-------Create Node List-----------
                    For Each xSubList_billref As XmlNode In xList_billref '----Loop the result by Node
                        Try
                            billref = xSubList_billref.InnerText
                            lst_billref.Add(billref)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xList_billparty As XmlNodeList = xSubNode.SelectNodes("BILLFIXED/BILLPARTY") '-------Create Node List-----------
                    For Each xSubList_billparty As XmlNode In xList_billparty '----Loop the result by Node
                        Try
                            billparty = xSubList_billparty.InnerText
                            lst_billparty.Add(billparty)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xList_billop As XmlNodeList = xSubNode.SelectNodes("BILLOP") '-------Create Node List-----------
                    For Each xSubList_billop As XmlNode In xList_billop '----Loop the result by Node
                        Try
                            billop = xSubList_billop.InnerText
                            lst_billop.Add(billop)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xList_billcl As XmlNodeList = xSubNode.SelectNodes("BILLCL") '-------Create Node List-----------
                    For Each xSubList_billcl As XmlNode In xList_billcl '----Loop the result by Node
                        Try
                            billcl = xSubList_billcl.InnerText
                            lst_billcl.Add(billcl)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xList_billdue As XmlNodeList = xSubNode.SelectNodes("BILLDUE") '-------Create Node List-----------
                    For Each xSubList_billdue As XmlNode In xList_billdue '----Loop the result by Node
                        Try
                            billdue = xSubList_billdue.InnerText
                            lst_billdue.Add(billdue)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xList_billoverdue As XmlNodeList = xSubNode.SelectNodes("BILLOVERDUE") '-------Create Node List-----------
                    For Each xSubList_billoverdue As XmlNode In xList_billoverdue '----Loop the result by Node
                        Try
                            billoverdue = xSubList_billoverdue.InnerText
                            lst_billoverdue.Add(billoverdue)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The number of rows comes from the BILLDATE count alone. If a list is
                    ' shorter, indexing past its end throws and the empty Catch leaves that cell
                    ' blank. For example, with 3 dates and 2 BILLCL values, row 3 has an empty
                    ' closing cell.
                    For i As Integer = 0 To xList_billdate.Count - 1
                        ' Rows are added to whatever Dgv_Display already holds. RowCount - 1 is
                        ' used as the index of the row that was just added.
                        Dgv_Display.Rows.Add()
                        Try
                            Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(0).Value = lst_billdate(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(1).Value = lst_billref(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(2).Value = lst_billparty(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(3).Value = lst_billop(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(4).Value = lst_billcl(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(5).Value = lst_billdue(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(6).Value = lst_billoverdue(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error reading Tally response: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' With no grid rows, the new sheet gets only a bold "No Records Found" in A1 and the
            ' method ends. If naming or writing fails, the empty Catch lets control fall through
            ' to the formatting and filtering steps below.
            If Dgv_Display.RowCount = 0 Then
                ' The Before argument is left out, so the new sheet is placed after the active
                ' sheet and becomes the active one.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim S As String = "Cr_OutstandingGr45days"
                Try
                    Dim strOneValue As String = GlobalVariable1.ListOfSheetNames(S)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strOneValue
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                Catch
                End Try
            Else
                Try
                    ' If placing the sheet after the active one fails, a plain Add inserts it in
                    ' Excel's default position instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    Dim sss = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try
                Dim S As String = "Cr_OutstandingGr45days"
                Try
                    ' ListOfSheetNames turns the base name into the sheet name. If it fails, the
                    ' sheet keeps the name Excel gave it.
                    Dim strOneValue As String = GlobalVariable1.ListOfSheetNames(S)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strOneValue
                Catch
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 takes the grid's header texts, so the headers are not copied again with
                ' the data.
                For ColumnCount = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnCount + 1) = Dgv_Display.Columns(ColumnCount).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The grid is copied without headers as tab-separated Unicode text and pasted
                    ' starting at A2. This replaces whatever the user had on the clipboard until
                    ' Clipboard.Clear runs.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()

                    Dim selection As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(selection, TextDataFormat.UnicodeText)

                    ' The target range runs from row 2 to row RowCount + 1, so 10 grid rows fill
                    ' rows 2 through 11. The last column is the letter ConvertToLetter gives for
                    ' the grid's column count.
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()
                End With
                Clipboard.Clear()
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected first so that FreezePanes keeps the header row fixed above it.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                End With

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' After autofit, any column wider than 80 is set to 80 and wrapped. A column that
                ' autofits to 120 ends up 80 wide with wrapped text.
                For ColumnWidth As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnWidth + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnWidth + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnWidth + 1).select
                Next
            End If

            ' Column A (bill date) is right-aligned, B and C (reference and party) are
            ' left-aligned, and D through G (amounts, due date and overdue days) are
            ' right-aligned. These follow the grid's column order 0–6.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Turning on AutoFilter from A1 adds filter buttons to the header row. The
                    ' filter on column G later in the method uses this.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' If the first five cells of row 2 are all empty, the whole sheet is cleared
                    ' and marked as having no records. VB's And evaluates every test, and an empty
                    ' cell compares equal to Nothing.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
            Try
                ' Columns D and E hold the opening and closing bill amounts, which get Excel's
                ' "Comma" number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' After a failure anywhere in the outer block, only the progress bar is ended.
            ' Execution then goes on to the 45-day filter and the empty check below.
            GlobalVariable1.EndProgressBar()
        End Try

        ' The header sits in row 1, so the used-range row count equals the last data row. A header
        ' plus 10 bills gives 11.
        Dim lastrowno As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("G" & lastrowno + 1 & "" & "").Select()
            ' A temporary MIN of the overdue-days column G is written just below the data. With
            ' lastrowno 11, G12 gets MIN(R[-10]C:R[-1]C), which covers G2:G11.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(R[-" & lastrowno - 1 & "]C:R[-1]C)"
            Dim s As String = Globals.ThisAddIn.Application.ActiveSheet.Range("G" & lastrowno + 1 & "" & "").Value
            ' The string is converted to Integer with rounding. A non-numeric result throws, and
            ' the Catch then skips all the row removal.
            Dim lastrow As Integer = s
            Globals.ThisAddIn.Application.ActiveSheet.Range("G" & lastrowno + 1 & "" & "").Select()
            Globals.ThisAddIn.Application.Selection.ClearContents
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Rows are removed only when at least one bill is under 45 days. The filter shows only
            ' the rows where G is below 45, and deleting the selected rows removes just those
            ' visible rows. For example, with values 30, 50 and 60, only the row with 30 is
            ' removed.
            If lastrow < 45 Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastrowno & "" & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & lastrowno & "" & "").AutoFilter(Field:=7, Criteria1:="<45", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' This clears the filter criteria so the remaining rows of 45 days or more are shown
            ' again.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception
        End Try
        Try
            ' If every data row was deleted, row 2 is empty. An empty A2 compares equal to 0 and
            ' empty C2 and D2 equal Nothing, so the sheet is cleared and marked "No Records
            ' Found".
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0 And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try
    End Sub
End Class
