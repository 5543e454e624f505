' Builds one worksheet of month-by-month ledger amounts for the ledger named in Selected_Item. It
' sends an XML export request, held in RequestXML, through Response_TallyRequest and cleans the
' reply text. It then parses the reply's period, net-amount and closing-amount nodes into
' DGV_ExtractMonthly and pastes that grid through the clipboard into a new sheet of the active
' Excel workbook. The sheet is reshaped: a percentage column is computed from the summed net
' amounts in CalcPerc, an empty column is removed, and an opening-balance row is inserted from
' OpBalance; the sheet is deleted again when there was nothing to show. The code relies on
' form-level state set elsewhere: gReMinVal, gReMaxVal, Selected_Item, OpBalance and pfFolderPath.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO


Imports System.Net.Mail
Imports System.Net.NetworkInformation
Imports System.Reflection

Imports System.Security.AccessControl
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop.Excel
Imports T_CAAT.T_CAAT_ADDIN
Imports System.Windows.Forms.DataVisualization.Charting
Imports Font = System.Drawing.Font
Imports Microsoft.Office.Core
Imports System.Linq


Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole fetch, parse and export flow in one pass, with most steps in their own Try so
    ''' that a failed step is skipped and the rest still runs. Failures in the request or the parse
    ''' end the progress bar and leave early. Screen updating and alerts are turned off first so the
    ''' many Select calls below neither redraw Excel nor stop on prompts.
    ''' </summary>
    Private Sub MonthWise_SalesAsPerSalesType_Customer()



        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Gathers every non-blank net and closing amount. At the end, an empty list together with
        ' a zero or missing opening balance causes the new sheet to be deleted.
        Dim collection As New ArrayList()

        ' Rows from an earlier run are removed so the row indices used below start at the first
        ' period of this reply.
        DGV_ExtractMonthly.Rows.Clear()
        DGV_ExtractMonthly.DataSource = Nothing

        Try
            Call STartProgressBar()

            Dim nettAmount As String
            Dim xmlString As String
            xmlString = Nothing

            RequestXML = Nothing

            Dim Show_Nett As String = "YES"
            Dim Show_All_Acs As String = "YES"
            Dim AcGroup As String
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The period starts on 01/04 of gReMinVal and ends on 31/03 of gReMaxVal, and
                    ' the reply is split by month. The ledger name is XML-escaped so characters
                    ' such as & or < in it do not break the request.
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & Show_Nett & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    ' Both radio choices build the same request text. When neither is checked,
                    ' RequestXML stays Nothing from above.
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & Show_Nett & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If

                xmlString = Nothing
                ' This call runs after RequestXML is set and depends on that shared field. If the
                ' reply is Nothing, the Replace on the next step throws; the exception is
                ' swallowed and the empty check further down ends the run.
                xmlString = Response_TallyRequest()
                Try
                    xmlString = xmlString.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failure while building or sending the request ends the progress bar, restores
                ' screen updating and stops with a message.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic a String compared with Nothing is also equal when it is empty, so
            ' both a missing reply and an empty one end the run here.
            If xmlString = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = xmlString
                Dim replacement As String = ""
                ' Encoded line breaks and &quot; entities are removed from the raw text before
                ' parsing.
                Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regex.Replace(input, replacement)
                xmlString = result
            Catch ex As Exception

            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before the text is loaded.
                xmlString = xmlString.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            'code added by update version 1.1 on 24-01-2022 for Month wise as per sales type customer

            Try
                Dim doc As New XmlDocument()
                ' With no resolver, the parser does not fetch external DTDs or entities named in
                ' the reply.
                doc.XmlResolver = Nothing
                Try
                    ' When the cleaned text still fails to load, it is passed to GetNewXMLFile and
                    ' the document is then loaded from test_Db.XML under pfFolderPath. That file
                    ' is deleted after the sheet is built.
                    doc.Load(New StringReader(xmlString))
                Catch ex As Exception
                    GetNewXMLFile(xmlString)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim TDate As String = ""
                Dim collection1 As New ArrayList()

                Dim NettAmtDr As String = ""
                Dim collection2 As New ArrayList()

                Dim Partticular As String = ""
                Dim collection3 As New ArrayList()

                Dim NettAmtCr As String = ""
                Dim collection4 As New ArrayList()

                Dim OP_Bal As String = ""
                Dim collection5 As New ArrayList()

                Dim CL_Bal As String = ""
                Dim collection6 As New ArrayList()

                Dim TransAmt As String = ""
                Dim collection7 As New ArrayList()

                ' CalcPerc is reset here and then holds the signed sum of all net amounts. It
                ' later becomes the divisor of the percentage formula.
                CalcPerc = Nothing
                ' The path is absolute, so this list holds the root element only when that element
                ' is ENVELOPE, and the loop body runs at most once. The child paths below are
                ' relative to that root.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each node As XmlNode In nodes

                    'SELECT NODES FOR Date
                    Dim TDateNodes As XmlNodeList = node.SelectNodes("DSPPERIOD")

                    ' Each DSPPERIOD node is one month. The count of these nodes drives the row
                    ' loop below, and the amount lists are matched to them by position.
                    For Each DspDate As XmlNode In TDateNodes
                        Try
                            TDate = DspDate.InnerText
                            collection1.Add(TDate)
                        Catch ex As Exception

                        End Try
                    Next

                    'SELECT NODES FOR nettAmountDr
                    Dim nettAmountDrNodes As XmlNodeList = node.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")

                    For Each DspCrdNetAmt As XmlNode In nettAmountDrNodes
                        Try
                            NettAmtDr = DspCrdNetAmt.InnerText
                            ' The raw text goes into collection2 before the conversion, so a blank
                            ' amount still takes its place and the month positions stay aligned.
                            collection2.Add(NettAmtDr)
                            ' CDec keeps each amount's decimals, so "-1200.75" adds -1200.75. A
                            ' blank amount throws here. It is then caught, left out of the sum and
                            ' never reaches collection.
                            CalcPerc = CalcPerc + CDec(NettAmtDr)
                            If NettAmtDr = "" Then

                            Else
                                collection.Add(NettAmtDr)
                            End If


                        Catch ex As Exception

                        End Try
                    Next

                    'SELECT NODES FOR Partticular
                    Dim PartticularNodes As XmlNodeList = node.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    ' Closing amounts from DSPCLAMTA are collected the same way, but unlike net
                    ' amounts they are not added to CalcPerc.
                    For Each DspParticular As XmlNode In PartticularNodes
                        Try
                            Partticular = DspParticular.InnerText
                            collection3.Add(Partticular)
                            If Partticular = "" Then

                            Else
                                collection.Add(Partticular)
                            End If
                        Catch ex As Exception

                        End Try
                    Next


                    Dim OpDR As String = Nothing
                    Dim OpCR As String = Nothing

                    ' Each period becomes one grid row, filled by index q from the three lists. If
                    ' an amount list is shorter, its index throws and that cell is simply left
                    ' empty.
                    For q As Integer = 0 To TDateNodes.Count - 1

                        DGV_ExtractMonthly.Rows.Add()

                        Try
                            ' Column 0 receives the period text. Columns 3 and 4 are never filled
                            ' here; on the sheet, column D is later filled and column E removed.
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = collection1(q)
                        Catch ex As Exception

                        End Try
                        Try

                            Dim Amount As String = collection2(q)
                            ' The sign picks the column: a net amount of "-1500.00" is shown as
                            ' 1500.00 in column 1, while "2300.00" goes to column 2. These columns
                            ' become the debit and credit columns B and C on the sheet.
                            If Amount.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = Amount.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = Amount
                            End If

                        Catch ex As Exception

                        End Try
                        Try

                            Dim Amount As String = collection3(q)
                            ' Closing amounts split by sign the same way into columns 5 and 6.
                            ' Once column E is deleted below, these end up as sheet columns E and
                            ' F.
                            If Amount.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = Amount.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = Amount
                            End If

                        Catch ex As Exception

                        End Try


                    Next

                Next

            Catch ex As Exception
                Call EndProgressBar()
                ' Parsing errors end the progress bar, show the message and leave before any sheet
                ' is created.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim ShName As String = Nothing
            GFName = "DB_ExtractMonthly"

            ' When no rows were parsed, no sheet is created.
            If DGV_ExtractMonthly.RowCount = 0 Then
                Call EndProgressBar()
                Exit Sub
            End If

            Dim sheettoRename As Object
            ' The new sheet is placed after the current active sheet and becomes active. Every
            ' later step addresses it through ActiveSheet.
            sheettoRename = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim sheetnaming As String = Selected_Item
            Try
                ' After REMOVEALPHANUMERIC, a name over 31 characters, Excel's limit, is cut to
                ' its first 25, so a name of 40 characters becomes 25.
                sheetnaming = REMOVEALPHANUMERIC(sheetnaming)
                If sheetnaming.Length > 31 Then
                    sheetnaming = sheetnaming.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnaming
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnaming
                End If
            Catch ex As Exception
                ' A rejected or duplicate name falls back to the name plus "_" and the current
                ' second (0 to 59), e.g. "Sales_37", after the name is cut to 28 characters so that
                ' it stays within Excel's 31.
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(sheetnaming, 1, 28) & "_" & Now.Second
            End Try
            ShName = Globals.ThisAddIn.Application.ActiveSheet.Name

            Try
                Call Delimiters()
            Catch ex As Exception

            End Try

            For i As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1

                ' Row 1 gets the grid header texts, one per column, so the pasted data starts in
                ' row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_ExtractMonthly.Columns(i).HeaderText.ToString()

            Next

            Dim xlWorkSheet As Object
            Dim misValue As Object
            xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
            misValue = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                ' Selecting all cells and copying without header text yields tab-separated rows,
                ' which Excel splits back into cells when they are pasted.
                Dim clipboardText As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                Clipboard.SetText(clipboardText, TextDataFormat.UnicodeText)
                ' The target runs from A2 to the column ConvertToLetter gives for the column
                ' count, at row RowCount + 1, because row 1 holds headers. For example, 12 grid
                ' rows end the range at row 13.
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) &
                       CStr(DGV_ExtractMonthly.RowCount + 1), misValue).Select()
                .Paste()
                ' The clipboard is emptied so the grid text does not stay on it after the paste.
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Freezing panes at row 2 keeps the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                .VerticalAlignment = XlVAlign.xlVAlignCenter
            End With

            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
            End With

            With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                .bold = True
            End With

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            ' Any used column wider than 80 is capped at 80 and wrapped, so long texts grow in
            ' height instead of width.
            For Mccount As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Mccount + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Mccount + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Mccount + 1).select()

            Next

            Try
                ' Columns B to G are right-aligned, and B:C and F:G get the Comma style. These
                ' letters refer to the layout before column E is removed, when F:G still hold the
                ' closing amounts.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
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
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Call EndProgressBar()

            Try
                ' The fallback file from the parse step is removed once the sheet is built. A
                ' failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' The formula in D2 is (C minus B) divided by CalcPerc, times 100, with CalcPerc
                ' written in as a number. For B2 blank, C2 = 5000 and CalcPerc = 20000, it gives
                ' 25. A zero CalcPerc yields #DIV/0!, which is cleared further down.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Try
                    ' The fill covers D2:D13, twelve rows for the months of one year, however many
                    ' rows were pasted.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13"))
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' Pasting values over the formulas turns the percentages into plain numbers before
                ' the sheet is reshaped.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Column E, a grid column that was left empty, is removed, so the closing amounts
                ' shift from F:G to E:F.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)

                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Percentages"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' The row 1 headers for B, C and D are overwritten with fixed names here, whatever
                ' the grid headers were.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Rows("2:2").Select
                ' A new row 2 is inserted for the opening balance, which pushes the monthly rows
                ' down by one.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                ' updated on 03-03-2023

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' OpBalance is split by sign like the closing amounts: "-800.00" writes 800.00
                ' into E2, and anything else goes to F2. If OpBalance is Nothing, Contains throws
                ' and the rest of this block is skipped.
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
                Globals.ThisAddIn.Application.Cells.Select
                ' Cells whose whole content is #DIV/0! are emptied, such as percentages computed
                ' with a zero CalcPerc.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="",
                                                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, _
                                                                MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            Try
                ' And evaluates both sides, and OpBalance = Nothing is also true for an empty
                ' string. The sheet is deleted only when no non-blank amount was read and the
                ' opening balance is missing, empty or "0.00". Alerts are off, so Excel does not
                ' ask before deleting.
                If collection.Count = 0 And (OpBalance = Nothing Or OpBalance = "0.00") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Dim ActiveSheetName As String
                    ActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(ActiveSheetName).Delete()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                End If
            Catch ex As Exception

            End Try
            Try
                Call CheckRecordsAvailableOrNot()
            Catch ex As Exception

            End Try
            'code added by update version 1.1 on 24-01-2022 for Month wise as per sales type customer

        Catch ex As Exception
            ' An unexpected error ends the progress bar here, and EndProgressBar is then called
            ' again below, as it is on every path that reaches the end.
            Call EndProgressBar()

        End Try

        Call EndProgressBar()

    End Sub

End Class
