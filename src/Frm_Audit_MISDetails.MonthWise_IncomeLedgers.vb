' Builds a month-by-month worksheet for one ledger from a Tally "Ledger Monthly Summary" export.
' MonthWise_IncomeLedgers asks for the financial year from 1 April of gReMinVal to 31 March of
' gReMaxVal and cleans the XML response. It parses periods, net amounts and closing amounts into
' DGV_ExtractMonthly, then pastes the grid into a new Excel sheet. It then adds a percentage
' column and an opening-balance row. The sheet is deleted when it has no amounts and no opening
' balance. The method runs on the class fields Selected_Item, OpBalance and CalcPerc and on the
' shared state in GlobalVariable1.
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports WINCER_PF
Imports WINCER_Tab.CustomTabControl
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.OleDb
Imports System.Linq
Imports Microsoft.Office.Interop
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub MonthWise_IncomeLedgers()
        ' Screen updating and alerts go off first so the later sheet rename, column delete and
        ' sheet delete run without redraws or confirmation prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False 'screen turning off
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim Arraylist_Debits As New System.Collections.ArrayList
        ' ''CLEAR JUNK------------------------------------
        DGV_ExtractMonthly.Rows.Clear()
        ' The grid is unbound because rows are added one by one below, and a DataGridView with a
        ' DataSource rejects Rows.Add.
        DGV_ExtractMonthly.DataSource = Nothing


        Try
            GlobalVariable1.STartProgressBar()
            Dim XMLResponse As String = Nothing

            ' Resetting RequestXML means that, when neither radio button is checked, it stays
            ' Nothing instead of holding an earlier request.
            GlobalVariable1.RequestXML = Nothing

            Dim ShowNett As String = "YES"
            Dim ShowTrans As String = "YES"

            Try
                If (Rb_TallyGateway.Checked = True) Then
                    ' The ledger name is escaped, so names containing &, < or quotes still form
                    ' valid XML. The dates are sent with literal quote characters inside the
                    ' elements.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" + ShowNett + "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "01/04/" + GlobalVariable1.gReMinVal + Chr(34) + "</SVFROMDATE><SVTODATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "31/03/" + GlobalVariable1.gReMaxVal + Chr(34) + "</SVTODATE><LEDGERNAME>" + System.Security.SecurityElement.Escape(Selected_Item) + "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf (Rb_Custom.Checked = True) Then
                    ' Builds the same request text as the gateway branch.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" + ShowNett + "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "01/04/" + GlobalVariable1.gReMinVal + Chr(34) + "</SVFROMDATE><SVTODATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "31/03/" + GlobalVariable1.gReMaxVal + Chr(34) + "</SVTODATE><LEDGERNAME>" + System.Security.SecurityElement.Escape(Selected_Item) + "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

                End If
                XMLResponse = Nothing

                XMLResponse = GlobalVariable1.Response_TallyRequest
                Try
                    ' Removes every "?" from the response, including any inside ledger names or
                    ' amounts. A Nothing response throws here, the error is swallowed, and the
                    ' check below ends the method.
                    XMLResponse = XMLResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, comparing a String to Nothing with = is also true for "", so an
            ' empty response exits here too.
            If XMLResponse = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            'NEW FILTER----------------------------        
            'NEW FILTER----------------------------        
            Try
                ' This strips encoded line breaks and &quot; entities, so month names and amounts
                ' arrive as single-line text without quotes.
                Dim filterRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim filteredXml As String = filterRegex.Replace(XMLResponse, "")
                XMLResponse = filteredXml
            Catch ex As Exception

            End Try
            'NEW FILTER----------------------------        
            Try
                ' Control character 5 is not allowed in XML 1.0, so it is turned into a space
                ' before loading.
                XMLResponse = XMLResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            'NEW FILTER----------------------------        

            Try

                Dim DBInfo As New System.Xml.XmlDocument()
                ' With no resolver, the document cannot pull in external DTDs or entities while
                ' loading.
                DBInfo.XmlResolver = Nothing
                Try
                    DBInfo.Load(New StringReader(XMLResponse))
                Catch ex As Exception
                    ' When the text will not parse, the response is handed to GetNewXMLFile and
                    ' test_Db.XML is loaded instead. That file is deleted near the end of the
                    ' method, and a failure here reaches the outer handler.
                    GetNewXMLFile(XMLResponse)
                    DBInfo.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim Dspperiod As String = ""
                Dim Dsp_Month As New ArrayList
                Dim DspclamtA As String = ""
                Dim Dsp_Monthamt As New ArrayList

                Dim DSPDRAMTA As String = ""
                Dim DSP_Month_debitamt As New ArrayList

                ' CalcPerc is a class field, so it is reset here; otherwise totals from an earlier
                ' ledger would carry into this one.
                CalcPerc = 0
                ' An absolute path selects only the root element, so this loop runs once, or not
                ' at all when the root is not ENVELOPE. In that case the grid stays empty and the
                ' RowCount check below ends the method.
                Dim node As Xml.XmlNodeList = DBInfo.DocumentElement.SelectNodes("/ENVELOPE")
                For Each stkitems As Xml.XmlNode In node
                    Dim BatchNode As Xml.XmlNodeList = stkitems.SelectNodes("DSPPERIOD")
                    For Each BatchItems As Xml.XmlNode In BatchNode
                        Try
                            Dspperiod = BatchItems.InnerText
                            Dsp_Month.Add(Dspperiod)
                        Catch ex As Exception

                        End Try
                        '---------------------------------
                    Next
                    ' Net amounts are read in document order. Each is later paired with the period
                    ' at the same position, so the nth DSPNETTAMTA belongs to the nth DSPPERIOD.
                    Dim clamt As Xml.XmlNodeList = stkitems.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each clamtitems As Xml.XmlNode In clamt
                        Try
                            DspclamtA = clamtitems.InnerText
                            Dsp_Monthamt.Add(DspclamtA)
                            ' CDec keeps the decimals, so "-1200.5" adds -1200.5. Text it cannot
                            ' convert, including "", throws before the Add to Arraylist_Debits.
                            ' Dsp_Monthamt has already taken the value, so the grid still shows it.
                            CalcPerc = CalcPerc + CDec(DspclamtA)
                            If DspclamtA = "" Then
                            Else
                                Arraylist_Debits.Add(DspclamtA)
                            End If

                        Catch ex As Exception

                        End Try
                        '---------------------------------
                    Next
                    ' Despite the variable names, this list holds the DSPCLAMTA closing amounts.
                    ' Non-empty ones are also added to Arraylist_Debits, whose count decides later
                    ' whether the sheet is kept.
                    Dim dramt As Xml.XmlNodeList = stkitems.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each dramtitems As Xml.XmlNode In dramt
                        Try
                            DSPDRAMTA = dramtitems.InnerText
                            DSP_Month_debitamt.Add(DSPDRAMTA)
                            If DSPDRAMTA = "" Then


                            Else
                                Arraylist_Debits.Add(DSPDRAMTA)

                            End If

                        Catch ex As Exception

                        End Try
                        '---------------------------------
                    Next
                    '---------------------------------
                    Dim Dspclamt As String = Nothing
                    Dim Dspdramt As String = Nothing
                    ' One row is created per period, and both amount lists are read by the same
                    ' index y. If a list is shorter, the out-of-range read is caught and those
                    ' cells stay blank.
                    For y As Integer = 0 To BatchNode.Count - 1
                        DGV_ExtractMonthly.Rows.Add()

                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = Dsp_Month(y)
                        Catch ex As Exception

                        End Try

                        Try
                            Dspclamt = Dsp_Monthamt(y)
                            ' The sign picks the column: "-1200.50" goes to column 1 as "1200.50",
                            ' while "800" goes to column 2. Replace removes every hyphen in the
                            ' text, not just the leading one.
                            If Dspclamt.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = Dspclamt.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = Dspclamt
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            Dspdramt = DSP_Month_debitamt(y)
                            ' Closing amounts follow the same rule with columns 5 and 6. An empty
                            ' amount lands in column 6 as "".
                            If Dspdramt.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = Dspdramt.Replace("-", "")
                            Else

                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = Dspdramt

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

            Dim sortType As String = Nothing
            GlobalVariable1.GFName = "DB_ExtractMonthly"

            ' Nothing was parsed, so no sheet is created.
            If DGV_ExtractMonthly.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Dim ws23 As Object
            ' Worksheets.Add makes the new sheet active, so every later ActiveSheet call targets
            ' it.
            ws23 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName1 As String = Selected_Item
            Dim X2 As Integer
            Try
                SheetName1 = GlobalVariable1.REMOVEALPHANUMERIC(SheetName1)
                ' Names longer than 31 characters are cut to 25; shorter names are used as they
                ' are.
                If SheetName1.Length > 31 Then
                    SheetName1 = SheetName1.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName1
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName1
                End If

            Catch ex As Exception
                ' A rejected name, such as a duplicate or an illegal character, gets "_" and the
                ' current second appended, e.g. "Sales_42". The name is cut to 28 characters
                ' first, so the result stays within Excel's 31.
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(SheetName1, 1, 28) & "_" & Now.Second
            End Try

            sortType = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 takes the grid's header texts, and the pasted data starts in row 2.
            For X2 = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, X2 + 1) = DGV_ExtractMonthly.Columns(X2).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            xlSheet.Range("A1", misValue).EntireRow.Font.Bold = True
            ' Headers are left out of the clipboard copy because row 1 already holds them. The
            ' grid's tab-separated Unicode text is put on the clipboard so Excel splits it into
            ' cells.
            DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_ExtractMonthly.SelectAll()
            Dim DataObj1 As DataObject
            DataObj1 = DGV_ExtractMonthly.GetClipboardContent()
            Clipboard.SetText(TryCast(DataObj1.GetData(DataFormats.UnicodeText), String), TextDataFormat.UnicodeText)
            ' Addition binds tighter than &, so 12 grid rows give a range ending in row 13, with
            ' the column from ConvertToLetter(ColumnCount).
            xlSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
            xlSheet.Paste()

            Clipboard.Clear()
            ws23 = Nothing
            releaseObject1(xlSheet)

            ' Applies the tab colour, fits the columns and sets the default alignments before the
            ' header row is restyled.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before FreezePanes keeps the header row fixed when scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Dim x As Object
            ' Any column wider than 80 after autofit is capped at 80 and set to wrap text.
            For x = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1).entirecolumn.select
                If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1).select
            Next
            Try
                ' Amount columns B to G are right-aligned. B:C and F:G, which hold the signed
                ' amounts, get the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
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
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()

            Try
                ' Removes the fallback file written when the response failed to parse.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' Computes (C − B) / CalcPerc × 100. For example, B = 200, C empty and CalcPerc =
                ' −1000 gives (0 − 200) / −1000 × 100 = 20. CalcPerc is joined in as text, so its
                ' sign appears in the formula.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()

                Try
                    ' D2:D13 covers twelve rows, one per month of an April-to-March year. Any
                    ' autofill error is ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13"))
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' Pasting values over the formulas keeps the percentages fixed when columns are
                ' deleted or rows inserted later.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Deleting column E shifts the closing-amount columns F and G left to E and F.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Percentages"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' Renames the headers of the two net-amount columns that were filled by sign.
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
                'Include Opening Balance
                Globals.ThisAddIn.Application.Rows("2:2").Select()
                ' A new row 2 is inserted for the opening balance, pushing the monthly rows down
                ' by one.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Follows the sign rule used for closing amounts: a negative OpBalance goes
                ' unsigned into E, otherwise into F, which are the former columns F and G.
                If OpBalance.Contains("-") Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance.Replace("-", "")
                Else

                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells.Select()

                ' A CalcPerc of zero makes every percentage #DIV/0!. Whole-cell matches are
                ' cleared so those cells end up blank.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try
            Try
                ' OpBalance = Nothing is also true for "". The sheet is dropped only when no
                ' non-empty amount was read and the opening balance is empty or "0.00".
                If Arraylist_Debits.Count = 0 And (OpBalance = Nothing Or OpBalance = "0.00") Then
                    'no need the sheet
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Dim SheetName2 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(SheetName2).Delete

                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                End If
            Catch ex As Exception

            End Try

            Try
                ' Runs after the sheet is either kept or deleted; any error it raises is ignored.
                CheckRecordsAvailableOrNot()

            Catch ex As Exception

            End Try
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()

        End Try
        ' Runs on the normal path and after the outer handler, so the progress bar is ended here
        ' even when it was ended earlier.
        GlobalVariable1.EndProgressBar()


    End Sub

End Class
