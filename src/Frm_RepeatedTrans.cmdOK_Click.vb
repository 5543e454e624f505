' Handles the OK button of a form that builds a repeated-transactions report. It sends an XML
' export request through Response_TallyRequest, cleans the returned text, reads each account
' element into the DGV_Display grid, and copies that grid into a new worksheet of the active
' workbook. A date range is added to the request only when Rb_Custom is selected. After the sheet
' is filled, a Parent column is looked up from the sheet named by Deleted_ShtName1 and the rows
' are sorted. When Chk_Sparklines is checked, the sheet also gets per-row statistics, filters and
' column removals driven by the shared RT_ settings. Most steps sit in their own Try blocks that
' ignore failures, and Org_ShtName is how later steps find the result sheet again.
Imports System.Data.SqlClient
Imports System.Data
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.ComponentModel
Imports System.IO.Path
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Object
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Linq
Imports PRISAREX_GRD

Partial Public Class Frm_RepeatedTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Screen updating and alerts are switched off for the whole run so the many Select calls below
    ''' do not redraw the workbook or raise confirmation prompts. The final lines switch both back
    ''' on.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Only the date parts are compared, so two pickers on the same day with different times
        ' pass. On failure both application flags are restored before leaving, because nothing
        ' else has run yet.
        If (Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date) Then
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        StartProgressBar1()

        Dim ResponseXML As String = Nothing
        ' RequestXML is declared outside this method and is not passed to Response_TallyRequest,
        ' which takes no arguments. It is therefore set before that call, and it stays Nothing if
        ' neither radio button is checked.
        RequestXML = Nothing
        Try
            ' This option sends the export report with only the primary-name flag set, so no
            ' period is given and whatever range the server uses by default applies.
            If (Rb_TallyGateway.Checked = True) Then
                RequestXML = "<ENVELOPE>" &
                                      "<HEADER>" &
                                         "<VERSION>1</VERSION>" &
                                         "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                         "<TYPE>Data</TYPE>" &
                                         "<ID>TNetSA RepeatedValueVouchers</ID>" &
                                      "</HEADER>" &
                                      "<BODY>" &
                                       "<DESC>" &
                                         "<STATICVARIABLES>" &
                                           "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                         "</STATICVARIABLES>" &
                                         "<TDL>" &
                                           "<TDLMESSAGE>" &
                                             "<REPORT NAME=""TNetSA RepeatedValueVouchers"" ISMODIFY=""Yes"">" &
                                                "<ADD> " &
                                                  "SET:TNETSAShowPrimary :""Yes""" &
                                               "</ADD>" &
                                             "</REPORT>" &
                                           "</TDLMESSAGE>" &
                                         "</TDL>" &
                                       "</DESC>" &
                                      "</BODY>" &
                                   "</ENVELOPE>"
            ElseIf (Rb_Custom.Checked = True) Then
                ' Same envelope as the other option plus SVFROMDATE and SVTODATE. Each is built as
                ' day/month/year with no zero padding: day 5 and month 3 give "5/3/" followed by
                ' the four-digit year.
                RequestXML = "<ENVELOPE>" &
                                      "<HEADER>" &
                                         "<VERSION>1</VERSION>" &
                                         "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                         "<TYPE>Data</TYPE>" &
                                         "<ID>TNetSA RepeatedValueVouchers</ID>" &
                                      "</HEADER>" &
                                      "<BODY>" &
                                       "<DESC>" &
                                         "<STATICVARIABLES>" &
                                           "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                         "</STATICVARIABLES>" &
                                         "<TDL>" &
                                           "<TDLMESSAGE>" &
                                             "<REPORT NAME=""TNetSA RepeatedValueVouchers"" ISMODIFY=""Yes"">" &
                                                "<ADD> " &
                                                  "SET:TNETSAShowPrimary :""Yes""" &
                                               "</ADD>" &
                                               "<ADD> " &
                                                       "SET: SVFROMDATE :" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "" &
                                               "</ADD>" &
                                               "<ADD> " &
                                                       "SET: SVTODATE :" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "" &
                                               "</ADD>" &
                                             "</REPORT>" &
                                           "</TDLMESSAGE>" &
                                         "</TDL>" &
                                       "</DESC>" &
                                      "</BODY>" &
                                   "</ENVELOPE>"
            End If
            Try
                ' The request text is kept in gReSecFld, and later copied to ALgReSecFld for the
                ' activity log entry.
                gReSecFld = RequestXML
            Catch ex As Exception
            End Try
            ResponseXML = Nothing
            ResponseXML = Response_TallyRequest()

            Try
                ' Strips every question mark from the response. If the response is Nothing,
                ' Replace throws and the empty catch lets the Nothing through to the check below.
                ResponseXML = ResponseXML.Replace("?", "")
            Catch ex As Exception
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Try
                ' A Nothing response is treated as the server not being reachable. The user is
                ' told, the form closes and no sheet is created.
                If ResponseXML = Nothing Then
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any failure while building or sending the request ends the same way as an empty
            ' response.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        ' The first progress bar covers only the request. A second one is started after the text
        ' clean-up and runs through grid filling and sheet building.
        EndProgressBar()

        Try
            Dim OutdatedString As String
            OutdatedString = ResponseXML
            ' The next two replacements first remove every closing TNETSAACCNAME tag and then put
            ' one directly after each closing TNETSATBPREVYRBAL tag. This makes each account
            ' element end right after its balance block. For example,
            ' "<TNETSAACCNAME>…</TNETSATBPREVYRBAL><X/></TNETSAACCNAME>" becomes
            ' "<TNETSAACCNAME>…</TNETSATBPREVYRBAL></TNETSAACCNAME><X/>", so anything after the
            ' balance block becomes a sibling instead of a child.
            Dim pattern As String = "</TNETSAACCNAME>"
            Dim reg As Regex
            reg = New Regex(pattern, RegexOptions.Compiled)
            Dim updatedString As String = reg.Replace(OutdatedString, "")
            ResponseXML = updatedString
        Catch ex As Exception
        End Try

        Try
            Dim OutdatedString_AccName, displayname, pattern_AccName As String
            OutdatedString_AccName = ResponseXML
            pattern_AccName = "</TNETSATBPREVYRBAL>"
            Dim reg_AccName As Regex
            reg_AccName = New Regex(pattern_AccName, RegexOptions.Compiled)
            displayname = reg_AccName.Replace(OutdatedString_AccName, "</TNETSATBPREVYRBAL></TNETSAACCNAME>")
            ResponseXML = displayname
        Catch ex As Exception
        End Try

        ' Regex.Replace throws on a Nothing input, and the swallowed exceptions above leave
        ' ResponseXML unchanged. This guard stops the parse from running on nothing.
        If ResponseXML = Nothing Then
            EndProgressBar()
            Exit Sub
        End If

        Try
            Dim patternModifier As String
            Dim regexp As Regex
            Dim updatedXML As String
            ' Removes the CR/LF character references, in either order or alone, and every &quot;
            ' entity from the raw text. The two-character pair is listed first so it is removed as
            ' one match.
            patternModifier = "&#13;&#10;|&#10;|&#13;|&quot;"
            regexp = New Regex(patternModifier, RegexOptions.Compiled)
            updatedXML = regexp.Replace(ResponseXML, "")
            ResponseXML = updatedXML
        Catch ex As Exception
        End Try
        Try
            ' Character 5 is a control character that XML 1.0 does not allow, and XmlDocument.Load
            ' rejects text containing it. It is turned into a space before parsing.
            ResponseXML = ResponseXML.Replace(ChrW(5), " ")
        Catch ex As Exception

        End Try
        STartProgressBar()

        Dim doc As XmlDocument
        Try
            doc = New XmlDocument()
            Try
                ' Parsing from memory is tried first. If it throws, the text is handed to
                ' GetNewXMLFile and test_Db.XML is loaded from under pfFolderPath instead; that
                ' file is deleted once the sheet has been built.
                doc.Load(New StringReader(ResponseXML))

            Catch ex As Exception
                GetNewXMLFile(ResponseXML)
                doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            ' The absolute path "/ENVELOPE" matches only the root element, so the outer loop runs
            ' at most once. Only TNETSAACCNAME elements that are direct children of the root are
            ' read.
            Dim r_nodeList As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
            ' These are declared outside the loop and cleared for each account node, so a field
            ' whose node is missing stays empty. Missing nodes raise exceptions that are swallowed.
            Dim accountname, parentnode, Openingbal, Currentbal As String
            accountname = ""
            parentnode = ""
            Openingbal = ""
            Currentbal = ""
            For Each ls_node As XmlNode In r_nodeList
                Dim i As Integer = 0
                Dim f_type As XmlNodeList = ls_node.SelectNodes("TNETSAACCNAME")
                For Each lr_node As XmlNode In f_type
                    ' Clearing all four values per account stops a value from the previous account
                    ' from leaking into this row when a child node is missing.
                    accountname = "" : parentnode = "" : Openingbal = "" : Currentbal = ""
                    Try

                        accountname = lr_node.SelectSingleNode("TNETSADISPNAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        parentnode = lr_node.SelectSingleNode("TNETSAPRIMARYNAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try

                        ' The value is read through a fixed nested path. If any element on the
                        ' path is absent, SelectSingleNode returns Nothing, InnerText throws, and
                        ' the cell is left empty.
                        Openingbal = lr_node.SelectSingleNode("TNETSATBPREVYRBAL/TNETSATBPREVYRCLBAL/TNETSATBPREVYRCLDRBAL/TNETSARVTAMOUNT").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        Currentbal = lr_node.SelectSingleNode("TNETSATBPREVYRBAL/TNETSATBPREVYRCLBAL/TNETSATBPREVYRCLCRBAL").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        ' Rows.Add appends a row, and RowCount - 1 addresses it. Columns 0 to 3
                        ' receive name, primary name, and the two balance values in that order,
                        ' which the later column-letter steps rely on.
                        DGV_Display.Rows.Add()
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = accountname
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = parentnode
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Openingbal
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Currentbal

                    Catch ex As Exception

                    End Try
                    i += 1
                Next
            Next
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
        ' GFName is the base passed to ListOfSheetNames when naming the new sheet.
        GFName = "RepeatTransactions"
        Try
            GetCompanyName()
        Catch ex As Exception

        End Try
        ' These AL fields describe the run for the activity log. TCAAT_AddTo_Table(1) is called
        ' only after all of them are set, including the workbook and sheet names read just above.
        ALgReActualFuncName = "RepeatTransactions"
        ALgReFirstFld = gReFirstFld
        ALgReSecFld = gReSecFld
        Try
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
        Catch ex As Exception
        End Try
        Try
            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Catch ex As Exception
        End Try
        Try
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        Catch ex As Exception
        End Try
        ALgReintFld = "Repeated Transactions"
        TCAAT_AddTo_Table(1)

        If (DGV_Display.RowCount = 0) Then
            ' Both branches insert a sheet after the active one (the second positional argument of
            ' Worksheets.Add is After) and name it "Vch_" plus the result of ListOfSheetNames.
            ' Org_ShtName keeps that name because later steps activate other sheets and must come
            ' back to this one. With no grid rows, the sheet stays blank and the row-2 check
            ' further down writes "No Records Found".
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName As String = GFName
            Try
                Dim intValue As String = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & intValue
            Catch ex As Exception
            End Try
            Org_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Else
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName As String = GFName
            Try
                Dim intValue As String = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & intValue
            Catch ex As Exception
            End Try
            Org_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try

            'adding headers in the excel sheet

            Dim columnsValue As Integer
            ' Header texts go into row 1, one per grid column, so the data pasted below starts at
            ' row 2.
            For columnsValue = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnsValue + 1) = DGV_Display.Columns(columnsValue).HeaderText.ToString
            Next
            'copy data grid values and pasted into Microsoft Excel sheet
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", missing).EntireRow.Font.Bold = True
                ' The grid is copied as tab-separated Unicode text without headers and pasted in
                ' one operation. The target starts at A2 and ends at the column from
                ' ConvertToLetter(ColumnCount) and row RowCount + 1; for example, 10 grid rows end
                ' on row 11. This goes through the system clipboard, so any clipboard content the
                ' user had is replaced and then cleared.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim result As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1 & "", missing).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column that autofit made wider than 80 is capped at 80 and set to wrap, so
            ' long account names grow in height instead of width.
            For width As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, width + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, width + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, width + 1).select()
            Next
            Try
                ' Name columns A and B are left-aligned and the two balance columns C and D
                ' right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
        End If
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try
        FreezeHeaderRow()
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        EndProgressBar()
        Try
            ' Removes the fallback file that may have been loaded above, so a later run starts
            ' without a stale copy.
            If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try

        Try
            ' Removes every "-" character anywhere in the text of columns C and D (LookAt is
            ' xlPart), so balance values there lose their minus signs.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()

            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Turns on the filter at A1. The AutoFilter.Sort calls further down act on this
            ' filter, and if it is absent they throw into their swallowed catches.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
        Try
            Call HormoniseColName()
            Call HormoniseWorksheetName()
        Catch ex As Exception

        End Try
        Try
            ' VB's And does not short-circuit, so all five row-2 cells are read. When all are
            ' empty, the whole grid (A1:XFD1048576 is every cell of a worksheet) is cleared and
            ' only the message remains.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                   Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            End If
        Catch ex As Exception
        End Try

        Try
            ' After ListOfLedgers runs, the result sheet is selected again by its saved name so
            ' the following Range and Selection calls act on it.
            Call ListOfLedgers()
            Globals.ThisAddIn.Application.Sheets(Org_ShtName).Select()
            ' UsedRange.Rows.Count is used as the last data row because the data starts in row 1.
            ' For example, a header plus 10 accounts gives 11 and the range B2:B11.
            Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Inserting at B moves the existing columns one place right, so the balances now sit
            ' in D and E.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' Exact-match lookup (last argument 0) of column A against columns 1 and 2 of the
            ' sheet named by Deleted_ShtName1, rows 2 to LedgersCnt. A name not found there gives
            ' #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C2,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & lastRow & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & lastRow & "").Select()
            ' The formulas are replaced by their values. This lets the lookup sheet be deleted at
            ' the end without the Parent cells turning into reference errors.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=
                False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select()

            ' The first sort orders the filtered range A1:E by column E, highest first, treating
            ' row 1 as a header.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastRow & ""), SortOn:=
                 Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:E" & lastRow & ""))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ' The sort fields are replaced with a single ascending key on column A and applied
            ' again, so the final row order follows column A.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2"), SortOn:=
                 Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception

        End Try
        Try
            If Chk_Sparklines.Checked = True Then
                Call STartProgressBar()
                ' The workbook path and the sheet name with a trailing "$" are put into the shared
                ' variables s and tabname before SparkLine4RepeatedTrans runs.
                Dim TFT As New Frm_TransposeSpecial
                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                tabname = Org_ShtName & "$"

                Try
                    ' The chart style is copied from RT_Sparkline2Display onto the form's radio
                    ' buttons. A value other than the three listed leaves all three buttons as
                    ' this code found them.
                    If RT_Sparkline2Display = "Sparklines" Then
                        TFT.rb_Lines.Checked = True
                    ElseIf RT_Sparkline2Display = "Columns" Then
                        TFT.rb_Column.Checked = True
                    ElseIf RT_Sparkline2Display = "WinLoss" Then
                        TFT.rb_winLoss.Checked = True
                    End If
                Catch ex As Exception

                End Try
                TFT.SparkLine4RepeatedTrans()
                Try
                    ' Cutting column A and inserting it at C places it just before the old column
                    ' C, which swaps the first two columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Cut()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)

                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").ColumnWidth = 20
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                ' LrowCount is taken before any columns are inserted. Inserting columns does not
                ' change the row count, so it still marks the last row to fill.
                Dim LrowCount As Integer = 0
                Try
                    LrowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.Columns("B:B").Select()
                    ' Each Insert on the B:B selection pushes the contents right by one column.
                    ' Six inserts leave B through G empty for the six statistic headers, and the
                    ' old column B ends up in H.
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Sum"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Average"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Minimum"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Maximum"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "MVF"

                    Globals.ThisAddIn.Application.Range("B2").Select()
                    ' Each formula covers its own row from column J to the last worksheet column.
                    ' From B (column 2), offsets 8 and 16382 reach columns 10 and 16384, and from
                    ' C (column 3), offsets 7 and 16381 reach the same two columns. COUNT counts
                    ' numeric cells only, and AVERAGE of a row with no numbers gives #DIV/0!.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=COUNT(RC[8]:RC[16382])"
                    Globals.ThisAddIn.Application.Range("C2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=SUM(RC[7]:RC[16381])"
                    Globals.ThisAddIn.Application.Range("D2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=AVERAGE(RC[6]:RC[16380])"
                    Globals.ThisAddIn.Application.Range("E2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(RC[5]:RC[16379])"
                    Globals.ThisAddIn.Application.Range("F2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MAX(RC[4]:RC[16378])"
                    Globals.ThisAddIn.Application.Range("G2").Select()

                    ' MVF is (Maximum - Minimum) / Minimum. For example, a minimum of 100 and a
                    ' maximum of 150 give 0.5, and a minimum of 0 gives #DIV/0!.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"
                    Globals.ThisAddIn.Application.Range("B2:G2").Select()
                    Try
                        ' The row-2 formulas are filled down to LrowCount and then pasted back as
                        ' values, so later filtering, copying to another sheet and column deletion
                        ' keep the numbers.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & LrowCount & ""))
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.Range("B2:G" & LrowCount & "").Select()
                    Try
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.Range("B2").Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=
                            False, Transpose:=False)
                        Globals.ThisAddIn.Application.Application.CutCopyMode = False
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Columns("B:B").Select()
                        ' Count is shown as a whole number and the other five statistics with two
                        ' decimals.
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                        Globals.ThisAddIn.Application.Columns("C:G").Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select()
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 20
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.Constants.xlRight
                        .VerticalAlignment = Excel.Constants.xlBottom
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Excel.Constants.xlContext
                        .MergeCells = False
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.Constants.xlCenter
                        .VerticalAlignment = Excel.Constants.xlBottom
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Excel.Constants.xlContext
                        .MergeCells = False
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    ' Filter field 2 is the Count column and field 7 is the MVF column. The count
                    ' filter applies whenever RT_CountValidationStatus is "CountOccurrence". The
                    ' MVF filter is added only when RT_VarianceValidationStatus is also
                    ' "Variances", and the two conditions then combine.
                    If RT_CountValidationStatus = "CountOccurrence" And RT_VarianceValidationStatus = "Variances" Then
                        Dim Address As String
                        ' The used-range address splits on ":" into two ends. The second end, with
                        ' its "$" signs removed, goes through REMOVEALPHA, and the result becomes
                        ' the column part of the filter range, with LrowCount as its last row.
                        Address = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address()
                        Dim Parts() As String = Address.Split(":")
                        Dim LastColumnName As String
                        LastColumnName = Parts(1).ToString
                        LastColumnName = LastColumnName.Replace("$", "")

                        LastColumnName = REMOVEALPHA(LastColumnName)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastColumnName & "$" & LrowCount & "").AutoFilter(Field:=2, Criteria1:=">" & RT_CountValidationNo & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastColumnName & "$" & LrowCount & "").AutoFilter(Field:=7, Criteria1:=">" & RT_VarianceValidationNo & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)

                    ElseIf RT_CountValidationStatus = "CountOccurrence" Then
                        Dim Address As String
                        Address = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address()
                        Dim Parts() As String = Address.Split(":")
                        Dim LastColumnName As String
                        LastColumnName = Parts(1).ToString
                        LastColumnName = LastColumnName.Replace("$", "")

                        LastColumnName = REMOVEALPHA(LastColumnName)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastColumnName & "$" & LrowCount & "").AutoFilter(Field:=2, Criteria1:=">" & RT_CountValidationNo & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    End If

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Only the rows the filter left visible are copied. They are pasted into a new
                    ' sheet added after this one, the original sheet is deleted (alerts off, so no
                    ' prompt), and the new sheet takes the original name. The filtered result
                    ' therefore replaces the sheet under the same name.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()

                    Dim WorkSheetName As String
                    WorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim RT_EC_Name As String
                    RT_EC_Name = WorkSheetName.Replace("$", "")
                    RT_EC_Name = RT_EC_Name & "_EC"

                    ' The "_EC" name goes through ListOfSheetNames so the temporary sheet gets a
                    ' name produced the same way as the result sheet's.
                    RT_EC_Name = ListOfSheetNames(RT_EC_Name)

                    Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = RT_EC_Name
                    Globals.ThisAddIn.Application.CutCopyMode = 0

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(WorkSheetName).Delete()
                    Globals.ThisAddIn.Application.Sheets(RT_EC_Name).Activate()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName

                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Optional statistic columns are deleted from right to left, G down to B. Each
                    ' deletion then leaves the letters of the columns still to be checked
                    ' unchanged; deleting B first would move MVF from G to F.
                    If RT_SelectedOptionsList.Contains("NoMVF") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                    End If
                    If RT_SelectedOptionsList.Contains("NoMaximum") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
                    End If

                    If RT_SelectedOptionsList.Contains("NoMinimum") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                    End If
                    If RT_SelectedOptionsList.Contains("NoAverage") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete()
                    End If
                    If RT_SelectedOptionsList.Contains("NoSum") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If RT_SelectedOptionsList.Contains("NoCount") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                Catch ex As Exception

                End Try
            End If
            EndProgressBar()
        Catch ex As Exception
        End Try

        Try
            ' The lookup sheet is removed only now, after the Parent column was turned into plain
            ' values. A failure here, such as the sheet not existing, is ignored.
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1).Delete()
        Catch ex As Exception
        End Try
        EndProgressBar()
        ' The form closes before the application flags are restored, so the restore runs only
        ' after all sheet work has finished.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


End Class
