' Pulls a daily breakup of one ledger from Tally and writes it to a new Excel worksheet.
' LedgersWithDailyBreakUps builds a "Ledger Daily" XML export request for Selected_Item, sends it
' through GlobalVariable1, and cleans the reply before parsing it. The request is open-ended for
' the gateway option, or limited to the date pickers' range for the custom option. Each DSPPERIOD
' in the reply becomes a grid row, with its net and closing amounts split into sign-based columns.
' The grid is then pasted via the clipboard into a sheet named after the ledger and formatted. An
' empty grid or an empty pasted range ends with a "No Records Found" sheet instead.
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Win32.TaskScheduler
Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    Private Sub LedgersWithDailyBreakUps()
        ' Screen updating and alerts are switched off for the whole build so sheet renames,
        ' replaces and clears run without redraws or prompts; the error paths set ScreenUpdating
        ' back to True before showing a message.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim ArryLst_Temp As New ArrayList

        Dim filename As String

        Dim ledgerBasicDetails As XmlNodeList
        Dim ledgernode As XmlNode
        Dim ledgerTransactionDetails As XmlNodeList
        Dim ledgerClosingDetails As XmlNodeList

        ' The grid is cleared first because rows are only appended below, and the sheet-building
        ' step uses RowCount to decide between a data sheet and a "No Records Found" sheet.
        DGV_ExtractMonthly.Rows.Clear()

        Try
            GlobalVariable1.STartProgressBar()
            filename = Nothing
            ' RequestXML is reset so that, if neither radio button is checked, no request text
            ' from an earlier call remains in GlobalVariable1.
            GlobalVariable1.RequestXML = Nothing
            Dim vchType As String
            Dim isEOD As String
            isEOD = "YES"
            vchType = "YES"
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' Gateway mode sends no SVFROMDATE or SVTODATE, so the period is whatever
                    ' Tally applies by default. The ledger name is escaped so characters such as &
                    ' or < in it cannot break the envelope.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                           "<HEADER>" &
                                           "<TALLYREQUEST>Export Data</TALLYREQUEST>" &
                                           "</HEADER>" &
                                           "<BODY>" &
                                           "<EXPORTDATA>" &
                                           "<REQUESTDESC>" &
                                           "<STATICVARIABLES>" &
                                           "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                           "<DSPSHOWOPENING>No</DSPSHOWOPENING>" &
                                           "<DSPSHOWNETT>Yes</DSPSHOWNETT>" &
                                           "<DSPSHOWTRANS>Yes</DSPSHOWTRANS>" &
                                           "<DSPSHOWPERC>No</DSPSHOWPERC>" &
                                           "<SVPERIODICITY>Daily</SVPERIODICITY>" &
                                           "<DSPSHOWDAILY>Yes</DSPSHOWDAILY>" &
                                           "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" &
                                           "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
                                           "</STATICVARIABLES>" &
                                           "<REPORTNAME>Ledger Daily</REPORTNAME>" &
                                           "</REQUESTDESC>" &
                                           "</EXPORTDATA>" &
                                           "</BODY>" &
                                           "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Custom mode adds the picker dates as day/month/year with no zero padding,
                    ' each wrapped in literal double quotes inside the element. For example, day 5
                    ' of month 3 starts the value as "5/3/" followed by the year.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                          "<HEADER>" &
                                          "<TALLYREQUEST>Export Data</TALLYREQUEST>" &
                                          "</HEADER>" &
                                          "<BODY>" &
                                          "<EXPORTDATA>" &
                                          "<REQUESTDESC>" &
                                          "<STATICVARIABLES>" &
                                          "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                          "<DSPSHOWOPENING>No</DSPSHOWOPENING>" &
                                          "<DSPSHOWNETT>Yes</DSPSHOWNETT>" &
                                          "<DSPSHOWTRANS>Yes</DSPSHOWTRANS>" &
                                          "<DSPSHOWPERC>No</DSPSHOWPERC>" &
                                          "<SVPERIODICITY>Daily</SVPERIODICITY>" &
                                          "<DSPSHOWDAILY>Yes</DSPSHOWDAILY>" &
                                          "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" &
                                          "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE>" &
                                           "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE>" &
                                        "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
                                          "</STATICVARIABLES>" &
                                          "<REPORTNAME>Ledger Daily</REPORTNAME>" &
                                          "</REQUESTDESC>" &
                                          "</EXPORTDATA>" &
                                          "</BODY>" &
                                          "</ENVELOPE>"
                End If

                filename = Nothing
                ' The raw XML reply comes back as a string and is held in filename for the rest of
                ' the method.
                filename = GlobalVariable1.Response_TallyRequest()

                Try
                    ' If the reply is Nothing, Replace throws and the empty Catch leaves filename
                    ' as Nothing. The check after this block then ends the method quietly.
                    filename = filename.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try


            Catch ex As Exception
                ' A failure while building or sending the request stops the progress bar, restores
                ' screen updating and reports a connection error rather than continuing with no
                ' reply.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' XML response var filename contains response from tallyprime
            If (filename = vbNullString) Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            Else


                Try
                    Dim input As String = filename
                    ' Encoded line breaks and &quot; entities are removed outright, not decoded,
                    ' so values lose those characters before parsing.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim entityRegex As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = entityRegex.Replace(input, "")

                    filename = result
                Catch ex As Exception

                End Try


                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned
                    ' into a space before loading.
                    filename = filename.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim doc As New XmlDocument()
                    Try
                        ' The cleaned string is parsed in memory first. Only if that parse throws
                        ' is the text handed to GetNewXMLFile, and the document is then loaded
                        ' from test_Db.XML in the pfFolderPath folder.
                        doc.Load(New System.IO.StringReader(filename))

                    Catch ex As Exception
                        GetNewXMLFile(filename)
                        doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try


                    Dim ledgerName As String = ""
                    Dim ClosBalInf As ArrayList
                    ClosBalInf = New ArrayList

                    Dim DrSideTotal As String = ""
                    Dim DrSideTotalList As ArrayList
                    DrSideTotalList = New ArrayList

                    Dim CrSideTotal As String = ""
                    Dim CrSideTotalList As ArrayList
                    CrSideTotalList = New ArrayList

                    Dim TextileType As String = ""
                    Dim TextileTypeList As ArrayList
                    TextileTypeList = New ArrayList

                    Dim PeriodType As String = ""
                    Dim PeriodTypeList As ArrayList
                    PeriodTypeList = New ArrayList


                    Dim ledgerBasicDetails_Node As XmlNodeList
                    ' An absolute path to the root element matches at most one ENVELOPE node, so
                    ' the outer loop runs once for a well-formed reply.
                    ledgerBasicDetails_Node = doc.DocumentElement.SelectNodes("/" & "ENVELOPE")

                    For Each ledgernode In ledgerBasicDetails_Node

                        ' The period labels, net amounts and closing amounts are read into three
                        ' separate lists. The row loop below pairs them by position, so the nth
                        ' period is assumed to line up with the nth DSPNETTAMTA and the nth
                        ' DSPCLAMTA.
                        ledgerBasicDetails = ledgernode.SelectNodes("DSPPERIOD")
                        For Each name As XmlNode In ledgerBasicDetails
                            Try
                                ledgerName = name.InnerText
                                ClosBalInf.Add(ledgerName)
                            Catch ex As Exception : End Try
                        Next

                        ' Empty amount strings are still added to DrSideTotalList so that
                        ' positions stay aligned with the period list.
                        ledgerTransactionDetails = ledgernode.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")

                        For Each name As XmlNode In ledgerTransactionDetails
                            Try
                                DrSideTotal = name.InnerText
                                DrSideTotalList.Add(DrSideTotal)
                                If DrSideTotal = "" Then
                                Else
                                    ArryLst_Temp.Add(DrSideTotal)
                                End If
                            Catch ex As Exception : End Try

                        Next


                        ' Closing amounts follow the same rule: every value, empty or not, is
                        ' stored in CrSideTotalList to keep indexes aligned.
                        ledgerClosingDetails = ledgernode.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                        For Each name As XmlNode In ledgerClosingDetails
                            Try
                                CrSideTotal = name.InnerText
                                CrSideTotalList.Add(CrSideTotal)
                                If CrSideTotal = "" Then
                                Else
                                    ArryLst_Temp.Add(CrSideTotal)
                                End If
                            Catch ex As Exception : End Try
                        Next

                        Dim FinalLedgerName As String = Nothing
                        Dim FinalNArration As String = Nothing

                        Dim lop As Integer
                        ' One grid row is made per period node. If an amount list is shorter,
                        ' indexing it throws ArgumentOutOfRangeException, which the per-cell Try
                        ' swallows, so that row keeps only its period text.
                        For lop = 0 To ledgerBasicDetails.Count - 1

                            DGV_ExtractMonthly.Rows.Add()
                            Try
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = ClosBalInf(lop)
                            Catch ex As Exception : End Try

                            Try
                                Dim DrSideTotal1 As String
                                DrSideTotal1 = DrSideTotalList(lop)
                                ' A minus sign puts the net amount in column 1 with the sign
                                ' stripped; otherwise it goes to column 2. For example, "-1500.00"
                                ' lands in column 1 as "1500.00", and "2300.00" lands in column 2.
                                ' The headers later written to B1 and C1 label these columns as
                                ' debit and credit.
                                If DrSideTotal1.Contains("-") Then
                                    DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = DrSideTotal1.Replace("-", "")
                                Else
                                    DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = DrSideTotal1
                                End If
                            Catch ex As Exception : End Try

                            Try
                                Dim CrSideTotal1 As String
                                CrSideTotal1 = CrSideTotalList(lop)
                                ' Closing amounts use the same sign rule across columns 3 and 4,
                                ' so each row fills at most one cell of each pair.
                                If CrSideTotal1.Contains("-") Then
                                    DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(3).Value = CrSideTotal1.Replace("-", "")
                                Else
                                    DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(4).Value = CrSideTotal1
                                End If
                            Catch ex As Exception : End Try
                        Next


                    Next

                Catch ex As Exception
                    ' Any failure while parsing stops the progress bar, shows the message and
                    ' exits before any worksheet is added.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                '*************************************To paste Ledger master report on the excel Sheet*********************
                Dim ws1 As Object
                Dim Sheetname As String
                Sheetname = Nothing
                GlobalVariable1.GFName = "LedgersWithDailyBreakUps"
                ' With no rows, a sheet is still added and named after the ledger, so the user
                ' sees an explicit "No Records Found" result instead of nothing.
                If DGV_ExtractMonthly.RowCount = 0 Then
                    GlobalVariable1.EndProgressBar()
                    ' Worksheets.Add makes the new sheet active, so every ActiveSheet reference
                    ' after this call points at it. After:= places it right after the sheet that
                    ' was active before.
                    ws1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim SheetName1 As String
                    SheetName1 = Selected_Item
                    Try
                        SheetName1 = GlobalVariable1.REMOVEALPHANUMERIC(SheetName1)
                        ' Excel rejects sheet names longer than 31 characters, so longer cleaned
                        ' names are cut to their first 25.
                        If SheetName1.Length > 31 Then
                            SheetName1 = SheetName1.Substring(0, 25)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName1
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName1
                        End If
                    Catch ex As Exception
                        ' If the rename throws, for example because a sheet with that name already
                        ' exists, the current second is appended as a suffix and the rename is
                        ' tried again without a further guard.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName1 & "_" & Now.Second
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit

                    Exit Sub

                End If
                ' The data path adds and names its sheet with the same rules as the empty path
                ' above.
                ws1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim varShtName As String

                varShtName = Selected_Item
                Try
                    varShtName = GlobalVariable1.REMOVEALPHANUMERIC(varShtName)
                    If varShtName.Length > 31 Then
                        varShtName = varShtName.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = varShtName
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = varShtName
                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = varShtName & "_" & Now.Second
                End Try
                ' Sheetname keeps the final name, including any seconds suffix, taken from the
                ' sheet itself.
                Sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception : End Try
                'Putting Column Headings into the worksheet

                For columnIndex As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                    ' Row 1 receives the grid's header texts, one per column, starting at column
                    ' A.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnIndex + 1) = DGV_ExtractMonthly.Columns(columnIndex).HeaderText.ToString()
                Next


                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim ReportTitle As Object = xlSheet

                With ReportTitle.Range("A1", misValue)
                    .EntireRow.Font.Bold = True
                End With

                ' Headers are excluded from the copy because row 1 already holds them. The pasted
                ' block therefore starts at A2.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                Dim str As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)
                ' The target range ends at the column given by ConvertToLetter for the column
                ' count, and at RowCount + 1 because data begins on row 2. For example, 5 columns
                ' and 10 rows select A2 to the fifth column on row 11.
                With ReportTitle.Range("A2" & ":" & GlobalVariable1.ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & "" & (DGV_ExtractMonthly.RowCount + 1), misValue)
                    .Select()
                End With
                ' Paste fills the selected range from the clipboard text. The clipboard is cleared
                ' right after so the copied grid does not linger there.
                ReportTitle.Paste()
                Clipboard.Clear()

                ReportTitle = Nothing
                releaseObject1(xlSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select()
                ' Freezing panes with row 2 selected keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Each used column is autofit first, then any column wider than 80 is capped at 80
                ' and wrapped, so long period labels cannot produce very wide columns.
                For colNo = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNo + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNo + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNo + 1).select()
                Next

                Try
                    ' Columns B through E hold the four amount columns. They are right-aligned and
                    ' given the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception

                End Try


                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                Catch ex As Exception

                End Try
                GlobalVariable1.EndProgressBar()

                '***********************************************************************************
                Try
                    ' The fallback file written by GetNewXMLFile is deleted once the sheet is
                    ' built. If it was never created, the Exists check skips the delete.
                    If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                        System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                    End If

                Catch ex As Exception

                End Try


                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                    ' The headers for the two net-amount columns are overwritten here, after
                    ' formatting and before HormoniseColName runs, so that step sees these names
                    ' in B1 and C1.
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
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells.Select()
                    ' Only cells whose whole content is exactly #DIV/0! are blanked, matched
                    ' without regard to case. Partial matches inside other text are left alone.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, _
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

                Try
                    ' A sheet whose A2, B2, A3 and B3 are all empty is treated as having no data.
                    ' The whole sheet is then wiped and replaced by a single "No Records Found"
                    ' message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then

                        ' A1:XFD1048576 is the full extent of a worksheet in the .xlsx format, so
                        ' ClearContents empties every cell while keeping formats.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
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
                    ' AutoFilter is applied from A1, so filter buttons appear on the header row
                    ' over the contiguous data block.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            End If

        Catch ex As Exception
            ' Any exception not handled by an inner block ends here. The progress bar is stopped,
            ' screen updating is restored and the message is shown.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' The progress bar is stopped again on every path that reaches the end of the method,
        ' including after the outer Catch has already stopped it.
        GlobalVariable1.EndProgressBar()
    End Sub

End Class
