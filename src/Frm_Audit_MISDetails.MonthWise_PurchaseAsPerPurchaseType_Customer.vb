' Pulls a ledger's Monthly Summary report from Tally as XML and turns it into a formatted
' worksheet in the active Excel workbook. The method builds the request, fetches and cleans the
' response, and parses its period names and amounts into DGV_ExtractMonthly. It then copies the
' grid to a new sheet through the clipboard and adds a percentage column, debit/credit headings
' and an opening-balance row. It reads form-level state set by other code (Selected_Item,
' gReMinVal, gReMaxVal, OpBalance, pfFolderPath) and writes CalcPerc and RequestXML. Screen
' updating is switched off for the run, and a sheet with no amounts and no opening balance is
' deleted again.
Imports System.IO
Imports System.Reflection
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports Newtonsoft.Json
Imports System.Resources

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in four stages: build and send the request, clean and parse the XML into the grid, copy
    ''' the grid into Excel, then reshape the sheet. Every stage wraps its steps in Try blocks that
    ''' swallow errors. Only connection and parse failures stop the method with a message.
    ''' </summary>
    Private Sub MonthWise_PurchaseAsPerPurchaseType_Customer()
        ' Turning off screen updating and alerts keeps the many Select calls below from redrawing
        ' the sheet. It also lets sheet deletion and paste run without confirmation prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Gathers every non-empty net and closing amount seen while parsing. An empty list,
        ' together with a zero or missing OpBalance, later decides that the sheet holds nothing
        ' and is deleted.
        Dim righAmt As New ArrayList
        ' Clearing the rows and the data source stops rows from an earlier ledger being added to
        ' the new sheet.
        DGV_ExtractMonthly.Rows.Clear()
        DGV_ExtractMonthly.DataSource = Nothing

        Try
            STartProgressBar()
            Dim response As String = Nothing
            RequestXML = Nothing
            'REQUEST FOR Ledger Monthly Summary
            Dim showTransRepDua As String = "YES"
            Dim shoeNettDua As String = "YES"

            Try
                ' Both branches build the same request. The period runs from 1 April of gReMinVal
                ' to 31 March of gReMaxVal, one or more financial years. Escape turns characters
                ' such as & and < in the ledger name into entities so the envelope stays
                ' well-formed. If neither option is checked, RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE>" &
                        "<HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER>" &
                        "<BODY>" &
                        "<EXPORTDATA>" &
                        "<REQUESTDESC>" &
                        "<STATICVARIABLES>" &
                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                        "<DSPSHOWOPENING>NO</DSPSHOWOPENING>" &
                        "<DSPSHOWNETT>" & shoeNettDua & "</DSPSHOWNETT>" &
                        "<DSPSHOWTRANS>YES</DSPSHOWTRANS>" &
                        "<DSPSHOWPERC>YES</DSPSHOWPERC>" &
                        "<SVPERIODICITY>Month</SVPERIODICITY>" &
                        "<DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY>" &
                        "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" &
                        "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" &
                        "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" &
                          "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
                           "</STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME>" &
                        "</REQUESTDESC>" &
                        "</EXPORTDATA>" &
                        "</BODY>" &
                        "</ENVELOPE>"
                    'REQUEST FOR Ledger Monthly Summary
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE>" &
                           "<HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER>" &
                           "<BODY>" &
                           "<EXPORTDATA>" &
                           "<REQUESTDESC>" &
                           "<STATICVARIABLES>" &
                           "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                           "<DSPSHOWOPENING>NO</DSPSHOWOPENING>" &
                           "<DSPSHOWNETT>" & shoeNettDua & "</DSPSHOWNETT>" &
                           "<DSPSHOWTRANS>YES</DSPSHOWTRANS>" &
                           "<DSPSHOWPERC>YES</DSPSHOWPERC>" &
                           "<SVPERIODICITY>Month</SVPERIODICITY>" &
                           "<DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY>" &
                           "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" &
                           "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" &
                           "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" &
                              "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
                               "</STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME>" &
                           "</REQUESTDESC>" &
                           "</EXPORTDATA>" &
                           "</BODY>" &
                           "</ENVELOPE>"
                    'REQUEST FOR Ledger Monthly Summary
                End If

                response = Nothing
                ' Any exception thrown while sending the request or reading the reply lands in the
                ' catch below, which reports a Tally connection error and leaves the method.
                response = Response_TallyRequest()


                Try
                    ' If the reply is Nothing, Replace throws. The catch then leaves response as
                    ' Nothing, and the method exits at the Nothing check below.
                    response = response.Replace("?", "")
                Catch ex As Exception
                End Try

                '*****Adding Http Weblink
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' On this early exit, the progress bar and screen updating are restored before the
                ' message is shown.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            '*****Adding Http Weblink
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB a String compared with Nothing also matches the empty string, so both a
            ' missing and an empty reply end the method here.
            If response = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim str As String = response

                ' Encoded line breaks and &quot; entities are removed before parsing, so amounts
                ' and period texts come back on one line and without quotes.
                Dim regex As New Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim output As String = regex.Replace(str, "")
                response = output

            Catch ex As Exception

            End Try
            Try
                ' Character code 5 is swapped for a space before parsing, since XmlDocument
                ' rejects most control characters.
                response = response.Replace(Chr(5), " ")
                '*****Getting XML File Response
                '*****Getting XML File Response
            Catch ex As Exception

            End Try
            Try
                '*****Putting all XML data in Ledger Monthly Summary
                Dim xmlDoc As New XmlDocument
                Try
                    ' The cleaned text is parsed straight from memory first.
                    xmlDoc.Load(New StringReader(response))
                Catch ex As Exception
                    ' If parsing fails, GetNewXMLFile writes a version of the response to
                    ' test_Db.XML under pfFolderPath, and that file is loaded instead. The file is
                    ' deleted once the sheet is built.
                    GetNewXMLFile(response)
                    xmlDoc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim dspLimit As String = ""
                Dim CollectionDate As New ArrayList

                Dim NetAmt As String = ""
                Dim DrCl As New ArrayList

                Dim DrAmt As String = ""
                Dim DrCrAmt As New ArrayList

                Dim DrAmtPerc As String = ""
                Dim DrCrCol As New ArrayList

                Dim ClAmt As String = ""
                Dim CrCl As New ArrayList

                Dim ClAmtPerc As String = ""
                Dim CrClCol As New ArrayList

                Dim DrClTrans As String = ""
                Dim DrClTransCol As New ArrayList

                ' CalcPerc is reset here and then holds the sum of all monthly net amounts. It
                ' becomes the divisor of the Percentages column.
                CalcPerc = Nothing

                ' Only a root element named ENVELOPE is matched. With any other root nothing is
                ' parsed, the grid stays empty and the method exits at the row-count check.
                Dim parentNode As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each info As XmlNode In parentNode
                    ' Period texts are collected in document order. Their count sets how many grid
                    ' rows are created, so each later amount is matched to a period by position.
                    Dim nodes As XmlNodeList = info.SelectNodes("DSPPERIOD")
                    For Each node As XmlNode In nodes
                        Try
                            dspLimit = node.InnerText
                            CollectionDate.Add(dspLimit)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodes2 As XmlNodeList = info.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each node As XmlNode In nodes2
                        Try
                            NetAmt = node.InnerText
                            DrCl.Add(NetAmt)
                            ' CDec throws on an empty amount. Such a value is still added to DrCl,
                            ' which keeps the positions aligned, but it is neither summed into
                            ' CalcPerc nor added to righAmt.
                            CalcPerc = CalcPerc + CDec(NetAmt)
                            If NetAmt = "" Then
                            Else
                                righAmt.Add(NetAmt)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ' Closing amounts are kept in DrCrAmt at the same positions as the periods.
                    ' Non-empty ones are also recorded in righAmt.
                    Dim nodes3 As XmlNodeList = info.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each node As XmlNode In nodes3
                        Try
                            DrAmt = node.InnerText
                            DrCrAmt.Add(DrAmt)
                            If DrAmt = "" Then
                            Else
                                righAmt.Add(DrAmt)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    Dim OpeningDrAmt As String = Nothing
                    Dim ClosingDrAmt As String = Nothing
                    ' Builds one grid row per DSPPERIOD node. When there are fewer amounts than
                    ' periods, Item(i) throws, the catch swallows it and that cell stays empty.
                    For i As Integer = 0 To nodes.Count - 1
                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = CollectionDate.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dim DrChk As String = DrCl.Item(i)
                            ' A leading minus marks a debit net amount. "-1500.00" goes to column
                            ' 1 as "1500.00", while "2500.00" goes to column 2. These become
                            ' columns B and C, later headed NettTrans_Debit and NettTrans_Credit.
                            If DrChk.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = DrChk.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = DrChk
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' Closing amounts are split by the same sign rule: minus values,
                            ' stripped, go to column 5 and others to column 6.
                            Dim CrChk As String = DrCrAmt.Item(i)
                            If CrChk.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = CrChk.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = CrChk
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
            Dim Worksheetcheck As String = Nothing
            GFName = "DB_ExtractMonthly"
            ' With no periods parsed, no sheet is created.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                Exit Sub
            Else

                ' The first argument of Worksheets.Add (Before) is omitted and the second (After)
                ' is the active sheet. The new sheet is therefore inserted just after it and
                ' becomes the active sheet that all later calls work on.
                Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                '*******************************************************
                '****Putting data from DgvExtractres to Excel*********
                Dim invalid As String = Selected_Item
                Dim i As Integer
                Dim xlWorkSheet As Object
                Dim misValue As Object
                Try
                    invalid = REMOVEALPHANUMERIC(invalid)
                    ' Names longer than Excel's 31-character limit are cut to 25 characters.
                    If invalid.Length > 31 Then
                        invalid = invalid.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = invalid
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = invalid
                    End If
                Catch ex As Exception
                    ' If renaming fails, for example because the name is already taken, the
                    ' current second is appended to make another attempt. The name is cut to 28
                    ' characters first, so the result stays within Excel's 31.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(invalid, 1, 28) & "_" & Now.Second
                End Try
                Worksheetcheck = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 gets the grid's column headers. The grid data is then pasted from row 2
                ' down.
                For i = 0 To DGV_ExtractMonthly.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_ExtractMonthly.Columns(i).HeaderText.ToString
                Next
                xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
                misValue = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    Dim clipboardcontent As String
                    ' The grid is copied without headers through the system clipboard, so anything
                    ' the user had on the clipboard is replaced and then cleared. The paste target
                    ' runs from A2 to the last grid column and row RowCount+1; for example, 12
                    ' rows fill rows 2 to 13.
                    DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_ExtractMonthly.SelectAll()
                    clipboardcontent = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(clipboardcontent, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)
                '****Putting data from DgvExtractres to Excel*********
                '*******************************************************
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
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
                ' long period or amount texts do not produce very wide columns.
                For colIndex As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).select
                Next

                Try
                    ' Amount columns B to G are right-aligned, and the net (B:C) and closing (F:G)
                    ' pairs get the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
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

                    ' Removes the fallback XML file, if one was written during parsing, so that a
                    ' later run does not load stale data from it.
                    If File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                        File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    ' In R1C1 notation, RC[-1] is column C and RC[-2] is column B. Each row gives
                    ' (credit − debit) / CalcPerc × 100. With B2 empty, C2 = 2500 and CalcPerc =
                    ' 10000, D2 shows 25. A zero total gives #DIV/0!.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()

                    Try
                        ' The formula is filled down to D13, twelve month rows from row 2.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13"))
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13").Select()

                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    ' Pasting the column back as values removes the formulas, so the results stay
                    ' fixed when columns are later deleted and rows inserted.
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                    ' Deleting column E shifts the closing amounts left, so the negative ones now
                    ' sit in E and the others in F.
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Percentages"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    ' These headers replace the grid's own headers for the two net columns.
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

                    '*****************Opening Balance
                    Globals.ThisAddIn.Application.Rows("2:2").Select()
                    ' A blank row is inserted at row 2 and labelled OB for the opening balance. It
                    ' uses the same sign rule as the closing amounts: "-250.00" puts 250.00 in E2,
                    ' and "250.00" puts it in F2. If OpBalance is Nothing, Contains throws and the
                    ' row keeps only its label.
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
                    '*****************Opening Balance

                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells.Select()
                    ' Clears cells whose whole content is #DIV/0!, such as the percentages when
                    ' the summed net total is zero.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                Try
                    ' A sheet with no amounts at all and an opening balance that is missing or
                    ' "0.00" is removed. Exit Try skips the final reselect, because the deleted
                    ' sheet is no longer active.
                    If righAmt.Count = 0 And (OpBalance = Nothing Or OpBalance = "0.00") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Dim activeSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Globals.ThisAddIn.Application.Sheets(activeSheetName).Delete()
                        Exit Try
                    Else
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

            End If
            Try
                ' This runs whether or not a sheet was kept.
                CheckRecordsAvailableOrNot()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' The progress bar is closed here on every path that reaches the end, including after the
        ' outer catch.
        EndProgressBar()
    End Sub
End Class
