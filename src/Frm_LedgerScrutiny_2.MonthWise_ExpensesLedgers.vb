' Builds a month-by-month summary of one ledger on a new Excel worksheet.
' MonthWise_ExpensesLedgers sends an XML export request for Selected_Item and cleans the XML
' reply. It reads each period with its net and closing amounts into parallel lists and fills
' DGV_ExtractMonthly with one row per period. The grid is then copied through the clipboard onto a
' new sheet, and a percentage column is computed against the CalcPerc total. An opening-balance
' row from OpBalance is inserted under the header. The grid must be filled before any sheet work,
' because its row count sizes every range written later.
Imports System
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Text.RegularExpressions


Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Most later steps sit in their own Try with an empty Catch, so a failed formatting step still
    ''' leaves a sheet. Only a request failure, an XML load or parse failure, or the outer catch
    ''' shows a message.
    ''' </summary>
    Private Sub MonthWise_ExpensesLedgers()
        ' Screen updating and alerts are turned off for the whole run. This keeps the many Select
        ' calls below from redrawing, and sheet deletes from prompting.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim XmlDoc As XmlDocument
        Dim SelectNodeList As XmlNodeList
        Dim Node As XmlNode
        Dim InnerNodeList_1 As XmlNodeList
        Dim InnerNodeList_2 As XmlNodeList
        Dim InnerNodeList_3 As XmlNodeList
        Dim InnerNode_1 As XmlNode
        Dim InnerNode_2 As XmlNode
        Dim InnerNode_3 As XmlNode
        Dim dateofLedger As String
        Dim arrayDate As ArrayList
        Dim NettransDebit As String
        Dim arrayNettransDr As ArrayList
        Dim NettransCredit As String
        Dim arraynetrasCR As ArrayList
        Dim ClosingBalance As String
        Dim arrayClosBal As ArrayList
        Dim OpeningBalance As String
        Dim arrayOpBal As ArrayList
        Dim PeriodValue As String
        Dim arrayPeriod As ArrayList
        Dim PercValue As String
        Dim arrayPerc As ArrayList

        ' amounts gathers each non-empty net text that CDec accepted and each non-empty closing
        ' text. An empty list later helps decide whether the sheet is deleted.
        Dim amounts As New ArrayList
        ' Clearing first keeps rows from an earlier run out of this ledger's sheet.
        DGV_ExtractMonthly.Rows.Clear()

        Try
            Call STartProgressBar()

            Dim response As String = Nothing
            ' RequestXML is a class field. If neither radio button is checked, it stays Nothing.
            RequestXML = Nothing
            Dim DisShOp As String = "YES"
            Dim DisShNet As String = "YES"


            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The gateway request asks for the monthly summary with transactions, nett and
                    ' percentages, and it sends no from or to date. SecurityElement.Escape turns
                    ' XML special characters in the ledger name into entities, so A & B is sent as
                    ' A &amp; B.
                    RequestXML = "<ENVELOPE>" &
                                      "<HEADER>" &
                                      "<TALLYREQUEST>Export Data</TALLYREQUEST>" &
                                      "</HEADER>" &
                                      "<BODY>" &
                                      "<EXPORTDATA>" &
                                      "<REQUESTDESC>" &
                                      "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & DisShOp & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" &
                                      "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
                                      "</STATICVARIABLES>" &
                                      "<REPORTNAME>Ledger Monthly Summary</REPORTNAME>" &
                                      "</REQUESTDESC>" &
                                          "</EXPORTDATA>" &
                                      "</BODY>" &
                                      "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Same request plus SVFROMDATE and SVTODATE from the two date pickers. They
                    ' are written day/month/year without zero padding and inside literal quote
                    ' characters, so day 5 of month 4 gives 5/4/ followed by the year, in quotes.
                    RequestXML = "<ENVELOPE>" &
                                      "<HEADER>" &
                                      "<TALLYREQUEST>Export Data</TALLYREQUEST>" &
                                      "</HEADER>" &
                                      "<BODY>" &
                                      "<EXPORTDATA>" &
                                      "<REQUESTDESC>" &
                                      "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & DisShOp & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" &
                                      "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
                                      "</STATICVARIABLES>" &
                                      "<REPORTNAME>Ledger Monthly Summary</REPORTNAME>" &
                                      "</REQUESTDESC>" &
                                          "</EXPORTDATA>" &
                                      "</BODY>" &
                                      "</ENVELOPE>"
                End If


                response = Nothing

                ' An exception raised while getting the reply lands in the outer catch below,
                ' which closes the progress bar and stops with a connection message.
                response = Response_TallyRequest()
                Try
                    ' Question marks are removed from the reply text. If the reply is Nothing this
                    ' throws, and the empty catch lets the Nothing check further down end the run.
                    response = response.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Exit Sub skips the final EndProgressBar call, so the bar is closed and screen
                ' updating restored here, before the message.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection" & ": " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic a String compared with = Nothing is also true for an empty string,
            ' so both a missing reply and an empty reply end the run here.
            If response = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If
            Try
                Dim desireTrailstr5 As String = response
                ' Encoded line breaks and &quot; entities are dropped before parsing. This also
                ' removes quote characters from every text value.
                Dim trailRegex5 As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim desireTrailstr6 As String = trailRegex5.Replace(desireTrailstr5, "")
                response = desireTrailstr6

            Catch ex As Exception

            End Try

            Try
                ' Chr(5) control characters become spaces. XML 1.0 does not allow that character,
                ' so leaving it in would make Load throw.
                response = response.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                XmlDoc = New XmlDocument()
                Try
                    ' If the reply string cannot be parsed, GetNewXMLFile is called with it and
                    ' the document is loaded from test_Db.XML under pfFolderPath instead. That
                    ' file is deleted near the end of the run.
                    XmlDoc.Load(New StringReader(response))
                Catch ex As Exception
                    GetNewXMLFile(response)
                    XmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                dateofLedger = ""
                arrayDate = New ArrayList
                NettransDebit = ""
                arrayNettransDr = New ArrayList
                NettransCredit = ""
                arraynetrasCR = New ArrayList
                ClosingBalance = ""
                arrayClosBal = New ArrayList
                OpeningBalance = ""
                arrayOpBal = New ArrayList
                PeriodValue = ""
                arrayPeriod = New ArrayList
                PercValue = ""
                arrayPerc = New ArrayList
                ' CalcPerc is a class field. Resetting it keeps an earlier ledger's total out of
                ' this run's percentages.
                CalcPerc = 0




                ' The absolute /ENVELOPE path matches only the root element, so the outer loop
                ' runs at most once, and only when the reply's root is ENVELOPE.
                SelectNodeList = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each Node In SelectNodeList

                    ' Periods, net amounts and closing amounts go into three separate lists that
                    ' are matched only by position. The nth entry of each list must therefore
                    ' belong to the nth period.
                    InnerNodeList_1 = Node.SelectNodes("DSPPERIOD")

                    For Each InnerNode_1 In InnerNodeList_1
                        Try
                            dateofLedger = InnerNode_1.InnerText
                            arrayDate.Add(dateofLedger)
                        Catch ex As Exception

                        End Try
                    Next

                    InnerNodeList_2 = Node.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")

                    For Each InnerNode_2 In InnerNodeList_2
                        Try
                            NettransDebit = InnerNode_2.InnerText
                            arrayNettransDr.Add(NettransDebit)
                            ' The debit text is added to arrayNettransDr before CDec runs, so a
                            ' value that CDec cannot convert still keeps its place beside its
                            ' period. The throw does skip the add to amounts and leaves CalcPerc
                            ' unchanged. CDec keeps the decimals, so "1234.56" adds 1234.56 to
                            ' CalcPerc.
                            CalcPerc += CDec(NettransDebit)
                            If NettransDebit = "" Then

                            Else
                                amounts.Add(NettransDebit)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' Closing amounts are kept as text only and never add to CalcPerc.
                    InnerNodeList_3 = Node.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")

                    For Each InnerNode_3 In InnerNodeList_3
                        Try
                            NettransCredit = InnerNode_3.InnerText
                            arraynetrasCR.Add(NettransCredit)
                            If NettransCredit = "" Then
                            Else
                                amounts.Add(NettransCredit)
                            End If
                        Catch ex As Exception

                        End Try

                    Next

                    Dim strDr As String = Nothing
                    Dim strCr As String = Nothing
                    Dim row As Integer
                    ' One grid row is made per DSPPERIOD node. If a list holds fewer entries than
                    ' there are periods, Item(row) throws and that cell stays blank, while the
                    ' loop goes on.
                    For row = 0 To InnerNodeList_1.Count - 1
                        DGV_ExtractMonthly.Rows.Add()

                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = arrayDate.Item(row)
                        Catch ex As Exception

                        End Try
                        Try
                            Dim strDebit As String = CStr(arrayNettransDr.Item(row))
                            ' The sign picks the column. A net text of -1500.00 goes to cell 1 as
                            ' 1500.00, while 2000.00 goes to cell 2 unchanged.
                            If strDebit.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = strDebit.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = strDebit
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            Dim strCredit As String = CStr(arraynetrasCR.Item(row))
                            ' Closing amounts follow the same rule into cells 5 and 6, so negative
                            ' values always sit in the left column of each pair.
                            If strCredit.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = strCredit.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = strCredit
                            End If
                        Catch ex As Exception

                        End Try

                    Next

                Next

            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim sheetname As String = Nothing
            GFName = "DB_ExtractMonthly"
            ' With no rows, a sheet is still added and named for the ledger, holding only a bold
            ' No Records Found in A1.
            If DGV_ExtractMonthly.RowCount = 0 Then
                Call EndProgressBar()
                ' Worksheets.Add makes the new sheet active, which is why the following lines
                ' rename ActiveSheet.
                Dim addedSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tempStr As String = Selected_Item
                Try
                    tempStr = REMOVEALPHANUMERIC(tempStr)
                    ' Excel limits sheet names to 31 characters, and longer names here are cut to
                    ' 25. If setting the name throws, for example because the name is taken, the
                    ' first 25 characters plus an underscore and the current second are used. A
                    ' duplicate Travel at second 42 becomes Travel_42.
                    If tempStr.Length > 31 Then
                        tempStr = tempStr.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = tempStr
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = tempStr
                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(tempStr, 1, 25) & "_" & Now.Second
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If
            ' The data sheet is added and named by the same rule as the empty case above.
            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            sheetname = Selected_Item
            Try
                sheetname = REMOVEALPHANUMERIC(sheetname)
                If sheetname.Length > 31 Then
                    sheetname = sheetname.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(sheetname, 1, 25) & "_" & Now.Second
            End Try
            ' sheetname is read back so that it holds the name Excel actually accepted, including
            ' any suffix.
            sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim col As Integer
            For col = 0 To DGV_ExtractMonthly.Columns.Count - 1
                ' Row 1 takes the grid's header texts, one column per grid column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_ExtractMonthly.Columns(col).HeaderText.ToString()
            Next

            Dim oSheet As Object
            Dim misValue As Object
            oSheet = Globals.ThisAddIn.Application.ActiveSheet
            misValue = System.Reflection.Missing.Value
            With oSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied as tab-separated Unicode text without headers and pasted from
                ' A2, so grid row 0 lands on sheet row 2. With 12 rows, the target ends on row 13.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                Dim text As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(text, TextDataFormat.UnicodeText)

                ' The target's end column comes from ConvertToLetter applied to the grid's column
                ' count.
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(oSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim intNow As Object
            For intNow = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, intNow + 1).entirecolumn.select()
                ' Columns that autofit wider than 80 are capped at 80 and set to wrap text.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, intNow + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, intNow + 1).select()
            Next
            Try
                ' Selecting B2:G2 and then its entire columns right-aligns whole columns B to G.
                ' B, C, F and G, which hold the split amounts, get the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Call EndProgressBar()

            Try
                ' The fallback XML file is removed whether or not the load above used it.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' CalcPerc is written into the formula as a literal. RC[-1] is column C and RC[-2]
                ' is column B of the same row, so row 2 reads (C2-B2)/CalcPerc*100. With B2 =
                ' 1000, C2 = 3000 and CalcPerc = 50000, the result is 4. A CalcPerc of 0 gives
                ' #DIV/0!, which a later step blanks.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Try
                    ' The fill covers row 2 down to the last pasted data row below the header.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)))
                Catch ex As Exception

                End Try
                ' Copying column D onto itself as values replaces each formula with its result.
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Deleting column E shifts the old F and G, which hold grid cells 5 and 6, left
                ' into E and F. The opening-balance cells written below depend on that new layout.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Percentages"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' B1 and C1 are relabelled here, overwriting the grid headers copied into row 1
                ' earlier.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            Try
                ' Both calls run only after every header text above is in place.
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Rows("2:2").Select()
                ' A row inserted at 2 pushes the first period down, so the opening balance sits
                ' directly under the header.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' OpBalance follows the grid's sign rule: a value with a minus goes to E without
                ' its sign, and any other value goes to F.
                If OpBalance.Contains("-") Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance.Replace("-", "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance

                End If


                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' Only cells whose whole content is #DIV/0! are cleared. LookAt xlWhole leaves
                ' partial matches untouched.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            Try


                ' The sheet is removed only when no amount text was collected and the opening
                ' balance is exactly the text 0.00. With DisplayAlerts off, Excel does not ask to
                ' confirm the delete.
                If amounts.Count = 0 And OpBalance = "0.00" Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim rowi As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(rowi).Delete
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                End If
            Catch ex As Exception

            End Try

            Try
                ' This runs last, after the sheet may already have been deleted above.
                Call CheckRecordsAvailableOrNot()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Reached only for errors outside the inner Try blocks. The run falls through to the
            ' EndProgressBar call below.
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' Runs on every path that does not Exit Sub earlier, including after the outer catch,
        ' which has already called it once.
        Call EndProgressBar()
    End Sub

End Class
