' Builds an XML export request for the monthly ledger summary of Selected_Item over one financial
' year and passes its text to Response_TallyRequest. The returned XML is cleaned and parsed, and
' its periods, net amounts and closing amounts are matched by position into rows of
' DGV_ExtractMonthly. The grid is then copied through the clipboard into a new worksheet, which is
' formatted and gets a percentage column, renamed headers and an "OB" opening balance row. The
' sheet is deleted again when no amount and no non-zero opening balance were found. RequestXML,
' Selected_Item, OpBalance, CalcPerc and pfFolderPath are shared with the rest of the class, and
' RequestXML must be set before Response_TallyRequest is called.
Imports System.Data.SqlClient
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every later Excel step works on ActiveSheet, so the method relies on the sheet it adds at
    ''' 202 staying active until the end.
    ''' </summary>
    Private Sub MonthWise_ExpensesLedgers()
        ' Screen updating and alerts are turned off for the whole build; the connection and parse
        ' error paths turn ScreenUpdating back on before they exit.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim oCol As Integer
        Dim oRow As Integer
        Dim ArrayVal As New ArrayList
        ' Rows are cleared and the grid is unbound so that Rows.Add below can be used, since a
        ' data-bound DataGridView does not accept it.
        DGV_ExtractMonthly.Rows.Clear()
        DGV_ExtractMonthly.DataSource = Nothing

        Try
            STartProgressBar()

            Dim xmlStr As String = vbNullString
            RequestXML = vbNullString

            Dim SHG_Net As String = "YES"
            Dim SHG_OpBal As String = "YES"

            Dim SheetName As String
            Try
                ' Both radio buttons produce the same request text, and with neither checked
                ' RequestXML stays empty. With gReMinVal 2022 and gReMaxVal 2023 the period runs
                ' from "01/04/2022" to "31/03/2023", quoted inside the date elements.
                ' SecurityElement.Escape turns a ledger name such as "R&D" into "R&amp;D" so that
                ' it cannot break the XML.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & SHG_Net & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & SHG_Net & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If
                xmlStr = Nothing
                xmlStr = Response_TallyRequest()

                Try
                    ' Every "?" is stripped from the response. If the response is Nothing, Replace
                    ' throws, the error is swallowed, and the check at 63 then ends the method.
                    xmlStr = xmlStr.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In VB a string compared with Nothing is also equal when it is "", so an empty
            ' response exits here as well.
            If xmlStr = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            ' Removing Illegal Characters
            Try
                Dim str As String = xmlStr
                ' Encoded CR/LF pairs, single CR or LF and &quot; entities are removed before
                ' parsing, so a period such as "Jan&#13;&#10;" is read as "Jan".
                Dim p As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replace As String = p.Replace(str, "")
                xmlStr = replace
            Catch ex As Exception
            End Try

            ' Removing Special Characters
            Try
                ' Character 5 is not allowed in XML 1.0 and would make Load fail, so it is
                ' replaced with a space.
                xmlStr = xmlStr.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As New System.Xml.XmlDocument()
                Try
                    ' If the text cannot be parsed, it is handed to GetNewXMLFile and the document
                    ' is loaded from test_Db.XML instead. That file is deleted again at 291.
                    xmlDoc.Load(New StringReader(xmlStr))
                Catch ex As Exception
                    GetNewXMLFile(xmlStr)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim ra_period As String = ""
                Dim A_Period As New ArrayList
                Dim AValue As String = ""
                Dim AArray As New ArrayList

                Dim NBValue As String = ""
                Dim NBArray As New ArrayList
                Dim LBValue As String = ""
                Dim LBArray As New ArrayList
                Dim TBValue As String = ""
                Dim TBArray As New ArrayList
                Dim DBValue As String = ""
                Dim DBArray As New ArrayList
                Dim CBValue As String = ""
                Dim CBArray As New ArrayList
                Dim GroupName As String
                Dim PGroupName As String

                Dim element As System.Xml.XmlNodeList

                ' CalcPerc is reset here and then totals every net amount that converts to a
                ' decimal. That total becomes the divisor of the percentage formula at 300.
                CalcPerc = 0

                ' DSPPERIOD and DSPACCINFO are read as direct children of the root ENVELOPE. The
                ' n-th period is paired with the n-th net amount and the n-th closing amount
                ' purely by order.
                element = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each elementRow As System.Xml.XmlNode In element
                    Dim Environment_RAName As System.Xml.XmlNodeList = elementRow.SelectNodes("DSPPERIOD")
                    For Each RaRow As System.Xml.XmlNode In Environment_RAName
                        Try
                            ra_period = RaRow.InnerText
                            A_Period.Add(ra_period)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim Environment_AName As System.Xml.XmlNodeList = elementRow.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each oRow1 As System.Xml.XmlNode In Environment_AName
                        Try
                            AValue = oRow1.InnerText
                            AArray.Add(AValue)

                            ' AArray.Add runs before CDec, so a value that fails to convert
                            ' (empty or not a number) still keeps AArray aligned with
                            ' A_Period. The failure only skips the total and ArrayVal.
                            CalcPerc = CalcPerc + CDec(AValue)


                            ' Only non-empty amounts go into ArrayVal, whose count decides at 368
                            ' whether the sheet is kept.
                            If AValue = "" Then
                            Else
                                ArrayVal.Add(AValue)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    Dim Environment_CLName As System.Xml.XmlNodeList = elementRow.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each oRow2 As System.Xml.XmlNode In Environment_CLName
                        Try
                            NBValue = oRow2.InnerText
                            ' Each closing amount is added before the empty check and is never
                            ' converted, so NBArray stays aligned with A_Period.
                            NBArray.Add(NBValue)
                            If NBValue = "" Then
                            Else
                                ArrayVal.Add(NBValue)
                            End If

                        Catch ex As Exception

                        End Try
                    Next
                    GroupName = Nothing
                    PGroupName = Nothing

                    ' The number of rows comes from the count of periods. If an amount list is
                    ' shorter, the index throws, the error is caught and that cell stays blank.
                    For oRow = 0 To Environment_RAName.Count - 1
                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = A_Period(oRow)
                        Catch ex As Exception
                        End Try

                        Try
                            Dim SHG_Sale As String = AArray(oRow)
                            ' A minus sign marks a debit: "-1500.00" goes unsigned into cell 1,
                            ' which becomes the NettTrans_Debit column, and "2000.00" goes into
                            ' cell 2, which becomes NettTrans_Credit.
                            If SHG_Sale.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = SHG_Sale.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = SHG_Sale
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            Dim SHG_Exp As String = NBArray(oRow)
                            ' Closing amounts are split the same way into cells 5 and 6. These end
                            ' up as sheet columns E and F once column E is deleted at 315.
                            If SHG_Exp.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = SHG_Exp.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = SHG_Exp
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

            SheetName = Nothing
            GFName = "DB_ExtractMonthly"
            ' With no rows the method exits before any worksheet is created.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                Exit Sub
            End If
            ' The first argument of Worksheets.Add is Before, so the new sheet is placed ahead of
            ' the current one and becomes the active sheet.
            Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim sName As String = Selected_Item
            Try
                sName = REMOVEALPHANUMERIC(sName)
                ' Excel allows sheet names of at most 31 characters, so a longer name is cut to
                ' 25. A 40-character ledger name, for example, becomes its first 25 characters.
                If sName.Length > 31 Then
                    sName = sName.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sName
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sName
                End If
            Catch ex As Exception
                ' A rename that fails, for example on a duplicate name, retries with the current
                ' second appended, as in "Rent_42", after the name is cut to 28 characters so that
                ' it stays within Excel's 31. If that also fails, the outer handler ends the method.
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(sName, 1, 28) & "_" & Now.Second
            End Try

            SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name


            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 receives the grid's header texts, one per column.
            For oCol = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, oCol + 1) = DGV_ExtractMonthly.Columns.Item(oCol).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True ''make it bold
                ' Header text is left out of the copy because row 1 already holds it. The selected
                ' cells are taken as tab-separated Unicode text and pasted from A2 down to row
                ' RowCount + 1, so 12 grid rows fill rows 2 to 13.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                Dim str_repo As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                Clipboard.SetText(str_repo, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Any column wider than 80 after AutoFit is capped at 80 and set to wrap its text.
            For i = 0 To Globals.ThisAddIn.Application().ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
            Try
                ' Columns B through G are right-aligned, and the two amount pairs, B:C and F:G,
                ' get the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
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
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            EndProgressBar()

            Try
                ' The fallback XML file is removed here whether or not the parse at 86 needed it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' The formula divides credit minus debit for each row by the total net amount and
                ' multiplies by 100. CalcPerc is inserted as literal text, so with CalcPerc -200
                ' and a debit of 500 the result is (0-500)/-200*100 = 250. A CalcPerc of 0 gives
                ' #DIV/0!, which is cleared at 361.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Try
                    ' The formula is filled from D2 down to D13, a range fixed at twelve monthly
                    ' rows.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13"))
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application().ActiveSheet.Range("D2:D13").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application().ActiveSheet.Range("D2").Select()
                ' The formulas are replaced by their values, so the column delete at 315 and the
                ' row insert at 338 cannot shift their references.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application().ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application().ActiveSheet.Columns("E:E").Select()
                ' Deleting column E moves the closing-amount columns from F:G to E:F, which is
                ' where the opening balance is written at 343 and 346.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
                Globals.ThisAddIn.Application().ActiveSheet.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Percentages"

                Globals.ThisAddIn.Application().ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application().ActiveSheet.Range("B1").Select()
                ' B and C are relabelled to show that they hold the debit and credit parts of the
                ' net amount, matching the sign split made at 169.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application().ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application().ActiveSheet.Range("A1").Select()

            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try


            Try

                Globals.ThisAddIn.Application().Rows("2:2").Select()
                ' A blank row is inserted at row 2 for the opening balance, which pushes the
                ' monthly rows down by one.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application().ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' The opening balance follows the same sign rule as the closing amounts: "-800.00"
                ' goes into E2 as "800.00", and any other value goes into F2 unchanged.
                If OpBalance.Contains("-") Then
                    Globals.ThisAddIn.Application().ActiveSheet.Range("E2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance.Replace("-", "")
                Else
                    Globals.ThisAddIn.Application().ActiveSheet.Range("F2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance
                End If

                'Add on 24-12-20 for Auto Adjust All Columns
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                'End
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            Try ''Add on 23-3-21
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' This runs on the active sheet's cells and clears any cell whose whole content is
                ' #DIV/0!, which is what every percentage cell holds when CalcPerc is zero.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try


            Try
                ' The sheet is kept only when at least one non-empty amount was read or the
                ' opening balance is neither empty nor "0.00". For example, all amounts blank
                ' together with an opening balance of "0.00" deletes it.
                If ArrayVal.Count = 0 And (OpBalance = vbNullString Or OpBalance = "0.00") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim sheetToDelete As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(sheetToDelete).Delete()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                End If
            Catch ex As Exception
            End Try

            Try
                ' This runs after any deletion, so it sees the workbook as it is left once an
                ' empty sheet has been removed.
                CheckRecordsAvailableOrNot()
            Catch ex As Exception
            End Try

        Catch ex As Exception
            EndProgressBar()
        End Try
        EndProgressBar()
    End Sub

End Class
