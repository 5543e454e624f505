' Requests a ledger's month-wise summary from Tally as XML and reads each month's period, net
' amount and closing amount into the DGV_ExtractMonthly grid. It then copies the grid onto a new
' worksheet in the active Excel workbook. Request, cleanup and parsing all finish before any sheet
' work begins, and an empty grid ends the run with a "No Records Found" sheet. On the sheet, a
' percentage column is computed against CalcPerc, the signed total of the net amounts, and an
' opening balance row is inserted from OpBalance. Most formatting steps swallow their own errors
' so that later steps still run.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Xml

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid cells 0, 1, 2, 5 and 6 are filled here; on the sheet, column D is overwritten with
    ''' percentages and column E is deleted, so the closing amounts end up in E and F.
    ''' </summary>
    Private Sub MonthWise_SalesAsPerSalesType_Product()
        Dim colIndex As Object
        ' Screen updating is off so the many Select calls do not repaint, and alerts are off so
        ' the sheet deletion near the end does not prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim i As Integer

        Dim ListPlaceholder As New ArrayList

        ' The grid is cleared so that rows from an earlier run are not pasted, and because its row
        ' count later decides between the data sheet and the "No Records Found" sheet.
        DGV_ExtractMonthly.Rows.Clear()


        Try
            STartProgressBar()
            Dim response As String = Nothing
            RequestXML = Nothing
            ' NettAmount feeds DSPSHOWNETT in both request variants.
            Dim NettAmount As String = "YES"
            Dim ShowDetailReport As String = "YES"


            Try
                ' The gateway variant carries no SVFROMDATE or SVTODATE, so the period is left to
                ' Tally. The ledger name is escaped so that &, < or > in it cannot break the XML.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE>" &
                          "<HEADER>" &
                           "<TALLYREQUEST>Export Data</TALLYREQUEST>" &
                          "</HEADER>" &
                          "<BODY>" &
                           "<EXPORTDATA>" &
                            "<REQUESTDESC>" &
                             "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<DSPSHOWOPENING>NO</DSPSHOWOPENING>" & "<DSPSHOWNETT>" & NettAmount & "</DSPSHOWNETT>" & "<DSPSHOWTRANS>YES</DSPSHOWTRANS>" & "<DSPSHOWPERC>YES</DSPSHOWPERC>" & "<SVPERIODICITY>Month</SVPERIODICITY>" & "<DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY>" & "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" &
                              "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
                             "</STATICVARIABLES>" &
                             "<REPORTNAME>Ledger Monthly Summary</REPORTNAME>" &
                            "</REQUESTDESC>" &
                           "</EXPORTDATA>" &
                          "</BODY>" &
                         "</ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    ' The custom variant adds a date range from the two pickers, written as
                    ' day/month/year inside quotes with no zero padding, so day 5 of month 4
                    ' begins "5/4/".
                    RequestXML = "<ENVELOPE>" &
                          "<HEADER>" &
                           "<TALLYREQUEST>Export Data</TALLYREQUEST>" &
                          "</HEADER>" &
                          "<BODY>" &
                           "<EXPORTDATA>" &
                            "<REQUESTDESC>" &
                             "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<DSPSHOWOPENING>NO</DSPSHOWOPENING>" & "<DSPSHOWNETT>" & NettAmount & "</DSPSHOWNETT>" & "<DSPSHOWTRANS>YES</DSPSHOWTRANS>" & "<DSPSHOWPERC>YES</DSPSHOWPERC>" & "<SVPERIODICITY>Month</SVPERIODICITY>" & "<DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY>" & "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" &
                             "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</SVFROMDATE>" &
                             "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</SVTODATE>" &
                             "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
                             "</STATICVARIABLES>" &
                             "<REPORTNAME>Ledger Monthly Summary</REPORTNAME>" &
                            "</REQUESTDESC>" &
                           "</EXPORTDATA>" &
                          "</BODY>" &
                         "</ENVELOPE>"
                End If

                response = Nothing
                ' RequestXML is assigned just before this call. A connection failure goes to the
                ' catch below, which ends the progress bar, turns screen updating back on and
                ' reports the error.
                response = Response_TallyRequest()
                Try
                    ' When the response is Nothing, Replace throws and the exception is swallowed,
                    ' so the Nothing check further down still sees Nothing and stops the run.
                    response = response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Return
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' With no response the run ends before any worksheet is added.
            If response = Nothing Then
                EndProgressBar()
                Return
            End If
            Try

                Dim subjectString As String = response
                ' Encoded line breaks and &quot; entities are removed so they do not end up inside
                ' the values read from the nodes.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(subjectString, replacement)
                response = result
            Catch ex As Exception

            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before parsing.
                response = response.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim doc As New XmlDocument()
                Try
                    ' If the string does not parse, GetNewXMLFile is given the response and the
                    ' document is loaded from a fixed file under pfFolderPath instead. That file
                    ' is deleted after the sheet is built.
                    doc.Load(New StringReader(response))
                Catch ex As Exception
                    GetNewXMLFile(response)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim DatePeriod As String = ""
                Dim DateList As New ArrayList
                Dim ClosingBalance As String = ""
                Dim ClosList As New ArrayList
                Dim OpeningBalance As String = ""
                Dim OpList As New ArrayList

                Dim NettDebit As String = ""
                Dim NettDebit_List As New ArrayList
                Dim NettCredit As String = ""
                Dim NettCredit_List As New ArrayList

                Dim Particulars As String = ""
                Dim ParticularList As New ArrayList


                Dim CrDaysList As New ArrayList


                ' CalcPerc is a shared field, so it is reset before it is summed again. It becomes
                ' the divisor in the column D formula.
                CalcPerc = 0
                ' The absolute path /ENVELOPE can match only the root element, so this loop runs
                ' once, or not at all when the root has another name.
                Dim Vouch_Envelope As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each vouch_Node As XmlNode In Vouch_Envelope

                    Dim DispPeriod As XmlNodeList = vouch_Node.SelectNodes("DSPPERIOD")
                    'Monthly Record Loop

                    For Each dateperiod_Node As XmlNode In DispPeriod
                        Try
                            DatePeriod = dateperiod_Node.InnerText
                            DateList.Add(DatePeriod)
                        Catch ex As Exception

                        End Try
                    Next

                    ' NettDebit_List and NettCredit_List are read by the same index as DateList
                    ' when the rows are built, so the nth amount belongs to the nth period.
                    Dim DispDebitAmt As XmlNodeList = vouch_Node.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each dispdebitamt_Node As XmlNode In DispDebitAmt
                        Try
                            NettDebit = dispdebitamt_Node.InnerText
                            NettDebit_List.Add(NettDebit)
                            ' The debit text is added to NettDebit_List before CDec runs, so grid
                            ' rows stay aligned by index even when conversion fails. If CDec
                            ' throws on an empty or non-numeric value, the
                            ' amount is left out of CalcPerc and is not added to ListPlaceholder.
                            CalcPerc = CalcPerc + CDec(NettDebit)

                            If NettDebit = "" Then
                            Else
                                ListPlaceholder.Add(NettDebit)

                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    'For Credit Amount

                    Dim DispCreditAmt As XmlNodeList = vouch_Node.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each dispcreditamt_Node As XmlNode In DispCreditAmt
                        Try
                            NettCredit = dispcreditamt_Node.InnerText
                            NettCredit_List.Add(NettCredit)
                            ' Unlike the nett amounts, closing amounts are not converted, so any
                            ' non-empty text counts toward ListPlaceholder.
                            If NettCredit = "" Then
                            Else
                                ListPlaceholder.Add(NettCredit)

                            End If


                        Catch ex As Exception

                        End Try
                    Next


                    Dim Date__ As String = Nothing
                    Dim OpBal As String = Nothing

                    ' One grid row is added per DSPPERIOD node. If an amount list is shorter,
                    ' indexing it throws and that cell stays blank.
                    For i = 0 To DispPeriod.Count - 1
                        DGV_ExtractMonthly.Rows.Add()

                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = DateList(i)

                        Catch ex As Exception

                        End Try
                        Try
                            Dim Formatted_String As String = NettDebit_List(i)
                            ' The sign picks the column: "-1500.00" goes to cell 1 as "1500.00",
                            ' while "2300.00" goes unchanged to cell 2.
                            If Formatted_String.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = Formatted_String.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = Formatted_String
                            End If

                        Catch ex As Exception

                        End Try
                        Try
                            Dim Formatted_String As String = NettCredit_List(i)
                            ' Negative closing amounts go to cell 5 and others to cell 6. Once
                            ' column E is deleted these become sheet columns E and F, where the
                            ' opening balance row is also written.
                            If Formatted_String.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = Formatted_String.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = Formatted_String
                            End If

                        Catch ex As Exception

                        End Try
                    Next
                Next


            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            Dim Object_List As String = Nothing
            GFName = "DB_ExtractMonthly"
            ' Even with no rows a sheet is still added, marked "No Records Found", and the method
            ' returns before any formatting, percentages or the opening balance row.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                Dim newSheet As Object
                ' Passing only the After argument places the new sheet right after the active one
                ' and makes it active, so every later ActiveSheet call refers to it.
                newSheet = (Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)))
                Dim ws_name = Selected_Item

                Try
                    ws_name = REMOVEALPHANUMERIC(ws_name)
                    ' Excel sheet names are limited to 31 characters, and longer names are cut to
                    ' 25.
                    If ws_name.Length > 31 Then
                        ws_name = ws_name.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ws_name
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ws_name

                    End If
                Catch ex As Exception
                    ' The rename fails on a duplicate or invalid name. The fallback keeps at most
                    ' 25 characters plus "_" and the current second, at most 28 characters, so
                    ' "Sales" at second 7 becomes "Sales_7".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(ws_name, 1, 25) & "_" & Now.Second
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Return
            Else
                Dim newSheet As Object
                newSheet = (Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)))
                Dim ws_name = Selected_Item

                Try
                    ws_name = REMOVEALPHANUMERIC(ws_name)
                    If ws_name.Length > 31 Then
                        ws_name = ws_name.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ws_name
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ws_name

                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(ws_name, 1, 25) & "_" & Now.Second
                End Try
                Object_List = Globals.ThisAddIn.Application.ActiveSheet.Name
            End If

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Headers are written separately into row 1 because the clipboard copy below leaves
            ' out header text.
            For i = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_ExtractMonthly.Columns(i).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Select all the cells in the DataGridView
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()

                ' Copy the selected cells to the clipboard
                Dim data As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(data, TextDataFormat.UnicodeText)

                ' Paste the clipboard content at A2
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                .Paste()

                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Any column wider than 80 is capped at 80 and wrapped so that long period text stays
            ' readable.
            For colIndex = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).select
            Next
            Try

                ' Columns B through G are right-aligned. B:C and F:G get the Comma style, and D is
                ' styled after its values are filled.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                ' Select cell range B2:C2.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select

                ' Select the entire column for the selected range.
                Globals.ThisAddIn.Application.Selection.entirecolumn.select

                ' Set the column style to comma.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                ' Select cell range F2:G2.
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select

                ' Select the entire column for the selected range.
                Globals.ThisAddIn.Application.Selection.entirecolumn.select

                ' Set the column style to comma.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select
            Catch ex As Exception

            End Try

            EndProgressBar()

            Try
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' Each row gets D = (C − B) / CalcPerc × 100. For nett amounts "-100" and "300",
                ' CalcPerc is 200: the first row is (0 − 100)/200×100 = −50 and the second is (300
                ' − 0)/200×100 = 150. A zero CalcPerc yields #DIV/0!, which is cleared further
                ' down.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                Try
                    ' The fill runs down to row RowCount + 1, the last pasted data row.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)))
                Catch ex As Exception
                End Try

                ' Pasting as values turns the formulas into plain numbers before row 2 is inserted
                ' and before the #DIV/0! replace runs. The fill covers one row per month,
                ' from D2 down.
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select
                ' Deleting column E shifts the closing amounts from F:G into E:F, after which the
                ' headers of B, C and D are rewritten.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Percentages"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                'Insert Opening Balance in the 1st row
                Globals.ThisAddIn.Application.Rows("2:2").Select
                ' Row 2 is inserted only after column D holds plain values, so no formula
                ' references shift. The data now starts at row 3.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' The opening balance uses the same sign rule as the closing amounts: a "-" value
                ' goes stripped into E2, and any other value goes into F2.
                If OpBalance.Contains("-") = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance.Replace("-", "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance
                End If

                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select
                ' XlWhole clears only cells whose entire content is #DIV/0!, which are the
                ' percentage cells produced when CalcPerc is zero.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try
            Try
                ' The sheet is removed only when no amount was collected and OpBalance is exactly
                ' "0.00", so a value such as "0" keeps the sheet. Alerts are off so that Delete
                ' does not ask for confirmation.
                If ListPlaceholder.Count = 0 And OpBalance = "0.00" Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim ActiviteSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(ActiviteSheet).Delete
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                End If

            Catch ex As Exception

            End Try
            Try
                ' This runs whether or not the sheet was deleted.
                CheckRecordsAvailableOrNot()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Reached both after normal completion and after the outer catch, so the progress bar is
        ' ended on every path that gets this far.
        EndProgressBar()
    End Sub

End Class
