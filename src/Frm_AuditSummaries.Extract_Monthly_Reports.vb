' Builds an export request for a monthly summary of the selected ledger between the two date
' pickers, fetches the XML reply through Response_TallyRequest, strips entities and control
' characters from it, and parses it. Period names, net amounts and closing amounts are gathered
' into lists and laid into DGV_ExtractMonthly row by row, each amount placed in one of two columns
' by its minus sign. The grid is copied through the clipboard onto a newly added worksheet, which
' is then formatted and given a percentage column whose divisor is the running total CalcPerc. An
' opening-balance row is added from OpBalance after GettingOpbalance runs. Finally the sheet is
' deleted when it holds no period rows, or no amounts and a zero opening balance; otherwise it is
' renamed after the ledger and recorded in the shared name lists.
Imports System.Xml
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Reflection

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub Extract_Monthly_Reports()
        ' Alerts stay off so the sheet deletions further down happen without a confirmation
        ' prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Collects every non-empty net and closing amount; only its Count is read, at the final
        ' keep-or-delete check.
        Dim Ary_NettTotal As New ArrayList
        ' The data source is detached first because a DataGridView refuses Rows.Clear while it is
        ' data-bound.
        DGV_ExtractMonthly.DataSource = Nothing
        DGV_ExtractMonthly.Rows.Clear()
        Try
            STartProgressBar()
            Dim DB_XML As String = Nothing
            RequestXML = Nothing
            Try
                ' Dates go out as day/month/year without zero padding, each wrapped in literal
                ' double quotes, and the ledger name passes through SecurityElement.Escape so that
                ' characters such as & or < in it cannot break the request XML.
                RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>YES</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                DB_XML = Nothing
                ' RequestXML is assigned just before this call, which takes no arguments.
                DB_XML = Response_TallyRequest()
                Try
                    ' Removes every question mark from the reply; the empty Catch covers a Nothing
                    ' reply.
                    DB_XML = DB_XML.Replace("?", "")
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
            ' In VB a String compared with Nothing is also equal when it is empty, so both an
            ' empty and a missing reply end the run here.
            If DB_XML = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim subjectString As String = DB_XML
                ' Drops encoded carriage returns, line feeds and quote entities so they never
                ' reach the parsed text.
                Dim RemoveJunk As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim RemovedJunk As String = RemoveJunk.Replace(subjectString, "")
                DB_XML = RemovedJunk
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before loading.
                DB_XML = DB_XML.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As New XmlDocument
                Try
                    ' If the text will not parse, GetNewXMLFile is handed it and the document is
                    ' loaded from test_Db.XML instead; that file is deleted once the sheet is
                    ' built.
                    xmlDoc.Load(New StringReader(DB_XML))
                Catch ex As Exception
                    GetNewXMLFile(DB_XML)
                    xmlDoc.Load(pfFolderPath + "\PRISAREX\T_CAAT\" + "test_Db.XML")
                End Try
                Dim DSPPERIOD As String = ""
                Dim Ary_DSPPERIOD As New ArrayList

                Dim DSPNETTAMTA As String = ""
                Dim Ary_DSPNETTAMTA As New ArrayList

                Dim DSPCLAMTA As String = ""
                Dim Ary_DSPCLAMTA As New ArrayList

                Dim DSPNETTAMT As String = ""
                Dim Ary_DSPNETTAMT As New ArrayList

                Dim DSPDRAMT_DSPDRAMTA As String = ""
                Dim Ary_DSPDRAMT_DSPDRAMTA As New ArrayList

                Dim DSPCRAMT_DSPCRAMTA As String = ""
                Dim Ary_DSPCRAMT_DSPCRAMTA As New ArrayList

                ' Reset per run because it accumulates the net amounts that later become the
                ' literal divisor of the percentage formula.
                CalcPerc = 0

                Dim ToDelete_EXTRACT As String = ""
                Dim OriginalOpbalance As String = ""

                Dim Nodes As XmlNodeList
                ' The path selects the root element, so the loop body handles the single envelope
                ' of the reply.
                Nodes = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each result As XmlNode In Nodes

                    ' The number of period nodes decides how many grid rows are created below.
                    Dim WAYS_DSPPERIOD As XmlNodeList = result.SelectNodes("DSPPERIOD")
                    For Each details As XmlNode In WAYS_DSPPERIOD
                        Try
                            DSPPERIOD = details.InnerText
                            Ary_DSPPERIOD.Add(DSPPERIOD)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim WAYS_DSPNETTAMTA As XmlNodeList = result.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each details As XmlNode In WAYS_DSPNETTAMTA
                        Try
                            DSPNETTAMTA = details.InnerText

                            ' The value is added to the list before the arithmetic, so if the
                            ' addition throws, the list still keeps one entry per net-amount node.
                            Ary_DSPNETTAMTA.Add(DSPNETTAMTA)


                            ' If this addition throws, the Catch skips the Ary_NettTotal step for
                            ' this amount.
                            CalcPerc = CalcPerc + DSPNETTAMTA
                            If DSPNETTAMTA = "" Then
                            Else
                                Ary_NettTotal.Add(DSPNETTAMTA)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    Dim WAYS_DSPCLAMTA As XmlNodeList = result.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each details As XmlNode In WAYS_DSPCLAMTA
                        Try
                            DSPCLAMTA = details.InnerText

                            Ary_DSPCLAMTA.Add(DSPCLAMTA)
                            If DSPCLAMTA = "" Then
                            Else
                                Ary_NettTotal.Add(DSPCLAMTA)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    '================
                    Dim DSPNETTAMT_DSPNETTAMTA As String = Nothing
                    Dim DSPCLAMT_DSPCLAMTA As String = Nothing

                    ' The three lists are matched purely by position; when a net or closing list
                    ' is shorter than the periods, indexing throws, the Catch swallows it and
                    ' those cells stay blank.
                    For rowID As Integer = 0 To WAYS_DSPPERIOD.Count - 1
                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = Ary_DSPPERIOD(rowID)
                        Catch ex As Exception
                        End Try
                        Try
                            Dim DSPNETTAMTA_Value_amount_Col As String = Ary_DSPNETTAMTA(rowID)
                            ' A negative net amount such as "-250.00" goes to column 1 as
                            ' "250.00", while "250.00" goes to column 2; closing amounts are split
                            ' the same way into columns 5 and 6.
                            If DSPNETTAMTA_Value_amount_Col.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = DSPNETTAMTA_Value_amount_Col.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = DSPNETTAMTA_Value_amount_Col
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            Dim DSPCLAMTA_Value_amount_Col As String = Ary_DSPCLAMTA(rowID)
                            If DSPCLAMTA_Value_amount_Col.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = DSPCLAMTA_Value_amount_Col.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = DSPCLAMTA_Value_amount_Col
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            GFName = "DB_ExtractMonthly"
            Dim Sheet_Vch_Name As String = Nothing

            ' With no period rows, nothing is written and no worksheet is added.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                Exit Sub
            End If

            ' The active sheet is passed as the After argument, so the new sheet lands right after
            ' it and becomes the active sheet that all later calls work on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)

            Try
                Dim GFNamess As String = ListOfSheetNames("DB_ExtractMonthly")
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + GFNamess
            Catch ex As Exception
            End Try
            ' The name is captured whether or not the rename succeeded, so the empty-rows check
            ' near the end can delete exactly this sheet.
            Sheet_Vch_Name = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            For colID As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colID + 1) = DGV_ExtractMonthly.Columns(colID).HeaderText.ToString()
            Next
            Dim missValue As Object = System.Reflection.Missing.Value
            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A1", missValue).EntireRow.Font.Bold = True 'make the row bold
            End With
            ' The grid is copied as tab-separated Unicode text without headers and pasted from A2,
            ' so for 12 grid rows the data fills rows 2 to 13 under the header row written above;
            ' the clipboard is cleared afterwards.
            DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_ExtractMonthly.SelectAll()
            Dim svc As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(svc, TextDataFormat.UnicodeText)
            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A2:" + ConvertToLetter(DGV_ExtractMonthly.ColumnCount) + CStr(DGV_ExtractMonthly.RowCount + 1), missValue).Select()
                .Paste()
            End With
            Clipboard.Clear()
            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            With Globals.ThisAddIn.Application.ActiveSheet
                .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter ' vertical align
                .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'horizontal align (center)
                .cells(1, 1).EntireRow.font.bold = True
                .columns.autofit()
            End With

            ' Columns wider than 80 are capped at 80 and switched to wrapped text.
            For IJ As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, IJ + 1).entirecolumn.select()
                If (CType(Globals.ThisAddIn.Application.Selection, Excel.Range).ColumnWidth > 80) Then
                    CType(Globals.ThisAddIn.Application.Selection, Excel.Range).ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, IJ + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, IJ + 1).select()
            Next

            Try
                ' Columns B to G are right-aligned, and B, C, F and G get the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                CType(Globals.ThisAddIn.Application.Selection, Excel.Range).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight 'horizontal align (right)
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
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").Select()
                    .Range("A1").EntireRow.Select()
                    CType(Globals.ThisAddIn.Application.Selection, Excel.Range).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'horizontal align (center)
                    .cells(1, 1).select()
                End With
            Catch ex As Exception
            End Try
            EndProgressBar()

            Try
                If System.IO.File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\" + "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\" + "test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' In R1C1 form RC[-1] is column C and RC[-2] is column B, so D2 becomes
                ' (C2-B2)/CalcPerc*100; with B2 empty, C2 300 and CalcPerc 1200 it gives 25, and a
                ' CalcPerc of 0 yields #DIV/0!, which is blanked further down.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Try
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)))
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' Pasting values replaces the formulas before column E is deleted and a row is
                ' inserted, so later shifts cannot move their references.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteValues, Excel.Constants.xlNone, False, False)
                Globals.ThisAddIn.Application.CutCopyMode = 0

                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Deleting E shifts the closing-amount columns F and G left to E and F, which is
                ' why the opening balance below is written into E or F.
                Globals.ThisAddIn.Application.Selection.Delete(Excel.XlDirection.xlToLeft)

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
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                GettingOpbalance()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Rows("2:2").Select()
                ' Inserting at row 2 pushes the first period row down to row 3, which the
                ' empty-rows check below relies on.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Opening Balance"
                ' Split like the closing amounts: a negative balance goes into E without its minus
                ' sign, anything else into F.
                If OpBalance.Contains("-") Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance.Replace("-", "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' Clears only cells whose whole content is #DIV/0!, the result of a zero CalcPerc.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            Try
                Dim A3 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value
                Dim A4 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A4").Value
                Dim A5 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A5").Value
                ' A3 to A5 are the first three period rows after the insert; if all are empty the
                ' sheet holds no data and is removed by the name captured earlier.
                If A3 = "" And A4 = "" And A5 = "" Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(Sheet_Vch_Name).Delete()
                    EndProgressBar()
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            Try
                ' A sheet with no non-empty amounts and an opening balance of exactly "0.00" is
                ' deleted; every other sheet is kept and its ledger is added to the three
                ' ledger-name lists.
                If Ary_NettTotal.Count = 0 And OpBalance = "0.00" Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim Sheet_Vch_Name1 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(Sheet_Vch_Name1).Delete()
                Else
                    Dim SHN As String = Selected_Item
                    Ary_MonthlyLedName.Add(Selected_Item)
                    Ary_MonthlyLedNameExp.Add(Selected_Item)
                    Ary_MonthlyLedNameRev.Add(Selected_Item)
                    Try
                        SHN = REMOVEALPHANUMERIC(SHN)
                        ' Excel limits sheet names to 31 characters, so longer names are cut to
                        ' their first 25.
                        If SHN.Length > 31 Then
                            SHN = SHN.Substring(0, 25)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = SHN
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Name = SHN
                        End If
                    Catch ex As Exception
                        ' When the rename fails, for example because another sheet already has
                        ' that name, the current second (0 to 59) is appended; if that also fails,
                        ' the outer Catch ignores it.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SHN & "_" & Now.Second
                    End Try
                    Dim GFNames As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' Records the name the sheet actually ended up with, including any suffix
                    ' added above.
                    Ary_SelectedWorkSheetNames.Add(GFNames)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' Any failure that was not caught earlier only closes the progress bar.
            EndProgressBar()
            EndProgressBar()
        End Try
    End Sub
End Class
