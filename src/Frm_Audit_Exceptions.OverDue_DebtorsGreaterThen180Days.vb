' Builds an XML export request for the "Overdue Receivables" report over a date range and stores
' it in gReSecFld, where Response_TallyRequest reads it. The XML reply is parsed into seven
' parallel lists, one per column of DGV_OverDue, and those lists fill the grid. The grid is copied
' through the clipboard onto a new worksheet, which is then renamed and formatted. Rows whose
' overdue value in column G is below 180 are then filtered out and deleted. If nothing is left,
' the sheet is cleared and shows "No Records Found".
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Newtonsoft.Json.Linq
Imports T_CAAT.FrmCurrentSearch
Imports PRISAREX_Library_FC
Imports Excel = Microsoft.Office.Interop.Excel
Imports DateTime = System.DateTime
Imports Newtonsoft.Json
Imports PRISAREX_Registration
Imports System.Management
Imports System.Xml.XPath
Imports Excel2 = Microsoft.Office.Interop.Excel


Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    '' OverDue Debtors Greater Then 180 Days ''
    Private Sub OverDue_DebtorsGreaterThen180Days()

        ' Screen updating is switched off before any grid or sheet work, so the many Select calls
        ' below do not redraw Excel.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Rows from an earlier run are removed, because the fill loop only appends rows and
        ' addresses each new one as RowCount - 1.
        DGV_OverDue.Rows.Clear()

        ' Holds the used row count of the result sheet, header included. It is read after the main
        ' block and places a temporary MIN formula just below the data.
        Dim TotalRows As Integer
        ' Holds the response text. Nothing or empty means no data arrived, and the method stops at
        ' the check below.
        Dim sFmt As String

        Try

            sFmt = Nothing

            ' Reset so that a request from an earlier call is not sent again if neither radio
            ' button is checked.
            GlobalVariable1.RequestXML = Nothing

            Try

                ' Both options build identical text. Chr(34) wraps each ADD value in double
                ' quotes, so with gReMinVal "2020" and gReMaxVal "2021" the period is "01/04/2020"
                ' to "31/03/2021".
                If Rb_TallyGateway.Checked Then
                    ' SVEXPORTFORMAT asks for an XML reply. The ADD lines modify the named report
                    ' with the period start, the period end and ShowOpBillAmt set to Yes.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                "<HEADER>" & _
                                "<VERSION>1</VERSION>" & _
                                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                "<TYPE>Data</TYPE>" & _
                                "<ID>Overdue Receivables</ID>" & _
                "</HEADER>" & _
                "<BODY>" & _
                    "<DESC>" & _
                    "<STATICVARIABLES>" & _
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                    "</STATICVARIABLES>" & _
                       "<TDL>" & _
                        "<TDLMESSAGE>" & _
                        "<REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes"">" & _
                            "<ADD> SET: SVFROMDATE :" + Chr(34) + "01/04/" + gReMinVal + Chr(34) + "</ADD>" & _
                            "<ADD> SET: SVTODATE :" + Chr(34) + "31/03/" + gReMaxVal + Chr(34) + "</ADD>" & _
                            "<ADD> SET: ShowOpBillAmt :" + Chr(34) + "Yes" + Chr(34) + "</ADD>" & _
                        "</REPORT>" & _
                        "</TDLMESSAGE>" & _
                    "</TDL>" & _
                    "</DESC>" & _
                "</BODY>" & _
                "</ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                "<HEADER>" & _
                                "<VERSION>1</VERSION>" & _
                                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                "<TYPE>Data</TYPE>" & _
                                "<ID>Overdue Receivables</ID>" & _
                "</HEADER>" & _
                "<BODY>" & _
                    "<DESC>" & _
                    "<STATICVARIABLES>" & _
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                    "</STATICVARIABLES>" & _
                       "<TDL>" & _
                        "<TDLMESSAGE>" & _
                        "<REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes"">" & _
                            "<ADD> SET: SVFROMDATE :" + Chr(34) + "01/04/" + gReMinVal + Chr(34) + "</ADD>" & _
                            "<ADD> SET: SVTODATE :" + Chr(34) + "31/03/" + gReMaxVal + Chr(34) + "</ADD>" & _
                            "<ADD> SET: ShowOpBillAmt :" + Chr(34) + "Yes" + Chr(34) + "</ADD>" & _
                        "</REPORT>" & _
                        "</TDLMESSAGE>" & _
                    "</TDL>" & _
                    "</DESC>" & _
                "</BODY>" & _
                "</ENVELOPE>"

                End If

                ' The request is passed to Response_TallyRequest only through gReSecFld, so this
                ' assignment must come before that call.
                gReSecFld = GlobalVariable1.RequestXML

                sFmt = Nothing

                ' The reply text replaces sFmt and is what every later parsing step reads.
                sFmt = Response_TallyRequest()
                Try
                    ' Every "?" is stripped before parsing. Calling Replace on Nothing throws, and
                    ' the empty Catch lets control reach the Nothing check instead.
                    sFmt = sFmt.Replace("?", "")
                Catch ex1 As Exception

                End Try
                Try
                    ' HttpReplace runs here and again after this block. A failure in either call
                    ' is ignored.
                    HttpReplace()
                Catch ex2 As Exception

                End Try
            Catch ex4 As Exception
                ' A failure anywhere in the request stage closes the progress bar, reports the
                ' error, restores screen updating and leaves the method.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex4.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex1 As Exception
            End Try

            '' No such company error display
            If sFmt = Nothing Then
                ' Also reached for an empty reply, because in Visual Basic a String compared with
                ' = Nothing is True when it is empty.
                EndProgressBar()
                MessageBox.Show("Debtors - Bill Wise OS > 180 Days: No data received from Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim newmainNode As XmlNodeList
            Try
                Dim doc As XmlDocument = New XmlDocument()
                ' With no resolver, external DTDs and entities named in the reply are not fetched
                ' while loading.
                doc.XmlResolver = Nothing
                Try
                    ' If the raw text does not parse, it is handed to GetNewXMLFile and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. If that load
                    ' also fails, the outer Catch reports a read error.
                    doc.Load(New System.IO.StringReader(sFmt))
                Catch ex As Exception
                    GetNewXMLFile(sFmt)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' This is an absolute path to the root element, and a document has one root, so
                ' the loop body normally runs once.
                newmainNode = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim strdate As String = Nothing
                ' Seven parallel lists, where index K in each is meant to describe the same bill.
                ' They are declared outside the loop, so they keep growing across ENVELOPE nodes.
                Dim ArrListconvDate As New ArrayList
                Dim strRef As String = Nothing
                Dim ArrListconvRef As New ArrayList
                Dim strParty As String = Nothing
                Dim ArrListconvParty As New ArrayList
                Dim strBillOp As String = Nothing
                Dim ArrListconvBillOp As New ArrayList
                Dim strBillCl As String = Nothing
                Dim ArrListconvBillCl As New ArrayList
                Dim strBillDue As String = Nothing
                Dim ArrListconvBillDue As New ArrayList
                Dim strBillOverDue As String = Nothing
                Dim ArrListconvBillOverDue As New ArrayList

                For Each newChildNode As XmlNode In newmainNode
                    '' Begin Converting Date 
                    For Each strConvDate As XmlNode In newChildNode.SelectNodes("BILLFIXED/BILLDATE")
                        Try
                            strdate = strConvDate.InnerText
                            ArrListconvDate.Add(strdate)
                        Catch ex As Exception

                        End Try
                    Next
                    '' End Converting Date 

                    '' Begin Converting Ref 
                    For Each strConvRef As XmlNode In newChildNode.SelectNodes("BILLFIXED/BILLREF")
                        Try
                            strRef = strConvRef.InnerText
                            ArrListconvRef.Add(strRef)
                        Catch ex As Exception

                        End Try
                    Next
                    '' End Converting Ref 

                    '' Begin Converting Party 
                    For Each strConvParty As XmlNode In newChildNode.SelectNodes("BILLFIXED/BILLPARTY")
                        Try
                            strParty = strConvParty.InnerText
                            ArrListconvParty.Add(strParty)
                        Catch ex As Exception

                        End Try
                    Next
                    '' End Converting Party 

                    '' Begin Converting Bill Op
                    For Each strBillCnv As XmlNode In newChildNode.SelectNodes("BILLOP")
                        Try
                            strBillOp = strBillCnv.InnerText
                            ArrListconvBillOp.Add(strBillOp)
                        Catch ex As Exception

                        End Try
                    Next
                    '' End Converting Bill Op

                    '' Begin Converting Bill closing
                    For Each strBillClCnv As XmlNode In newChildNode.SelectNodes("BILLCL")
                        Try
                            strBillCl = strBillClCnv.InnerText
                            ArrListconvBillCl.Add(strBillCl)
                        Catch ex As Exception

                        End Try
                    Next
                    '' End Converting Bill closing

                    '' Begin Converting Bill Due
                    For Each strBillNow As XmlNode In newChildNode.SelectNodes("BILLDUE")
                        Try
                            strBillDue = strBillNow.InnerText
                            ArrListconvBillDue.Add(strBillDue)
                        Catch ex As Exception

                        End Try
                    Next
                    '' End Converting Bill Due

                    '' Begin Converting Bill Overdue
                    For Each strBillOvNow As XmlNode In newChildNode.SelectNodes("BILLOVERDUE")
                        Try
                            strBillOverDue = strBillOvNow.InnerText
                            ArrListconvBillOverDue.Add(strBillOverDue)
                        Catch ex As Exception

                        End Try
                    Next
                    '' End Converting Bill Overdue
                    Dim getrowcount As Integer = newChildNode.SelectNodes("BILLFIXED/BILLDATE").Count
                    For K As Integer = 0 To getrowcount - 1
                        DGV_OverDue.Rows.Add()
                        Try
                            ' Each cell is set inside its own Try, so one missing value does not
                            ' stop the other columns of the row.
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(0).Value = ArrListconvDate.Item(K)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(1).Value = ArrListconvRef.Item(K)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(2).Value = ArrListconvParty.Item(K)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(3).Value = ArrListconvBillOp.Item(K)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(4).Value = ArrListconvBillCl.Item(K)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(5).Value = ArrListconvBillDue.Item(K)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_OverDue.Rows(DGV_OverDue.RowCount - 1).Cells(6).Value = ArrListconvBillOverDue.Item(K)
                        Catch ex As Exception

                        End Try
                    Next

                Next
            Catch ex As Exception
                ' Any parse or fill error ends the method here, after reporting the message.
                EndProgressBar()
                MessageBox.Show("Error in reading Tally data: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' An empty grid produces a labelled sheet instead of a table.
            If DGV_OverDue.RowCount = 0 Then
                ' Excel makes a newly added sheet active, so every later ActiveSheet call refers
                ' to this new sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim sCodFd As String = "LL_DebtOutstandingGr180days"

                Try

                    ' The value ListOfSheetNames returns for this key, prefixed with "Vch_",
                    ' becomes the sheet name.
                    Dim ptyp As String = ListOfSheetNames(sCodFd)

                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & ptyp
                    Globals.ThisAddIn.Application.Range("A1").Select()

                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    ' The method only returns if naming and labelling all succeed. If any step
                    ' throws, the empty Catch lets control fall through to the shared formatting
                    ' after the If.
                    Exit Sub

                Catch ex As Exception
                End Try

            Else

                Try
                    ' If adding after the active sheet fails, a plain Add is tried instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try
                Dim sCodFd As String = "LL_DebtOutstandingGr180days"

                Try

                    Dim ptyp As String = ListOfSheetNames(sCodFd)

                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & ptyp
                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim j As Integer
                ' Row 1 gets the grid's header texts, in column order from column A.
                For j = 0 To DGV_OverDue.Columns().Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_OverDue.Columns(j).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Header text is left out of the copy because row 1 already holds the headers.
                    ' The copied text is tab-separated cells with one line per row, pasted from A2
                    ' onward, and it overwrites whatever the user had on the clipboard before
                    ' clearing it.
                    DGV_OverDue.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_OverDue.SelectAll()
                    Dim s1 As String = TryCast(DGV_OverDue.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    System.Windows.Forms.Clipboard.SetText(s1, System.Windows.Forms.TextDataFormat.UnicodeText)
                    ' The paste target's last row is RowCount + 1 because row 1 holds the headers;
                    ' for example, 40 grid rows give a range ending on row 41.
                    .Range("A2:" & ConvertToLetter(CInt(DGV_OverDue.ColumnCount)) & CStr(DGV_OverDue.RowCount + 1), misValue).Select()
                    .Paste()
                    System.Windows.Forms.Clipboard.Clear()
                End With

                ' The late-bound worksheet reference is handed to releaseObject1 once the paste is
                ' done.
                releaseObject1(xlWorkSheet)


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

                ' Any column wider than 80 is capped at 80 and set to wrap text. colIdx is an
                ' Object, so colIdx + 1 is evaluated late-bound.
                For colIdx As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIdx + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIdx + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIdx + 1).select()
                Next
            End If

            Try

                ' Column A is aligned right, B and C left, and D to G right. This matches the
                ' date, reference, party and amount columns of the grid.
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
                    ' AutoFilter with no arguments toggles the filter on the region around A1. Any
                    ' error is ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                Catch ex As Exception

                End Try

                '' Delete Rows into Scrap Sheet ''
                Try
                    ' Both calls run after the sheet is built, and any failure in them is ignored.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                '' End Delete Rows into Scrap Sheet ''
                Try

                    ' If the first five cells of row 2 are all empty, no data made it onto the
                    ' sheet, so every cell is cleared and only the label is written.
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

            ' Alerts and screen updating stay off for the rest of the method.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ScreenUpdating = False
            '' Formatting ''

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            ''End Formatting ''
            EndProgressBar()
            Try

                ' Columns D and E receive grid cells 3 and 4, the BILLOP and BILLCL values, and
                ' are given the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
        End Try


        ' This runs even after the outer Catch, so it reads whatever sheet is active at that
        ' point.
        TotalRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


        Try

            Try


                ' Column G holds grid cell 6, the BILLOVERDUE value. A temporary formula goes one
                ' row below the data; for example, TotalRows 11 puts =MIN(R[-10]C:R[-1]C), meaning
                ' MIN(G2:G11), into G12.
                Globals.ThisAddIn.Application.ActiveSheet.Range("G" & TotalRows + 1 & "").Select()


                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(R[-" & TotalRows - 1 & "]C:R[-1]C)"


                Dim str As String = Globals.ThisAddIn.Application.ActiveSheet.Range("G" & TotalRows + 1 & "").Value
                ' If the formula yields text or an error value, CInt throws. The Catch then skips
                ' the whole filter-and-delete step, leaving the temporary formula in place.
                Dim num As Integer = CInt(str)

                Globals.ThisAddIn.Application.ActiveSheet.Range("G" & TotalRows + 1 & "").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                ' Nothing is deleted when the smallest overdue value is already 180 or more, since
                ' every row then qualifies.
                If num < 180 Then

                    ' Rows 2 to TotalRows are selected before the filter is applied. Deleting that
                    ' selection while filtered removes only the rows the filter shows, which are
                    ' those below 180.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & TotalRows & "").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & TotalRows & "").AutoFilter(Field:=7, Criteria1:="<180", Operator:=Excel.XlAutoFilterOperator.xlAnd)

                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

                End If

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Clearing the filter brings back the remaining rows, all of them 180 or more. If
                ' no filter is active, this throws and is caught.
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

            Catch ex As Exception
            End Try

        Catch ex As Exception

        End Try


        Try
            ' This checks again after the deletion. An empty A2 compares equal to 0 here, so an
            ' empty A2, C2 and D2 means every row was removed, and the sheet is replaced with the
            ' label.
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
