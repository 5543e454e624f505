' Builds an Excel worksheet of month-by-month nett transaction and closing amounts for the ledger
' named in Selected_Item. The one method sends an XML export request covering an April-to-March
' range, cleans and parses the XML reply, and lays the DSPPERIOD, DSPNETTAMTA and DSPCLAMTA values
' into DGV_ExtractMonthly by index. Each amount goes into a debit or a credit column depending on
' its minus sign. The grid is then copied through the clipboard onto a newly added sheet. That
' sheet is formatted, given a percentage column based on the summed nett amounts held in the field
' CalcPerc, and topped with an opening-balance row taken from the field OpBalance. A sheet that
' ends up with no non-empty amounts and a zero or missing opening balance is deleted again.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Imports System.Xml
Imports T_CAAT.Globals
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Win32
Imports Microsoft.Office.Core

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub MonthWise_SalesAsPerSalesType_Product()

        ' Screen updating is turned off so the many Select calls below do not redraw Excel on each
        ' step.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts stay off so that the Sheets.Delete near the end removes an empty sheet without
        ' asking the user to confirm.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Collects every non-empty nett and closing amount read from the reply. Only its Count is
        ' used later, to decide whether the new sheet is worth keeping.
        Dim OpBalList As New ArrayList
        ' The grid is emptied and unbound because this method fills it row by row with Rows.Add.
        ' Without this, rows from an earlier run would be pasted together with the new ones.
        DGV_ExtractMonthly.Rows.Clear()
        DGV_ExtractMonthly.DataSource = Nothing

        Try

            GlobalVariable1.STartProgressBar()
            Dim Response As String = Nothing
            GlobalVariable1.RequestXML = Nothing

            Dim ShowNett As String = "YES"
            Dim Showopening As String = "YES"
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The period runs from 1 April of gReMinVal to 31 March of gReMaxVal. For
                    ' example, 2022 and 2023 give 01/04/2022 to 31/03/2023. The ledger name goes
                    ' through SecurityElement.Escape so that characters such as & or < in it
                    ' cannot break the XML envelope.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & ShowNett & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' This branch builds the same request as the one above. If neither radio
                    ' button is checked, RequestXML stays Nothing.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & ShowNett & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If

                Response = Nothing
                ' The call takes no arguments. The request built above can reach it only through
                ' the shared GlobalVariable1.RequestXML, so that field has to be set first.
                Response = GlobalVariable1.Response_TallyRequest()

                Try
                    ' A Nothing response makes Replace throw here. The empty catch swallows that,
                    ' and the Nothing check further down ends the method.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Any failure while building or sending the request ends the whole method here,
                ' after the progress bar is stopped and screen updating is restored.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB, comparing a String with = Nothing is also true for "", so an empty reply
            ' exits here as well.
            If Response = Nothing Then GlobalVariable1.EndProgressBar() : Exit Sub
            Try

                Dim input As String = Response

                ' Encoded CR/LF and &quot; entities are stripped, so amounts and period names
                ' reach the grid without line breaks or quotes.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"

                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim output As String = rgx.Replace(input, "")
                Response = output

            Catch ex As Exception

            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before the parse.
                Response = Response.Replace(Chr(5), " ")
            Catch
            End Try

            Try
                Dim xmlDoc As New XmlDocument

                Try

                    ' The reply is parsed straight from memory first. The file fallback is only
                    ' taken when this parse throws.
                    xmlDoc.Load(New System.IO.StringReader(Response))

                Catch ex As Exception

                    GetNewXMLFile(Response)
                    ' If this load also fails, the outer catch shows the error and leaves the
                    ' method before any sheet is created. The same file path is deleted once the
                    ' sheet has been built.
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                Dim temptext As String = ""
                Dim ar_temp As New ArrayList
                Dim temptextOpn As String = ""
                Dim ar_tempOpn As New ArrayList
                Dim temptextIn As String = ""
                Dim ar_tempIn As New ArrayList
                Dim temptextClos As String = ""
                Dim ar_tempClos As New ArrayList
                Dim temptextOut As String = ""
                Dim ar_tempOut As New ArrayList
                Dim temptextPer As String = ""
                Dim ar_tempPer As New ArrayList
                Dim t2019 As String = ""
                Dim ar_t2019 As New ArrayList
                ' CalcPerc is a class field, so it is reset on each run. Otherwise sums from
                ' earlier runs would carry into this run's percentage divisor.
                CalcPerc = 0

                ' An absolute XPath is used, so this returns at most the root element, and only
                ' when the root is named ENVELOPE. Any other root yields no rows, and the
                ' empty-grid check later exits.
                Dim RESP As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each RowXML As XmlNode In RESP
                    ' The period names, nett amounts and closing amounts are kept in three
                    ' separate lists. They are matched up only by position, so the j-th entry of
                    ' each list describes the same month.
                    Dim xmlnode_Period As XmlNodeList = RowXML.SelectNodes("DSPPERIOD")

                    For Each node0501 As XmlNode In xmlnode_Period
                        Try
                            temptext = node0501.InnerText
                            ar_temp.Add(temptext)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Despite the variable's name, this list holds the nett transaction amounts
                    ' (DSPNETTAMTA), not ledger names.
                    Dim xmlnode_LedgerName As XmlNodeList = RowXML.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each node202 As XmlNode In xmlnode_LedgerName
                        Try
                            temptextOpn = node202.InnerText
                            ar_tempOpn.Add(temptextOpn)
                            ' If CDec fails (for example on ""), the value is still in ar_tempOpn
                            ' for the grid, but it is neither summed into CalcPerc nor added to
                            ' OpBalList.
                            CalcPerc = CalcPerc + CDec(temptextOpn)
                            ' Empty amounts are still kept in ar_tempOpn so the positions stay
                            ' aligned with the periods. They are left out of OpBalList only.
                            If temptextOpn = "" Then

                            Else
                                OpBalList.Add(temptextOpn)

                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' Closing amounts are read the same way as the nett amounts, but they do not
                    ' add to CalcPerc.
                    Dim xmlnode01 As XmlNodeList = RowXML.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each node201 As XmlNode In xmlnode01
                        Try
                            temptextIn = node201.InnerText
                            ar_tempIn.Add(temptextIn)
                            If temptextIn = "" Then

                            Else
                                OpBalList.Add(temptextIn)
                            End If

                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSPQSR_OPBALANCE As String = Nothing
                    Dim DSPQSR_CLBALANCE As String = Nothing

                    ' One grid row is added for each period. If an amount list is shorter than the
                    ' period list, the index throws, the catch swallows it, and that cell stays
                    ' blank.
                    For j As Integer = 0 To xmlnode_Period.Count - 1
                        DGV_ExtractMonthly.Rows.Add()

                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = ar_temp(j)
                        Catch ex As Exception

                        End Try
                        Try
                            Dim YYY As String = ar_tempOpn(j)
                            ' The sign picks the column, and the minus is dropped. For example,
                            ' "-1500.00" goes to column 1 as "1500.00", while "2300.00" goes to
                            ' column 2. Later these columns become the debit (B) and credit (C)
                            ' columns.
                            If YYY.Contains("-") Then

                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = YYY.Replace("-", "")

                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = YYY
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            Dim XXX As String = ar_tempIn(j)
                            ' Closing amounts follow the same sign rule: negative values go to
                            ' column 5 (F) and all others to column 6 (G).
                            If XXX.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = XXX.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = XXX
                            End If
                        Catch ex As Exception

                        End Try

                    Next


                Next

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim temppath As String = Nothing
            GlobalVariable1.GFName = "DB_ExtractMonthly"
            ' Nothing was parsed, so the method exits before any sheet is added.
            If DGV_ExtractMonthly.RowCount = 0 Then GlobalVariable1.EndProgressBar() : Exit Sub

            ' Excel makes the newly added sheet the active one. Every later ActiveSheet reference
            ' in this method therefore means this new sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ii As Integer
            Dim Tsheet As String = Selected_Item
            Try

                Tsheet = GlobalVariable1.REMOVEALPHANUMERIC(Tsheet)

                ' Excel sheet names are limited to 31 characters. A longer name is cut to 25, so a
                ' 40-character name keeps its first 25.
                If Tsheet.Length > 31 Then
                    Tsheet = Tsheet.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Tsheet
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Tsheet

                End If
            Catch ex As Exception
                ' Reached when the name is rejected, for example because it duplicates an existing
                ' sheet. The current second is appended to make it differ, after the name is cut
                ' to 28 characters so that the result stays within Excel's 31.
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(Tsheet, 1, 28) & "_" & Now.Second
            End Try

            temppath = Globals.ThisAddIn.Application.ActiveSheet.Name

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 receives the grid's column headers. The pasted data therefore starts at row 2.
            For ii = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ii + 1) = DGV_ExtractMonthly.Columns(ii).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are left out of the copy because row 1 already holds them.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                Dim result As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The grid text is placed on the system clipboard, replacing whatever the user had
                ' there, and the clipboard is cleared after the paste.
                Clipboard.SetText(result, TextDataFormat.UnicodeText)

                ' The target range runs from A2 to the grid's last column and row RowCount + 1.
                ' For example, 12 grid rows fill rows 2 to 13.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & CStr(DGV_ExtractMonthly.RowCount + 1), misValue).Select()

                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)

            With Globals.ThisAddIn.Application.ActiveSheet.Tab
                .ColorIndex = 33
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            With Globals.ThisAddIn.Application.ActiveSheet.Columns("A")
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                .VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            End With

            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow()
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow().font
                .bold = True
            End With

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Dim i As Object
            ' Every used column wider than 80 is capped at 80, and text wrapping is turned on for
            ' that column.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next i

            Try

                ' Columns B to G are right-aligned as amounts. B:C and F:G, the nett and closing
                ' debit and credit columns, get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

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
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            GlobalVariable1.EndProgressBar()

            Try
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' Each row's percentage is (credit minus debit) divided by the summed nett
                ' amounts, times 100. For example, with a debit of 0, a credit of 2000 and
                ' CalcPerc of 8000, the result is 2000/8000*100 = 25. CalcPerc is written into the
                ' formula as a literal number.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select

                Try
                    ' The formula is filled down to exactly rows 2 to 13, which is twelve rows,
                    ' one for each month of an April-to-March year.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13"))
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13").Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' The formulas are replaced with their results as plain values, so the column
                ' keeps those numbers through the column deletion and row insertion that follow.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Column E is removed. The grid loop never fills it, so after the deletion the
                ' closing debit and credit columns move from F and G to E and F.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                ' The headers for the percentage column and the two nett columns are written here,
                ' overriding the grid's header texts.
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
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' A new row 2 is inserted for the opening balance, pushing the monthly rows down
                ' to start at row 3.
                Globals.ThisAddIn.Application.Rows("2:2").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' OpBalance uses the same sign rule as the closing amounts. A negative value goes,
                ' without its minus, to E (debit), and anything else goes to F (credit). If
                ' OpBalance is Nothing, Contains throws and the rest of this block is skipped.
                If OpBalance.Contains("-") Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select() ''DR
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance.Replace("-", "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select() ''CR
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance

                End If

                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select
                ' Only cells whose entire content is #DIV/0! are blanked. These appear, for
                ' example, when the nett amounts summed to 0 and CalcPerc divided by zero.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try

            Try

                ' The sheet is deleted when no non-empty amount was read and OpBalance is Nothing,
                ' "" or exactly "0.00". For example, all-empty amounts with OpBalance "0.00"
                ' remove the sheet, while OpBalance "0" keeps it.
                If OpBalList.Count = 0 And (OpBalance = Nothing Or OpBalance = "0.00") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim wb As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(wb).Delete
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                End If


            Catch ex As Exception

            End Try

            Try
                CheckRecordsAvailableOrNot()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Ending the progress bar here and again below stops it on every path that reaches the
            ' end of the method, including after a failure anywhere in the outer block.
            GlobalVariable1.EndProgressBar()
        End Try
        GlobalVariable1.EndProgressBar()


    End Sub

End Class
