' Fetches Tally's Overdue Payables report for a financial-year range and loads each bill's fields
' into the DGV_OverDue grid. It then copies the grid to a new Excel worksheet through the
' clipboard and formats the sheet. Finally it measures column G with a temporary MIN formula and,
' when any value is below 45, deletes those rows through an AutoFilter. If nothing is left it
' writes "No Records Found". State is shared through GlobalVariable1: RequestXML must be set
' before Response_TallyRequest is called, and gReMinVal and gReMaxVal supply the start and end
' years of the range.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub OverDue_CreditorsGreaterThen45Days()
        ' Screen redraw stays off while the many cell and sheet operations below run. Only the
        ' connection-failure path turns it back on inside this method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Rows from any earlier run are removed, so the grid and the exported sheet hold only this
        ' response's bills.
        DGV_OverDue.Rows.Clear()

        Dim i As Integer

        Try
            Dim Response_Data As String = Nothing

            ' Cleared first so a request from an earlier report is never resent. If neither radio
            ' button is checked, it stays Nothing when the request is made.
            GlobalVariable1.RequestXML = Nothing

            Try

                ' The report period runs from 01/04 of the year in gReMinVal to 31/03 of the year
                ' in gReMaxVal. The years are concatenated into the TDL SET lines, so they must
                ' already be plain year text. Both options build the same envelope.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01/04/" _
                    & GlobalVariable1.gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" _
                    & GlobalVariable1.gReMaxVal & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01/04/" _
                    & GlobalVariable1.gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" _
                    & GlobalVariable1.gReMaxVal & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Response_Data = Nothing

                ' The reply comes back as raw text. Every later step parses or checks this string.
                Response_Data = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every '?' character before XML parsing. If the reply is Nothing,
                    ' Replace throws, the catch swallows it, and the Nothing check below handles
                    ' it.
                    Response_Data = Response_Data.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failure while building or sending the request ends the progress bar, turns
                ' screen updating back on and leaves before any sheet is touched.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic an empty string also compares equal to Nothing, so an empty reply
            ' takes this exit too.
            If Response_Data = Nothing Then
                GlobalVariable1.EndProgressBar()

                MessageBox.Show("Creditors - Bill Wise OS > 45 Days: No data received from Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                '<BILLOVERDUE>31/01/2013</BILLOVERDUE>
                '<BILLCL>3,10,145.36 Cr</BILLCL>
                '<BILLDUE>07/06/2012</BILLDUE>
                '<BILLREF>K 26/11</BILLREF>
                '<BILLOP>1,36,429.36 Cr</BILLOP>
                '<BILLTYPE>Agst Ref</BILLTYPE>
                '<BILLDATE>18/05/2012</BILLDATE>

                Dim xmlDoc As New Xml.XmlDocument
                Try
                    ' The reply is parsed straight from memory first.
                    xmlDoc.Load(New System.IO.StringReader(Response_Data))
                Catch ex As Exception
                    ' If in-memory parsing fails, the reply is handed to GetNewXMLFile and the
                    ' document is read back from test_Db.XML under pfFolderPath. A second failure
                    ' reaches the outer catch, which reports "Error in reading Tally data".
                    GetNewXMLFile(Response_Data)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim BillNode As Xml.XmlNodeList
                Dim RefNode As Xml.XmlNodeList
                Dim AmtNode As Xml.XmlNodeList
                Dim PartyNode As Xml.XmlNodeList
                Dim TypeNode As Xml.XmlNodeList
                Dim DueNode As Xml.XmlNodeList
                Dim OverNode As Xml.XmlNodeList
                ' The absolute path /ENVELOPE can only match the document's root element, so the
                ' loop below runs once, or not at all when the root has another name. In that case
                ' the grid stays empty and the "No Records Found" sheet is produced.
                Dim NodeList As Xml.XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim date_Value As String = Nothing
                Dim date_list As New ArrayList
                Dim bill_ref_Value As String = Nothing
                Dim bill_ref_list As New ArrayList
                Dim bill_party_Value As String = Nothing
                Dim bill_party_list As New ArrayList
                Dim bill_op_Value As String = Nothing
                Dim bill_op_list As New ArrayList

                Dim bill_cl_Value As String = Nothing
                Dim bill_cl_list As New ArrayList
                Dim Bill_Due_Value As String = Nothing
                Dim bill_due_list As New ArrayList
                Dim Bill_Over_Value As String = Nothing
                Dim bill_over_list As New ArrayList

                ' Each tag is gathered into its own list in document order. Rows are rebuilt later
                ' by position, so the n-th BILLDATE, BILLREF, BILLPARTY, BILLOP, BILLCL, BILLDUE
                ' and BILLOVERDUE are taken to describe the same bill.
                For Each ledgerRecord As Xml.XmlNode In NodeList
                    ' Date, reference and party sit under BILLFIXED. The amount, due and overdue
                    ' tags are read as direct children of ENVELOPE.
                    BillNode = ledgerRecord.SelectNodes("BILLFIXED/BILLDATE")
                    For Each GuidNode As Xml.XmlNode In BillNode
                        Try
                            date_Value = GuidNode.InnerText
                            date_list.Add(date_Value)
                        Catch ex As Exception

                        End Try
                    Next
                    RefNode = ledgerRecord.SelectNodes("BILLFIXED/BILLREF")
                    For Each GuidNode As Xml.XmlNode In RefNode
                        Try
                            bill_ref_Value = GuidNode.InnerText
                            bill_ref_list.Add(bill_ref_Value)
                        Catch ex As Exception

                        End Try
                    Next
                    PartyNode = ledgerRecord.SelectNodes("BILLFIXED/BILLPARTY")
                    For Each GuidNode As Xml.XmlNode In PartyNode
                        Try
                            bill_party_Value = GuidNode.InnerText
                            bill_party_list.Add(bill_party_Value)
                        Catch ex As Exception

                        End Try
                    Next
                    AmtNode = ledgerRecord.SelectNodes("BILLOP")
                    For Each GuidNode As Xml.XmlNode In AmtNode
                        Try
                            bill_op_Value = GuidNode.InnerText
                            bill_op_list.Add(bill_op_Value)
                        Catch ex As Exception

                        End Try
                    Next


                    TypeNode = ledgerRecord.SelectNodes("BILLCL")
                    For Each GuidNode As Xml.XmlNode In TypeNode
                        Try
                            bill_cl_Value = GuidNode.InnerText
                            bill_cl_list.Add(bill_cl_Value)
                        Catch ex As Exception

                        End Try
                    Next
                    DueNode = ledgerRecord.SelectNodes("BILLDUE")
                    For Each GuidNode As Xml.XmlNode In DueNode
                        Try
                            Bill_Due_Value = GuidNode.InnerText
                            bill_due_list.Add(Bill_Due_Value)
                        Catch ex As Exception

                        End Try
                    Next
                    OverNode = ledgerRecord.SelectNodes("BILLOVERDUE")
                    For Each GuidNode As Xml.XmlNode In OverNode
                        Try
                            Bill_Over_Value = GuidNode.InnerText
                            bill_over_list.Add(Bill_Over_Value)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The row count comes from the number of BILLDATE nodes. If another list is
                    ' shorter, indexing past its end throws inside that cell's own Try, and the
                    ' cell is simply left blank. For example, 50 dates and 49 references give 50
                    ' rows, with column 1 of the last row empty.
                    For I_DGH As Integer = 0 To BillNode.Count - 1
                        DGV_OverDue.Rows.Add()
                        Try
                            ' Grid columns 0 to 6 receive date, reference, party, opening amount,
                            ' closing amount, due date and overdue value. These become sheet
                            ' columns A to G, and the formatting and filtering below depend on
                            ' that order.
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(0).Value = date_list(I_DGH)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(1).Value = bill_ref_list(I_DGH)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(2).Value = bill_party_list(I_DGH)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(3).Value = bill_op_list(I_DGH)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(4).Value = bill_cl_list(I_DGH)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(5).Value = bill_due_list(I_DGH)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(6).Value = bill_over_list(I_DGH)
                        Catch ex As Exception

                        End Try
                    Next

                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in reading Tally data: " + ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' With no rows, a sheet holding only a bold "No Records Found" is added and the method
            ' returns early, skipping all later steps. If naming or writing throws, the empty
            ' catch falls through to the shared formatting below instead of returning.
            If DGV_OverDue.RowCount = 0 Then

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = "LL_CredOutstandingGr45days"
                Try
                    Dim ListOfSheetNames As String = GlobalVariable1.ListOfSheetNames(SheetName)

                    ' ListOfSheetNames is given the base name, and its result, prefixed with
                    ' "Vch_", becomes the new sheet's name.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + ListOfSheetNames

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
                    ' The new sheet is placed after the active one. If that fails, Worksheets.Add
                    ' with no arguments is used, which inserts it before the active sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try


                Dim SheetName As String = "LL_CredOutstandingGr45days"
                Try
                    Dim ListOfSheetNames As String = GlobalVariable1.ListOfSheetNames(SheetName)

                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + ListOfSheetNames
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 receives the grid headers. Excel cells are 1-based, hence i + 1.
                For i = 0 To DGV_OverDue.Columns.Count - 1
                    'Export column names
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_OverDue.Columns(i).HeaderText.ToString
                Next

                Dim vGvAddA2 As Object
                ' Missing.Value fills the optional second argument of the COM Range call.
                Dim aOptionalMissing As System.Object = System.Reflection.Missing.Value
                vGvAddA2 = Globals.ThisAddIn.Application.ActiveSheet
                With vGvAddA2
                    .Range("A1", aOptionalMissing).EntireRow.Font.Bold = True

                    ' Copying without header text keeps the headers from being pasted a second
                    ' time under row 1.
                    DGV_OverDue.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_OverDue.SelectAll()
                    ' The selected grid is taken as tab-separated Unicode text, so Excel splits it
                    ' into one cell per grid cell on paste.
                    Dim gvClipBoardResult As String = TryCast(DGV_OverDue.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(gvClipBoardResult, TextDataFormat.UnicodeText)

                    ' The target starts at A2 and ends at row RowCount + 1 because row 1 holds the
                    ' headers. For example, 50 grid rows end on sheet row 51. The last column
                    ' letter comes from ConvertToLetter of the column count.
                    .Range("A2" & ":" & GlobalVariable1.ConvertToLetter(DGV_OverDue.ColumnCount) & DGV_OverDue.RowCount + 1, aOptionalMissing).Select()
                    .Paste()
                    ' The clipboard is emptied after the paste.
                    Clipboard.Clear()
                End With
                releaseObject1(vGvAddA2)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Each used column is autofitted first, then capped at a width of 80 with wrapping
                ' turned on, so long party names stay readable.
                For O As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, O + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, O + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, O + 1).select()
                Next

            End If

            Try
                ' These alignments replace the blanket left alignment set earlier: A is
                ' right-aligned, B and C are left-aligned, and D to G are right-aligned. Whole
                ' columns are selected, so row 1 is changed too until the header row is centred
                ' again below.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter is applied from the header cell A1. The overdue filter below
                    ' replaces its criteria on field 7.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try


                '===== Check no records found =====
                Try
                    ' If the first five cells of row 2 are all blank, the paste brought no usable
                    ' data. The whole sheet, A1 to XFD1048576, is cleared and only the message is
                    ' left.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And _
                              (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And _
                              (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And _
                              (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And _
                              (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then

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

            ' Excel prompts are suppressed for the remaining steps. This method does not switch
            ' them back on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()
                ' The built-in Comma style is applied to columns D and E, the opening and closing
                ' amounts.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try

        ' UsedRange begins at the header row here, so its row count equals the last data row
        ' number. For example, a header plus 50 bills gives 51.
        Dim LastRow As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("G" & LastRow + 1 & "").Select()
            ' The helper formula goes one row below the data and covers G2 to G(LastRow). With
            ' LastRow = 51 it is placed in G52 as =MIN(R[-50]C:R[-1]C), which means G2:G51.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(R[-" & LastRow - 1 & "]C:R[-1]C)"
            Dim MinOverDueText As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("G" & LastRow + 1 & "").Value)
            ' If the MIN result is an error or non-numeric text, CInt throws. The catch then skips
            ' the filtering, and the helper cell is left in place.
            Dim MinOverDue As Integer = CInt(MinOverDueText)
            Globals.ThisAddIn.Application.ActiveSheet.Range("G" & LastRow + 1 & "").Select()
            ' The helper cell is cleared so it is not counted as data by the later UsedRange and
            ' row-2 checks.
            Globals.ThisAddIn.Application.Selection.ClearContents()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The filter is only applied when at least one column G value is under 45. Otherwise
            ' every row already qualifies.
            If MinOverDue < 45 Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRow & "").Select()
                ' Field 7 is column G. With the filter showing only rows under 45, deleting the
                ' selected rows 2 to LastRow removes only the visible rows, so rows at 45 or more
                ' remain.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & LastRow & "").AutoFilter(Field:=7, Criteria1:="<45", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' ShowAllData clears the filter criteria so the remaining rows are visible again. If
            ' it throws, for example because no criteria are in effect, the catch swallows it.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception

        End Try

        Try
            ' After the deletion, row 2 may be empty. Under late binding an empty cell compares
            ' equal to both 0 and Nothing, so an emptied sheet is cleared and labelled "No Records
            ' Found".
            If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0) And _
                      (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And _
                      (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) Then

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
