' Builds a month-wise summary worksheet for the ledger in Selected_Item. It composes an XML export
' request, with or without a custom date range, and gets the reply through Response_TallyRequest.
' The reply is cleaned and parsed into parallel lists of periods, net amounts and closing amounts,
' which fill DGV_ExtractMonthly one row per period, with each amount split into two columns by its
' minus sign. The grid is then pasted through the clipboard into a new sheet named after the
' ledger. A percentage column is computed against the running total CalcPerc, and an
' opening-balance row is inserted from OpBalance. The sheet is removed again when it shows no
' movement and a zero opening balance.
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel.XlBorderWeight
Imports Microsoft.Office.Interop.Excel.XlLineStyle
Imports System.Xml
Imports System.Math
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Collections

Partial Public Class Frm_LedgerScrutiny_2

    'Function to Fetch Month_wise Purchase Details From Tally Database
    Private Sub MonthWise_PurchaseAsPerPurchaseType_Customer()
        ' Screen updating and alerts are turned off so the many Select calls below do not redraw
        ' the window, and so sheet deletions at the end do not ask for confirmation; screen
        ' updating is set back to True in the connection and parse error paths.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' MonthwiseDebit collects every non-empty net and closing amount; only its count is used,
        ' at the end, to decide whether the sheet holds any movement worth keeping.
        Dim MonthwiseDebit As New ArrayList
        ' The grid is cleared first because its row count later drives the empty-result branch,
        ' the paste range and the percentage fill range.
        DGV_ExtractMonthly.Rows.Clear()
        Try
            STartProgressBar()
            Dim Details As String = Nothing
            RequestXML = Nothing
            Dim Show_NettTranaction As String = "YES"
            Dim Show_PercentageTransaction As String = "YES"
            Try
                ' The gateway option sends no dates at all. The custom option adds SVFROMDATE and
                ' SVTODATE from the two date pickers in day/month/year order without zero padding,
                ' wrapped in quotes, so 5 April 2023 becomes "5/4/2023". The ledger name is
                ' XML-escaped so that a name containing & or < does not break the envelope. If
                ' neither option is checked, RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & Show_NettTranaction & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & Show_NettTranaction & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If

                Details = Nothing
                ' Any exception raised while getting the reply is reported as a connection error,
                ' and the run ends with the progress bar stopped.
                Details = Response_TallyRequest()
                Try
                    ' Question marks are stripped from the reply before parsing; the Try absorbs a
                    ' Nothing reply, which then reaches the empty check below.
                    Details = Details.Replace("?", "")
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
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' An empty or Nothing reply ends the run quietly, with no sheet and no message.
            If Details = vbNullString Then
                EndProgressBar()
                Exit Sub
            End If

            'Fliter Symbols
            Try
                Dim temp_replacearchive As String = Details
                ' Escaped CR/LF pairs, lone CR or LF, and &quot; entities are deleted outright
                ' rather than turned into spaces, so text that spanned lines is joined together.
                Dim regreplace_Arc As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim StrText_Arc As String = regreplace_Arc.Replace(temp_replacearchive, "")
                Details = StrText_Arc
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is swapped for
                ' a space before loading.
                Details = Details.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try


            Dim SampleXMLFormat As XmlDocument
            Try
                SampleXMLFormat = New XmlDocument
                Try
                    ' The text is parsed straight from memory first. If that fails, GetNewXMLFile
                    ' is given the text, and the document is loaded from test_Db.XML under
                    ' pfFolderPath, which is deleted near the end. If this second load also fails,
                    ' the outer Catch shows the message.
                    SampleXMLFormat.Load(New StringReader(Details))
                Catch ex As Exception
                    GetNewXMLFile(Details)
                    SampleXMLFormat.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim DSPPeriod As String = ""
                Dim ArryDSPPeriod As New ArrayList
                Dim DSPNETTAMTA As String = ""
                Dim ArryDSPNETTAMTA As New ArrayList
                Dim DSPOPAMTA As String = ""
                Dim ArryDSPCLAMTA As New ArrayList
                Dim OPBAL As String = ""
                Dim ArryOPBAL As New ArrayList
                Dim DSPOCAMTA As String = ""
                Dim ArryDSPOCAMTA As New ArrayList
                Dim DSPCLRAMTA As String = ""
                Dim ArryDSPCLRAMTA As New ArrayList
                Dim NettTrans_Credit As String = ""
                Dim ArryNettTrans_Credit As New ArrayList
                Dim DSPCLC_DB As String
                Dim DSPCLC_CR As String

                ' CalcPerc is reset here and becomes the sum of all parseable net amounts. For
                ' example, months of 1000, -400 and 600 give 1200. It is the denominator of the
                ' percentage formula written later.
                CalcPerc = 0
                ' Only the root ENVELOPE matches, so the outer loop runs at most once. The period,
                ' net and closing node lists are siblings matched up by position, so index i in
                ' each list refers to the same month.
                Dim xnList As XmlNodeList = SampleXMLFormat.DocumentElement.SelectNodes("/ENVELOPE")
                For Each xn As XmlNode In xnList
                    Dim xn1 As XmlNodeList = xn.SelectNodes("DSPPERIOD")
                    For Each xn2 As XmlNode In xn1
                        Try
                            DSPPeriod = xn2.InnerText
                            ArryDSPPeriod.Add(DSPPeriod)
                        Catch ex As Exception
                        End Try
                    Next


                    Dim xn1_a As XmlNodeList = xn.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each xn2 As XmlNode In xn1_a
                        Try
                            DSPNETTAMTA = xn2.InnerText
                            ' The amount is added before CDec so the arrays stay aligned with the
                            ' periods. An empty or non-numeric amount throws here and is left out
                            ' of CalcPerc.
                            ArryDSPNETTAMTA.Add(DSPNETTAMTA)
                            CalcPerc = CalcPerc + CDec(DSPNETTAMTA)
                            If DSPNETTAMTA = "" Then
                            Else
                                MonthwiseDebit.Add(DSPNETTAMTA)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' Closing amounts are not converted with CDec, so any text, including an empty
                    ' one, goes into ArryDSPCLAMTA and keeps its position.
                    Dim xn1_a2 As XmlNodeList = xn.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each xn2 As XmlNode In xn1_a2
                        Try
                            DSPOPAMTA = xn2.InnerText
                            ArryDSPCLAMTA.Add(DSPOPAMTA)
                            If DSPOPAMTA = "" Then
                            Else
                                MonthwiseDebit.Add(DSPOPAMTA)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    DSPCLC_DB = Nothing
                    DSPCLC_CR = Nothing

                    ' One grid row is added per DSPPERIOD node. If an amount list is shorter, the
                    ' missing index throws, and that cell is simply left blank.
                    For i As Integer = 0 To xn1.Count - 1
                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = ArryDSPPeriod(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Dim CLDB As String = ArryDSPNETTAMTA(i)
                            ' A minus sign sends the amount to column 1 (later headed
                            ' NettTrans_Debit) with the sign removed; any other value goes to
                            ' column 2. For example, "-2500.00" lands in column 1 as "2500.00",
                            ' and "1800.00" lands in column 2.
                            If CLDB.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = CLDB.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = CLDB
                            End If

                        Catch ex As Exception
                        End Try

                        Try
                            Dim OLCR As String = ArryDSPCLAMTA(i)
                            ' Closing amounts follow the same sign split into columns 5 and 6.
                            ' Columns 3 and 4 are left for the percentage work done on the sheet.
                            If OLCR.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = OLCR.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = OLCR
                            End If
                        Catch ex As Exception
                        End Try

                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim WSName As String = Nothing
            GFName = "DB_ExtractMonthly"
            ' When no period came back, a sheet is still added and named after the ledger, holding
            ' only a bold "No Records Found" in A1.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                ' Worksheets.Add with only the After argument places the new sheet right after the
                ' active one and makes it active. Every later ActiveSheet call depends on that.
                Dim xlEmptySheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SelectedLedgername As String = Selected_Item
                Try
                    ' The cleaned name is cut to 25 characters only when it exceeds 31, Excel's
                    ' sheet-name limit, so names of 26 to 31 characters are kept whole. If setting
                    ' the name throws, for example because the name is already taken, the first 25
                    ' characters plus "_" and the current second are used instead.
                    SelectedLedgername = REMOVEALPHANUMERIC(SelectedLedgername)
                    If SelectedLedgername.Length > 31 Then
                        SelectedLedgername = SelectedLedgername.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SelectedLedgername
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SelectedLedgername
                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(SelectedLedgername, 1, 25) & "_" & Now.Second
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If
            ' The report sheet is added and named by the same rules as the empty-result sheet.
            Dim xlWorksheets As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            '=========================================================================================================================================================
            Dim SelectedLedger As String = Selected_Item
            Try
                SelectedLedger = REMOVEALPHANUMERIC(SelectedLedger)
                If SelectedLedger.Length > 31 Then
                    SelectedLedger = SelectedLedger.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SelectedLedger
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SelectedLedger
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(SelectedLedger, 1, 25) & "_" & Now.Second
            End Try

            WSName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 receives the grid's header texts, one column per grid column, before the data
            ' is pasted below it.
            For M As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, M + 1) = DGV_ExtractMonthly.Columns(M).HeaderText.ToString
            Next
            Dim xlWorksheets_DB As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim M_xlLastCell As Object = Reflection.Missing.Value
            With xlWorksheets_DB
                .Range("A1", M_xlLastCell).EntireRow.Font.Bold = True

                ' The grid is copied as tab-separated text without headers and pasted from A2 into
                ' a range sized by the grid's column and row counts. For example, 7 columns and 12
                ' rows give A2:G13, with ConvertToLetter turning the column count into a letter.
                ' This replaces whatever the clipboard held, and the clipboard is emptied after
                ' the paste.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                Dim DGVContents As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(DGVContents, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, M_xlLastCell).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorksheets_DB)

            '=========================================================
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            '=========================================================
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Any column wider than 80 after AutoFit is capped at 80 and set to wrap its text.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            Try

                ' Columns B to G are right-aligned. B, C, F and G get the Comma number style; D
                ' receives it after its values are fixed.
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
            EndProgressBar()
            Try
                If (System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' D2 gets an R1C1 formula of column C minus column B, divided by CalcPerc and
                ' multiplied by 100, with CalcPerc embedded as a literal. For example, 400 in B,
                ' 1000 in C and a CalcPerc of 1200 give 600/1200*100 = 50. The filled range is
                ' then pasted over itself as values, so column D no longer depends on other cells.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()

                Try
                    ' The fill covers one row per month, from D2 down to the last month's row.
                    ' A month computes #DIV/0! when CalcPerc
                    ' is 0.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)))
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Deleting column E shifts the closing-amount columns F and G to E and F. After
                ' that, D1, B1 and C1 are given their final header texts.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Percentages"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"

                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            Try
                ' Both helpers run after the headers are final; any error they raise is ignored.
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception
            End Try

            Try
                ' A new row 2 labelled "OB" is inserted for the opening balance. OpBalance follows
                ' the same sign rule as the closing amounts: a negative value goes to E2 without
                ' its minus, and any other value goes to F2, matching the shifted closing columns.
                Globals.ThisAddIn.Application.Rows("2:2").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = XlHAlign.xlHAlignLeft
                If OpBalance.Contains("-") = True Then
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

            '=========================================================
            'Replace #DIV/0! with empty
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' LookAt whole means only cells consisting exactly of #DIV/0! are cleared, across
                ' every cell of the active sheet.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            Try
                ' The sheet is deleted only when no non-empty net or closing amount was collected
                ' and OpBalance is exactly the string "0.00"; a zero written any other way keeps
                ' the sheet. Alerts are off, so Excel deletes it without asking.
                If MonthwiseDebit.Count = 0 And OpBalance = "0.00" Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim Sheet_Name As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(Sheet_Name).Delete()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                End If
            Catch ex As Exception
            End Try
            Try
                ' CheckRecordsAvailableOrNot runs last, after any deletion, and its errors are
                ' ignored.
                CheckRecordsAvailableOrNot()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Errors not handled by an inner block end up here. EndProgressBar is also called
            ' after this block, so on this path it runs twice.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        EndProgressBar()
    End Sub

End Class
