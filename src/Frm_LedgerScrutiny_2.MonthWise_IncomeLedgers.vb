' Builds a month-by-month income ledger sheet in the active Excel workbook for the ledger held in
' Selected_Item. MonthWise_IncomeLedgers puts an export request in RequestXML, takes the reply
' from Response_TallyRequest, and strips characters that would stop the XML parser. It then reads
' the period labels, net amounts and closing amounts into three lists that are matched by
' position. Those lists fill DGV_ExtractMonthly, whose rows are copied through the clipboard onto
' a new worksheet. That sheet is then reshaped with a percentage column based on CalcPerc, renamed
' headers and an opening-balance row from OpBalance. CalcPerc has to be summed during parsing,
' before the percentage formula is written from it.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Net.Http
Imports System.Xml

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole flow in one pass with no parameters, reading its inputs from form controls
    ''' and class fields. Every early exit stops the progress bar itself before leaving.
    ''' </summary>
    Private Sub MonthWise_IncomeLedgers()

        ' Screen redraw and alert prompts are switched off so the many Select calls below do not
        ' flicker, and so the sheet delete near the end does not stop on a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' IncomeData_AL collects every non-empty net and closing amount; its only use is the count
        ' test near the end that decides whether the new sheet is kept.
        Dim IncomeData_AL As New ArrayList
        ' Rows from a previously processed ledger are cleared, because the grid's row count later
        ' sizes the paste range and the percentage fill.
        DGV_ExtractMonthly.Rows.Clear()

        Try
            Dim RESPONSE_XML As String


            STartProgressBar()
            RESPONSE_XML = Nothing
            ' RequestXML is a class-level field; resetting it means that when neither radio button
            ' is checked, no request from an earlier run is reused.
            RequestXML = Nothing

            Dim ShowOpeningBalance As String
            ShowOpeningBalance = "YES"


            Dim ShowNetBalance As String
            ShowNetBalance = "YES"

            Dim LedgerNameinReport As String

            Try
                ' Gateway mode sends no from or to date, only the ledger name.
                ' SecurityElement.Escape turns characters such as & and < in the name into
                ' entities, so "A & B" is sent as "A &amp; B" and the envelope stays well-formed.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & ShowOpeningBalance & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then

                    ' Custom mode adds a date range from the two pickers, built as day/month/year
                    ' without leading zeros and wrapped in literal double quotes; day 5 of month 3
                    ' gives "5/3/" followed by the four-digit year.
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" & ShowOpeningBalance & "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

                End If
                RESPONSE_XML = Nothing

                ' The request string is assigned before this call, so the reply always corresponds
                ' to the envelope built just above.
                RESPONSE_XML = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws; the empty Catch swallows it, and
                    ' the Nothing check further down ends the run.
                    RESPONSE_XML = RESPONSE_XML.Replace("?", "")
                Catch ex As Exception

                End Try


                Try
                    ' Any failure of HttpReplace is ignored, here and in the second call just
                    ' after this block.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A connection failure ends the run before any worksheet is added, restoring
                ' screen updating and showing the error text.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB a String compared with Nothing also matches "", so an empty reply ends the run
            ' here too.
            If RESPONSE_XML = Nothing Then
                EndProgressBar()
                Exit Sub
            End If


            Try
                Dim test As String
                test = RESPONSE_XML
                ' Removes encoded line breaks and &quot; entities before parsing, so amounts and
                ' period names come out as single-line text.
                Dim Repl As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim rtnvalue As String = Repl.Replace(test, "")
                RESPONSE_XML = rtnvalue
            Catch ex As Exception

            End Try
            Try
                ' U+0005 is not allowed in XML 1.0, so it is turned into a space before the
                ' document is loaded.
                RESPONSE_XML = RESPONSE_XML.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try


            Dim doc As XmlDocument
            Dim xNodes As XmlNodeList
            Dim xNode As XmlNode
            Dim Period As String

            Dim Opening As String
            Dim OpeningStatus As String
            Dim ClosingStatus As String
            Dim xNodes_Opening As XmlNodeList
            Dim xNode_Opening As XmlNode

            Dim xNodes_ClosingBalance As XmlNodeList
            Dim xNode_ClosingBalance As XmlNode
            Dim xNodes_OpeningBalance As XmlNodeList
            Dim xNode_OpeningBalance As XmlNode
            Dim Opening_AL As ArrayList
            Dim ClosingStatus_AL As ArrayList
            Dim OpeningStatus_AL As ArrayList
            Dim Period_AL As ArrayList
            Dim NetDeta_Closing As String
            Dim NetDeta_Closing_AL As ArrayList

            Dim DebitTotal As String
            Dim CreditTotal As String
            Dim DebitTotal_AL As ArrayList
            Dim CreditTotal_AL As ArrayList


            Try
                doc = New System.Xml.XmlDocument
                Try
                    ' If the cleaned string cannot be parsed, GetNewXMLFile is given the reply and
                    ' the document is loaded from test_Db.XML instead; that file is deleted again
                    ' after the sheet is formatted.
                    doc.Load(New System.IO.StringReader(RESPONSE_XML))
                Catch ex As Exception
                    GetNewXMLFile(RESPONSE_XML)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Period = ""
                Period_AL = New ArrayList
                ClosingStatus = ""
                ClosingStatus_AL = New ArrayList
                Opening = ""
                Opening_AL = New ArrayList
                OpeningStatus = ""
                OpeningStatus_AL = New ArrayList
                NetDeta_Closing = ""
                NetDeta_Closing_AL = New ArrayList
                DebitTotal = ""
                DebitTotal_AL = New ArrayList
                CreditTotal = ""
                CreditTotal_AL = New ArrayList
                ' CalcPerc is a class field, so it is reset here; without the reset, net totals
                ' from an earlier ledger would carry into this ledger's percentages.
                CalcPerc = 0
                ' The absolute path matches the root only when it is named ENVELOPE, so the loop
                ' runs at most once. Any other root leaves the grid empty, which leads to the "No
                ' Records Found" sheet.
                xNodes = doc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each xNode In xNodes


                    ' Each DSPPERIOD directly under the root gives one period label, and the count
                    ' of these nodes sets how many grid rows are made.
                    xNodes_Opening = xNode.SelectNodes("DSPPERIOD")

                    For Each xNode_Opening In xNodes_Opening


                        Try
                            Period = xNode_Opening.InnerText
                            Period_AL.Add(Period)


                        Catch ex As Exception

                        End Try


                    Next

                    ' Net amounts are read in document order; row p of the grid takes the p-th
                    ' period, the p-th net amount and the p-th closing amount, so the lists are
                    ' paired by position alone.
                    xNodes_ClosingBalance = xNode.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")

                    For Each xNode_ClosingBalance In xNodes_ClosingBalance

                        Try
                            ClosingStatus = xNode_ClosingBalance.InnerText
                            ClosingStatus_AL.Add(ClosingStatus)
                            ' CDec keeps the decimals, so "1234.50" adds 1234.50 and "-300.00" adds
                            ' -300. An empty or non-numeric string throws, which skips the
                            ' IncomeData_AL add but keeps the entry in ClosingStatus_AL.
                            CalcPerc += CDec(ClosingStatus)
                            If ClosingStatus = "" Then


                            Else
                                IncomeData_AL.Add(ClosingStatus)
                            End If


                        Catch ex As Exception

                        End Try


                    Next

                    ' DSPCLAMTA values go into Opening and Opening_AL. They are not passed through
                    ' CDec, so they never add to CalcPerc, and an empty value is kept in
                    ' Opening_AL but not in IncomeData_AL.
                    xNodes_OpeningBalance = xNode.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")

                    For Each xNode_OpeningBalance In xNodes_OpeningBalance

                        Try
                            Opening = xNode_OpeningBalance.InnerText
                            Opening_AL.Add(Opening)

                            If Opening = "" Then

                            Else
                                IncomeData_AL.Add(Opening)
                            End If

                        Catch ex As Exception

                        End Try


                    Next


                    Dim yNodeClosing As String = Nothing
                    Dim yNodeClosingStatus As String = Nothing

                    Dim TR_Count As Integer
                    ' With no period nodes this is -1, so the loop does not run and the grid stays
                    ' empty.
                    TR_Count = xNodes_Opening.Count - 1
                    For p = 0 To TR_Count
                        DGV_ExtractMonthly.Rows.Add()
                        ' Each cell is filled in its own Try, so when one list is shorter than the
                        ' period list, the index error only leaves that cell blank.
                        Try
                            DGV_ExtractMonthly.Rows((DGV_ExtractMonthly.RowCount - 1)).Cells(0).Value = Period_AL(p)
                        Catch ex As Exception

                        End Try

                        Try
                            Dim NetValue As String
                            NetValue = ClosingStatus_AL(p)
                            ' The sign decides the column: "-1500.00" goes to column 1 as
                            ' "1500.00", and "2300.00" goes to column 2. These columns later
                            ' become B (NettTrans_Debit) and C (NettTrans_Credit).
                            If NetValue.Contains("-") Then
                                DGV_ExtractMonthly.Rows((DGV_ExtractMonthly.RowCount - 1)).Cells(1).Value = NetValue.Replace("-", "")
                            Else

                                DGV_ExtractMonthly.Rows((DGV_ExtractMonthly.RowCount - 1)).Cells(2).Value = NetValue
                            End If


                        Catch ex As Exception

                        End Try

                        Try
                            Dim NetValue As String
                            NetValue = Opening_AL(p)
                            ' Closing amounts are split the same way, into columns 5 and 6. These
                            ' columns move to E and F once sheet column E is deleted further down.
                            If NetValue.Contains("-") Then
                                DGV_ExtractMonthly.Rows((DGV_ExtractMonthly.RowCount - 1)).Cells(5).Value = NetValue.Replace("-", "")
                            Else

                                DGV_ExtractMonthly.Rows((DGV_ExtractMonthly.RowCount - 1)).Cells(6).Value = NetValue
                            End If


                        Catch ex As Exception

                        End Try

                    Next



                Next

            Catch ex As Exception

                ' A parse failure reports the message and ends the run before any worksheet is
                ' added.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try
            LedgerNameinReport = Nothing
            GlobalVariable1.GFName = "DB_ExtractMonthly"
            ' Even with no rows, a sheet is added after the active sheet, named from the ledger,
            ' and marked "No Records Found".
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim LedgerName As String

                LedgerName = Selected_Item
                Try
                    LedgerName = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName)
                    ' Excel sheet names are limited to 31 characters, so longer names are cut to
                    ' their first 25.
                    If LedgerName.Length > 31 Then
                        LedgerName = LedgerName.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName
                    End If
                Catch ex As Exception
                    ' If naming fails, for example when the name is already taken, the first 25
                    ' characters plus "_" and the current second are used, such as "Sales_42".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(LedgerName, 1, 25) & "_" & Now.Second
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If


            ' Worksheets.Add is passed only its After argument, so the new sheet sits right after
            ' the current one and becomes the active sheet that every later call works on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim LedgerName1 As String
            LedgerName1 = Selected_Item
            Try
                LedgerName1 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName1)
                If LedgerName1.Length > 31 Then
                    LedgerName1 = LedgerName1.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(LedgerName1, 1, 25) & "_" & Now.Second
            End Try

            LedgerNameinReport = Globals.ThisAddIn.Application.ActiveSheet.Name

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try


            ' Row 1 gets the grid's column headers, one per column, starting at column A.
            For c As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_ExtractMonthly.Columns(c).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied as tab-separated text without headers and pasted from A2. The
                ' range ends on row RowCount+1, so 12 grid rows fill rows 2 to 13.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                Dim ClipboardText As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(ClipboardText, TextDataFormat.UnicodeText)


                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                .Paste()

                ' The clipboard is emptied once the paste is done, which also removes whatever it
                ' held before this run.
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before turning on FreezePanes keeps header row 1 fixed while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            Dim i As Object
            ' Any used column wider than 80 is capped at 80, with text wrapping turned on so its
            ' contents stay visible.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            Try
                ' Columns B to G are right-aligned; B:C and F:G get the Comma style here, while D
                ' is styled after its percentages are in.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select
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
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' In column D, RC[-1] is C and RC[-2] is B, so with B=200, C=1000 and
                ' CalcPerc=4000 the cell gives (1000-200)/4000*100 = 20. A CalcPerc of 0 yields
                ' #DIV/0!, which is cleared later.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                Try
                    ' The fill range runs from D2 down to the last grid row, one row per
                    ' period.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)))
                Catch ex As Exception

                End Try

                ' The filled formulas are pasted back as plain values. Column D then holds fixed
                ' numbers, and its error cells hold a literal #DIV/0! that the whole-cell Replace
                ' below can match.
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)).Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
                    , Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False


                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select
                ' Column E comes from grid column 4, which is never filled, so it is removed; the
                ' closing-amount columns shift from F and G to E and F.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                ' Headers are set after the deletion, so D1, B1 and C1 name the final percentage,
                ' debit and credit columns.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Percentages"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"

                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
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

                ' A new row 2 is inserted for the opening balance, pushing every period down one
                ' row. OpBalance is split by sign like the closing amounts: a negative value goes
                ' to E without its sign, anything else to F.
                Globals.ThisAddIn.Application.Rows("2:2").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"


                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                If OpBalance.Contains("-") Then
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


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' Only cells whose whole content is #DIV/0! are blanked, for example the
                ' percentages left when CalcPerc was 0.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try


            Try
                ' The sheet is dropped only when no non-empty amount was read and OpBalance is
                ' exactly "0.00"; "0" or an empty OpBalance keeps it. DisplayAlerts is turned off
                ' so the delete does not prompt.
                If IncomeData_AL.Count = 0 And OpBalance = "0.00" Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Dim ActiveSheetname As String
                    ActiveSheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(ActiveSheetname).Delete()

                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                End If

            Catch ex As Exception

            End Try

            Try
                ' Any failure of CheckRecordsAvailableOrNot is ignored, so the run still reaches
                ' the final progress-bar call.
                CheckRecordsAvailableOrNot()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any error not caught earlier is reported here, after the progress bar is stopped.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' This runs after the call made once formatting ended, so the bar is stopped on every path
        ' that reaches the end of the method.
        EndProgressBar()
    End Sub

End Class
