' Fetches one ledger's daily breakup from Tally as XML for the selected year range, shows it in
' the DGV_DailyBreakUp grid, and then copies that grid onto a new, formatted Excel worksheet. The
' steps run in a fixed order: build the request, call Response_TallyRequest, clean the response
' text, parse it into parallel lists, fill the grid row by row, then add and rename a sheet, paste
' through the clipboard and format it. The shared RequestXML is set before Response_TallyRequest
' is called, because that call takes no arguments. An empty result ends the method early, either
' before any sheet exists or by deleting the finished sheet.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_Audit_MISDetails
    Inherits Form

#Region "List of Ledgers And Details Only For Daily Breakup"
    ''' <summary>
    ''' Needs Selected_Item, gReMinVal and gReMaxVal to be set and an active workbook to be open in
    ''' the host Excel application.
    ''' </summary>
    Private Sub ListOfLedgersDetails4DailyBreakup()
        ' Screen redraw and prompts are switched off so that adding, clearing and deleting sheets
        ' later runs without flicker or confirmation dialogs.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Collects every non-empty net and closing amount. Its count at the end decides whether
        ' the new sheet is kept or deleted.
        Dim AllTTLanguageNames As New ArrayList
        ' The grid starts empty, so RowCount - 1 below always points at the row that was just
        ' appended.
        DGV_DailyBreakUp.Rows.Clear()
        DGV_DailyBreakUp.DataSource = Nothing

        Try
            STartProgressBar()
            Dim ResponseXML As String = Nothing
            RequestXML = Nothing
            Try
                If Rb_TallyGateway.Checked Then
                    ' The range runs from 1 April of gReMinVal to 31 March of gReMaxVal. For
                    ' example, 2022 and 2023 give "01/04/2022" to "31/03/2023", each date wrapped
                    ' in literal quotes through Chr(34). Escape turns characters such as & and <
                    ' in the ledger name into entities, so the request stays well-formed XML.
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWNETT>Yes</DSPSHOWNETT><DSPSHOWTRANS>Yes</DSPSHOWTRANS><DSPSHOWPERC>No</DSPSHOWPERC><SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    ' If neither option is checked, RequestXML stays Nothing when
                    ' Response_TallyRequest runs.
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWNETT>Yes</DSPSHOWNETT><DSPSHOWTRANS>Yes</DSPSHOWTRANS><DSPSHOWPERC>No</DSPSHOWPERC><SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If

                ResponseXML = Nothing
                ResponseXML = Response_TallyRequest()
                Try
                    ' Every question mark in the whole response is removed, including any inside
                    ' text values. A Nothing response throws here, the error is swallowed, and the
                    ' Nothing check below then catches it.
                    ResponseXML = ResponseXML.Replace("?", "")
                Catch ex1 As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex1 As Exception

                End Try

            Catch ex As Exception
                ' Only failures while building the request or fetching the response reach this
                ' point. Screen updating is turned back on before the message appears because the
                ' method exits at once.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB, comparing a String with = Nothing is also true for "", so an empty response
            ' exits here as well, before any sheet is added.
            If ResponseXML = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = ResponseXML
                ' Encoded line breaks and &quot; entities are deleted rather than decoded, so the
                ' dates and amounts read from the XML carry neither.
                Dim regex = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                ' All matches are removed in a single pass over the text.
                Dim result = regex.Replace(input, "")
                ResponseXML = result

            Catch ex As Exception

            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so loading would fail
                ' if it were left in.
                ResponseXML = ResponseXML.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim ResponseXMLDocument As New Xml.XmlDocument
                Try
                    ResponseXMLDocument.Load(New IO.StringReader(ResponseXML))
                Catch ex As Exception
                    ' If parsing the string fails, test_Db.XML in the T_CAAT folder is loaded
                    ' instead. That file is deleted near the end of every run that gets that far.
                    GetNewXMLFile(ResponseXML)
                    ResponseXMLDocument.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim DspDate As String = ""
                Dim AllDspDate As New ArrayList
                Dim DspNetAmount As String = ""
                Dim AllDspNetAmount As New ArrayList
                Dim DspClAmount As String = ""
                Dim AllDspClAmount As New ArrayList
                Dim DspPerc As String = ""
                Dim AllDspPerc As New ArrayList
                Dim DspOpAmount As String = ""
                Dim AllDspOpAmount As New ArrayList
                ' The absolute path matches only a root element named ENVELOPE, so the outer loop
                ' runs once or not at all.
                Dim ResponseEnvelope As Xml.XmlNodeList = ResponseXMLDocument.DocumentElement.SelectNodes("/ENVELOPE")
                For Each singledateNode As Xml.XmlNode In ResponseEnvelope
                    ' DSPPERIOD nodes and the two amount lists are gathered separately and matched
                    ' to each other only by position.
                    Dim DspDateNodeList As Xml.XmlNodeList = singledateNode.SelectNodes("DSPPERIOD")
                    For Each singledateNameNode As Xml.XmlNode In DspDateNodeList
                        Try
                            DspDate = singledateNameNode.InnerText
                            AllDspDate.Add(DspDate)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DspNetAmountNodeList As Xml.XmlNodeList = singledateNode.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each singleNameNode As Xml.XmlNode In DspNetAmountNodeList
                        Try
                            DspNetAmount = singleNameNode.InnerText
                            AllDspNetAmount.Add(DspNetAmount)
                            If DspNetAmount = "" Then
                            Else
                                AllTTLanguageNames.Add(DspNetAmount)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DspClAmountNodeList As Xml.XmlNodeList = singledateNode.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each singleAliasNode As Xml.XmlNode In DspClAmountNodeList
                        Try
                            DspClAmount = singleAliasNode.InnerText
                            AllDspClAmount.Add(DspClAmount)
                            If DspClAmount = "" Then
                            Else
                                AllTTLanguageNames.Add(DspClAmount)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DateName As String = Nothing
                    Dim NetTransAmount As String = Nothing

                    For I As Integer = 0 To DspDateNodeList.Count - 1
                        DGV_DailyBreakUp.Rows.Add()

                        Try
                            DGV_DailyBreakUp.Rows.Item(DGV_DailyBreakUp.RowCount - 1).Cells(0).Value() = AllDspDate(I)
                        Catch ex As Exception

                        End Try

                        Try
                            Dim Amt As String = AllDspNetAmount(I)
                            ' The sign chooses the column. "-1500.00" goes to column 1 as
                            ' "1500.00", which is later headed NettTrans_Debit. "2300.00" goes to
                            ' column 2, later headed NettTrans_Credit. Every "-" in the text is
                            ' stripped, not just a leading one.
                            If Amt.Contains("-") Then
                                DGV_DailyBreakUp.Rows.Item(DGV_DailyBreakUp.RowCount - 1).Cells(1).Value() = Amt.Replace("-", "")
                            Else
                                DGV_DailyBreakUp.Rows.Item(DGV_DailyBreakUp.RowCount - 1).Cells(2).Value() = Amt
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            Dim Amt As String = AllDspClAmount(I)
                            ' Closing amounts are split the same way: negative values go unsigned
                            ' into column 3, all others into column 4.
                            If Amt.Contains("-") Then
                                DGV_DailyBreakUp.Rows.Item(DGV_DailyBreakUp.RowCount - 1).Cells(3).Value() = Amt.Replace("-", "")
                            Else
                                DGV_DailyBreakUp.Rows.Item(DGV_DailyBreakUp.RowCount - 1).Cells(4).Value() = Amt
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
            Dim sheetname As String = Nothing
            GFName = "LedgersWithDailyBreakUps"


            ' No periods means no rows, so the method returns before a worksheet is created.
            If DGV_DailyBreakUp.RowCount = 0 Then
                EndProgressBar()
                Exit Sub
            End If


            Dim m_xlSheet As Object
            ' Add's first argument (Before) is omitted and the second is After, so the new sheet
            ' goes right after the current one and becomes active. All the code below works
            ' through ActiveSheet.
            m_xlSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim sheet As String = Selected_Item
            Try
                sheet = REMOVEALPHANUMERIC(sheet)
                ' Excel limits sheet names to 31 characters. A longer name is cut to its first 25,
                ' so a 40-character name keeps 25.
                If sheet.Length > 31 Then
                    sheet = sheet.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheet
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheet
                End If
            Catch ex As Exception
                ' If the rename is rejected, for example because of a duplicate name, the current
                ' second is appended, giving e.g. "Cash_42". If that name is taken too, the sheet
                ' keeps Excel's default name.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheet.Substring(0, Math.Min(sheet.Length, 28)) & "_" & Now.Second
                Catch ex1 As Exception

                End Try

            End Try
            sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            For Col As Integer = 0 To DGV_DailyBreakUp.Columns.Count - 1
                ' Row 1 receives the grid's header texts, and the data is pasted from row 2
                ' onward.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = DGV_DailyBreakUp.Columns(Col).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Leaving out header text means the clipboard holds only the data rows,
                ' tab-separated. Paste spreads these across cells. Unicode text keeps non-ASCII
                ' ledger and date text intact.
                DGV_DailyBreakUp.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DailyBreakUp.SelectAll()

                Dim DGVData As String = TryCast(DGV_DailyBreakUp.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                ' This replaces whatever the user had on the clipboard, and the clipboard is
                ' cleared again after pasting.
                Clipboard.SetText(DGVData, TextDataFormat.UnicodeText)

                ' The target ends one row below the grid's row count because row 1 holds headers.
                ' For example, 12 grid rows end on sheet row 13.
                .Range("A2:" & ConvertToLetter(DGV_DailyBreakUp.ColumnCount) & DGV_DailyBreakUp.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            With Globals.ThisAddIn.Application.ActiveSheet
                .Tab.ColorIndex = 33
                .columns.autofit()
            End With
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow
                .font.bold = True
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Any used column that autofits wider than 80 is capped at 80 and wrapped instead, so
            ' long date or amount text cannot stretch the sheet.
            For z = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, z + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, z + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, z + 1).select
            Next
            Try
                ' Columns B to E hold the four amount columns. They are right-aligned and given
                ' Excel's built-in Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' The fallback file is removed whether or not it was used in this run, so a stale
                ' copy is never loaded next time.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                ' These labels overwrite the grid headers copied into B1 and C1. They name the
                ' negative net amounts as debits and the others as credits.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' xlWhole matches only cells whose entire content is the error text, across every
                ' cell of the active sheet.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:= _
                                   Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                   ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try

            Try
                ' An empty value in all of A2, B2, A3 and B3 is treated as no data. The sheet is
                ' then wiped and labelled instead of being left blank.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Turns on filtering for the region around A1, which starts at the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Try
                ' When no period carried any non-empty amount, the whole sheet is deleted even if
                ' dates were listed. With alerts off there is no prompt, and the GoTo skips
                ' selecting a cell on a sheet that no longer exists.
                If AllTTLanguageNames.Count = 0 Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim SheetName1 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(SheetName1).Delete
                    GoTo SkipSelect
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
SkipSelect:
        Catch ex As Exception
            ' Any other failure closes the progress bar without a message. EndProgressBar also
            ' runs after this block on every path that reaches the end.
            EndProgressBar()
        End Try
        EndProgressBar()
    End Sub
#End Region

End Class
