' Fetches the monthly summary of the selected ledger from Tally as XML, lays it out in the form's
' grid and then turns the grid into a formatted worksheet in the active Excel workbook. The
' request is built from Selected_Item and the year bounds in GlobalVariable1. The response is
' cleaned and parsed, and the period, net and closing amounts are matched by position into grid
' rows. The grid is pasted into a new sheet after the active one. A percentage column is computed
' from the total kept in CalcPerc, an opening balance row is added from OpBalance, and the sheet
' is deleted again when no amount and no opening balance were found.
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml
Imports System.Management
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub MonthWise_PurchaseAsPerPurchaseType_Product()
        ' Screen updating is turned off so the many selections below do not redraw Excel. Alerts
        ' are turned off so the later sheet delete and cell replace do not stop on a prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim count As Integer
        ' Holds only the non-empty net and closing amounts. Its count alone decides near the end
        ' whether the new sheet is kept.
        Dim extractarr As New ArrayList
        ' The grid is emptied first so rows from a ledger fetched earlier cannot mix with this
        ' one.
        DGV_ExtractMonthly.Rows.Clear()
        DGV_ExtractMonthly.DataSource = Nothing

        Try

            GlobalVariable1.STartProgressBar()
            Dim Response As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Dim ShowNetTransaction As String = "YES"
            Dim ShowOpening As String = "YES"
            Try
                ' Both options send the same request. If neither is checked, RequestXML stays
                ' Nothing. The period runs from 1 April of gReMinVal to 31 March of gReMaxVal.
                ' Escape turns characters such as & and < in the ledger name into entities so the
                ' envelope stays well-formed XML.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & ShowNetTransaction & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & ShowNetTransaction & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If
                Response = Nothing
                Response = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Wrapped in Try because Response may be Nothing, in which case Replace throws
                    ' and the result is caught and ignored.
                    Response = Response.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' A failed connection ends the method here, after the progress bar is stopped and
                ' screen updating is restored.
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB, comparing a String with Nothing is also true for an empty string, so an empty
            ' reply ends the method too.
            If Response = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim rx As String = Response
                ' Removes encoded carriage returns, line feeds and &quot; entities before parsing.
                ' The combined CR-LF pair is listed first so it is removed as one match.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim z As String = regex.Replace(rx, "")
                Response = z
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it would make
                ' Load throw; it is turned into a space.
                Response = Response.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xm As New XmlDocument
                ' With no resolver set, Load does not fetch external DTDs or entities.
                xm.XmlResolver = Nothing

                Try
                    xm.Load(New StringReader(Response))
                Catch ex As Exception
                    ' If the string does not parse, GetNewXMLFile is given the response and the
                    ' document is read from test_Db.XML in the T_CAAT folder. That file is deleted
                    ' near the end of the method.
                    GetNewXMLFile(Response)
                    xm.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim DSPPERIOD As String = ""
                Dim arrDSPPERIOD As New ArrayList
                Dim DSPNETTAMTA As String = ""
                Dim arrDSPNETTAMTA As New ArrayList
                Dim DSPCLAMTA As String = ""
                Dim arrDSPCLAMTA As New ArrayList
                Dim DSPOPAMT As String = ""
                Dim arrDSPOPAMT As New ArrayList
                Dim DSPCRAMTA As String = ""
                Dim arrDSPCRAMTA As New ArrayList
                ' CalcPerc is a shared field, so it is reset here; otherwise totals from an
                ' earlier run would carry over. It becomes the signed sum of all net amounts. For
                ' example, nets of "-200" and "500" give 300.
                CalcPerc = 0

                ' The absolute path matches only a root named ENVELOPE. With any other root, the
                ' loop does not run and the grid stays empty.
                Dim Groups As XmlNodeList = xm.DocumentElement.SelectNodes("/ENVELOPE")
                Dim xnp As XmlNodeList
                Dim xnn As XmlNodeList
                For Each xns As XmlNode In Groups
                    ' Periods sit directly under ENVELOPE, while the amounts sit under sibling
                    ' DSPACCINFO nodes. The three lists are paired only by their index.
                    xnp = xns.SelectNodes("DSPPERIOD")
                    For Each xn As XmlNode In xnp
                        Try
                            DSPPERIOD = xn.InnerText
                            arrDSPPERIOD.Add(DSPPERIOD)
                        Catch ex As Exception
                        End Try
                    Next
                    xnn = xns.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each xn As XmlNode In xnn
                        Try
                            DSPNETTAMTA = xn.InnerText
                            arrDSPNETTAMTA.Add(DSPNETTAMTA)
                            ' CDec keeps the decimals and throws on text it cannot convert.
                            ' The value stays in arrDSPNETTAMTA because it was added first, but it
                            ' is left out of CalcPerc and extractarr.
                            CalcPerc = CalcPerc + CDec(DSPNETTAMTA)
                            If DSPNETTAMTA = "" Then
                            Else
                                extractarr.Add(DSPNETTAMTA)
                            End If

                        Catch ex As Exception
                        End Try
                    Next
                    xnn = xns.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each xn As XmlNode In xnn
                        Try
                            DSPCLAMTA = xn.InnerText
                            arrDSPCLAMTA.Add(DSPCLAMTA)
                            If DSPCLAMTA = "" Then
                            Else
                                extractarr.Add(DSPCLAMTA)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim balcr As String = Nothing
                    Dim baldr As String = Nothing

                    ' One grid row is made per period. If the net or closing list is shorter, the
                    ' index lookup throws, the error is caught, and that row's amount cells stay
                    ' blank.
                    For count1 As Integer = 0 To xnp.Count - 1
                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = arrDSPPERIOD(count1)
                        Catch ex As Exception
                        End Try
                        Try
                            Dim sss As String = arrDSPNETTAMTA(count1)
                            ' A minus sign sends the amount, with every "-" removed, to column 1,
                            ' which is later headed NettTrans_Debit. Any other value goes to
                            ' column 2, later NettTrans_Credit.
                            If sss.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = sss.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = sss
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            Dim sss As String = arrDSPCLAMTA(count1)
                            ' Closing amounts are split the same way: negative amounts go to
                            ' column 5 and others to column 6. Columns 3 and 4 are left empty
                            ' here.
                            If sss.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = sss.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = sss
                            End If
                        Catch ex As Exception
                        End Try

                    Next


                Next


            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim Name As String = Nothing
            GFName = "DB_ExtractMonthly"

            'SECOND PART
            If DGV_ExtractMonthly.RowCount = 0 Then
                ' When no period was read, no sheet is created.
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            ' The new sheet becomes the active sheet, and every later ActiveSheet call works on
            ' it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim shtNm As String = Selected_Item
            Try
                shtNm = REMOVEALPHANUMERIC(shtNm)
                ' Excel limits sheet names to 31 characters. Longer names are cut to their first
                ' 25.
                If shtNm.Length > 31 Then
                    shtNm = shtNm.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = shtNm
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = shtNm
                End If

            Catch ex As Exception
                ' The rename failed, so the current second is appended to get a different name,
                ' after the name is cut to 28 characters so that it stays within Excel's 31.
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(shtNm, 1, 28) & "_" & Now.Second
            End Try
            Name = Globals.ThisAddIn.Application.ActiveSheet.Name
            'Columns
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            For j As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                ' Header row 1 is filled from the grid's column headers, and the data is then
                ' pasted starting at row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_ExtractMonthly.Columns(j).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                DGV_ExtractMonthly.SelectAll()
                ' The grid is copied to the clipboard without headers as Unicode text, then pasted
                ' into a block that starts at A2. The block ends at row RowCount + 1, so 12 grid
                ' rows fill rows 2 to 13.
                Dim clipText As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(clipText, TextDataFormat.UnicodeText)

                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            'FINAL PART

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft 'Left side alaignment
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft 'Left side alaignment

            'freeze pane
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Freezing with row 2 selected keeps the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter 'Centered
            'Attributes type " Bold, Color " “popup” bold font
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Columns wider than 80 after autofit are capped at 80 and set to wrap text, so long
            ' values do not stretch the sheet.
            For col As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
            Next
            Try
                ' Columns B to G are right-aligned. The net columns B:C and the closing columns
                ' F:G get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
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
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter 'Centered
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            GlobalVariable1.EndProgressBar()
            Try
                ' Removes the temporary file that the parse fallback may have written. Its absence
                ' is checked first.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' D holds (C - B) / CalcPerc * 100, that is, (credit - debit) as a share of the
                ' net total. With CalcPerc 300, a row with only a debit of 200 gives (0 - 200) /
                ' 300 * 100 ≈ -66.67. A CalcPerc of 0 produces #DIV/0!, which is cleared further
                ' down.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                Try
                    ' The fill always covers D2:D13, twelve rows, whatever the number of periods.
                    ' Rows below the data compute 0 when CalcPerc is not zero.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13"))
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13").Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' Pasting as values replaces the formulas with fixed numbers. The total is built
                ' into the text, so the sheet keeps the results rather than references that later
                ' column and row changes would move.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select
                ' Deleting the empty column E moves the closing columns from F:G to E:F. The
                ' opening balance cells below rely on that new layout.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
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
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Rows("2:2").Select
                ' A new row 2 is inserted under the header for the opening balance. The monthly
                ' rows move down by one.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = XlHAlign.xlHAlignLeft 'Left side alaignment
                ' A negative OpBalance goes, without its sign, to E2, which now holds negative
                ' closing amounts; other values go to F2. If OpBalance is Nothing, Contains throws
                ' and the rest of this block, including the autofit, is skipped.
                If OpBalance.Contains("-") = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance.Replace("-", "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance
                End If

                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception
            End Try

            ' delete the error generated on sheet due to Division with 0
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' Only cells whose whole content is the error text are blanked. Other cells stay
                ' as they are.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception
            End Try


            Try
                ' The sheet is dropped when no non-empty amount was extracted and the opening
                ' balance is empty or exactly "0.00". Comparing with Nothing also matches an empty
                ' string. Alerts are off, so Delete does not ask for confirmation.
                If extractarr.Count = 0 And (OpBalance = Nothing Or OpBalance = "0.00") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim ss As String = Globals.ThisAddIn.Application.ActiveSheet.name
                    Globals.ThisAddIn.Application.Sheets(ss).Delete()
                    Exit Try
                End If

            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                CheckRecordsAvailableOrNot()
            Catch ex As Exception
            End Try


        Catch ex As Exception
            ' Any error not caught in a block above ends the run quietly after the progress bar is
            ' stopped.
            GlobalVariable1.EndProgressBar()
        End Try
        GlobalVariable1.EndProgressBar()
    End Sub

End Class
