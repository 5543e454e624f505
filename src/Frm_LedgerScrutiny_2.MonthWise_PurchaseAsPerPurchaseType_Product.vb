' Builds a Tally "Ledger Monthly Summary" export request for the ledger in Selected_Item, sends
' it, and parses the XML reply into DGV_ExtractMonthly with one row per period, holding net and
' closing amounts split by sign. The grid is then pasted into a new worksheet after the active
' one. A percentage column is derived there from CalcPerc, an opening-balance row is added from
' OpBalance, and error cells are cleared. The steps must run in order: RequestXML is set before
' Response_TallyRequest, CalcPerc is summed during parsing before the formula uses it, and
' CheckRecordsAvailableOrNot runs last on the finished sheet. Delete_EmptyColumns removes columns
' whose header cell is blank.
Imports System.Data.OleDb
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports Mixpanel
Imports Newtonsoft.Json
Imports WINCER_GRD
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports DataTable = System.Data.DataTable


Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Screen updating and alerts are switched off for the whole run, because most of the later
    ''' work moves Excel's selection from cell to cell.
    ''' </summary>
    Private Sub MonthWise_PurchaseAsPerPurchaseType_Product()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Collects every non-empty net and closing amount across the reply. If it stays empty and
        ' OpBalance is exactly "0.00", the new sheet is deleted near the end.
        Dim month_Arrylst As New ArrayList
        ' Clearing first stops a rerun from appending to the last result, since only the grid rows
        ' are copied into Excel.
        DGV_ExtractMonthly.Rows.Clear()
        Try
            STartProgressBar()
            Dim XmlResult As String = Nothing
            RequestXML = Nothing
            ' Feeds DSPSHOWNETT in both request variants below, so both ask for net transaction
            ' amounts.
            Dim Netttransyesno = "YES"
            Dim transactionsShow As String = "YES"

            Try
                ' The gateway variant sends no period and leaves it to Tally's current period. The
                ' custom variant adds SVFROMDATE and SVTODATE from the two pickers as unpadded
                ' day/month/year text in quotes, so day 5 is written as "5", not "05". If neither
                ' radio button is checked, RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    ' SecurityElement.Escape turns characters such as & and < in the ledger name
                    ' into entities, so a name like "A & B" cannot break the envelope.
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" + Netttransyesno + "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><LEDGERNAME>" + System.Security.SecurityElement.Escape(Selected_Item) + "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>" + Netttransyesno + "</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=" & """" & "Date" & """" & ">" & """" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """" & "</SVFROMDATE><SVTODATE TYPE=" & """" & "Date" & """" & ">" & """" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """" & "</SVTODATE><LEDGERNAME>" + System.Security.SecurityElement.Escape(Selected_Item) + "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If

                XmlResult = Nothing

                ' Must run after RequestXML is set above, since this call is the only step between
                ' building the request and having a reply.
                XmlResult = Response_TallyRequest()
                Try
                    ' Strips every "?" from the reply. The Try absorbs a Nothing reply, which is
                    ' then caught by the empty check below.
                    XmlResult = XmlResult.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' On a connection failure the progress bar is closed and screen updating restored,
                ' and the method leaves before any worksheet is added.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB, comparing a String with Nothing is also true for "", so both a missing and an
            ' empty reply end the run without a message.
            If XmlResult = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            'This is Used to Remove All vbCr,vbLf
            Try
                Dim strInput As String = XmlResult
                ' Removes encoded line breaks and &quot; entities so that period and amount texts
                ' come through on one line and without quotes.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regex.Replace(strInput, "")
                XmlResult = result
            Catch ex As Exception

            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is replaced
                ' with a space before parsing to keep Load from rejecting the text.
                XmlResult = XmlResult.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmldocumnt As New XmlDocument
                Try
                    ' The reply is first parsed in memory. If that fails, the text goes to
                    ' GetNewXMLFile and the document is reloaded from test_Db.XML under
                    ' pfFolderPath, the same file that is deleted once the sheet is built.
                    xmldocumnt.Load(New IO.StringReader(XmlResult))
                Catch ex As Exception
                    GetNewXMLFile(XmlResult)
                    xmldocumnt.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                Dim DSPPeriod = ""
                Dim Month_List As New ArrayList
                Dim DSPNetDramti = ""
                Dim NetdrtAmt As New ArrayList
                Dim DSPNetCra = ""
                Dim NetCrtAmt As New ArrayList
                Dim DSPPerDebit = ""
                Dim PerDebit As New ArrayList
                Dim DSPPerCredit = ""
                Dim PerCredit As New ArrayList
                Dim DSPClDebit = ""
                Dim ClDebit As New ArrayList
                Dim DSPClCredit = ""
                Dim ClCredit As New ArrayList
                ' Reset on each run. It becomes the sum of all convertible net amounts and is
                ' later the divisor in the percentage formula.
                CalcPerc = 0
                Dim xmlnode As XmlNodeList
                ' Only the root ENVELOPE is selected, so the child paths below are relative to it
                ' and one pass covers the whole reply.
                xmlnode = xmldocumnt.DocumentElement.SelectNodes("/ENVELOPE")
                For Each desc As XmlNode In xmlnode

                    ''for filling the columns Date
                    Dim xnode As XmlNodeList
                    ' Each DSPPERIOD text becomes a month label, and the number of these nodes
                    ' sets how many grid rows are made.
                    xnode = desc.SelectNodes("DSPPERIOD")
                    For Each dis As XmlNode In xnode
                        Try
                            DSPPeriod = dis.InnerText
                            Month_List.Add(DSPPeriod)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim xnode_NetDebit As XmlNodeList
                    ' Net amounts come from DSPACCINFO/DSPNETTAMT/DSPNETTAMTA, matched to periods
                    ' only by position.
                    xnode_NetDebit = desc.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each dis As XmlNode In xnode_NetDebit
                        Try
                            DSPNetDramti = dis.InnerText
                            ' The amount is added before CDec runs, so a value that fails
                            ' conversion still keeps its place in NetdrtAmt and the lists stay
                            ' aligned.
                            NetdrtAmt.Add(DSPNetDramti)
                            ''calculating Percentages

                            CalcPerc = CalcPerc + CDec(DSPNetDramti)
                            ' CDec("") throws, so this line is reached only for text that
                            ' converted. An empty net amount therefore keeps its slot in NetdrtAmt
                            ' but is added neither to CalcPerc nor to month_Arrylst.
                            If DSPNetDramti = "" Then
                            Else
                                month_Arrylst.Add(DSPNetDramti)
                            End If
                        Catch ex As Exception

                        End Try

                    Next

                    Dim xnode_NetCredit As XmlNodeList
                    ' Despite the variable names, this path reads closing amounts
                    ' (DSPCLAMT/DSPCLAMTA). No conversion happens here, so every non-empty text
                    ' reaches month_Arrylst.
                    xnode_NetCredit = desc.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each dis As XmlNode In xnode_NetCredit
                        Try
                            DSPNetCra = dis.InnerText
                            NetCrtAmt.Add(DSPNetCra)

                            If DSPNetCra = "" Then
                            Else
                                month_Arrylst.Add(DSPNetCra)
                            End If
                        Catch ex As Exception

                        End Try

                    Next

                    Dim i24 As String = Nothing
                    Dim i25 As String = Nothing
                    ' Runs once per period. If a list holds fewer amounts than there are periods,
                    ' Item(i) throws, the error is swallowed, and those cells stay blank.
                    For i = 0 To xnode.Count - 1
                        DGV_ExtractMonthly.Rows.Add()
                        ''this is for only date
                        Try
                            ' Column 0 holds the period label exactly as Tally returned it.
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = Month_List(i)
                        Catch ex As Exception

                        End Try


                        'for Net Trans Debit
                        Try
                            Dim str As String = NetdrtAmt.Item(i)
                            ' The sign chooses the column: "-1500.00" goes to column 1 as
                            ' "1500.00", while "2300.00" goes to column 2 unchanged.
                            If str.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = str.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = str
                            End If

                        Catch ex As Exception

                        End Try

                        'for Net Trans Credits

                        Try
                            ' Closing amounts follow the same sign rule, into columns 5 and 6.
                            ' After column E is deleted later, these land in sheet columns E and
                            ' F.
                            Dim str As String = NetCrtAmt.Item(i)

                            If str.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = str.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = str
                            End If


                        Catch ex As Exception

                        End Try
                    Next
                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim sheetname As String = Nothing
            GFName = "DB_ExtractMonthly"
            'Copy the DataGridView to the clipboard and open the clipboard data into Excel.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                ' With no grid rows, a sheet is still added after the active sheet, named after
                ' the ledger and holding only a bold "No Records Found".
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sheetname1 = Selected_Item
                Try
                    ' Excel limits sheet names to 31 characters, so longer names are cut to 25. If
                    ' renaming throws, for example because the name is already used, the first 25
                    ' characters plus "_" and the current second are used instead, such as
                    ' "Purchases_42".
                    sheetname1 = REMOVEALPHANUMERIC(sheetname1)
                    If sheetname1.Length > 31 Then
                        sheetname1 = sheetname1.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname1
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname1
                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(sheetname1, 1, 25) & "_" & Now.Second
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheetname12 = Selected_Item
            Try
                sheetname12 = REMOVEALPHANUMERIC(sheetname12)
                If sheetname12.Length > 31 Then
                    sheetname12 = sheetname12.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname12
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname12
                End If
            Catch ex As Exception
                ' This is the same fallback as in the empty case: a name that is rejected gets "_"
                ' plus the current second, which makes a clash less likely but not impossible.
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(sheetname12, 1, 25) & "_" & Now.Second
            End Try

            sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Header texts go into row 1 from the grid columns, which is why the data paste below
            ' starts at A2.
            For i As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_ExtractMonthly.Columns(i).HeaderText.ToString
            Next

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
            Dim xlDelimiter As Object
            ' Copying without header text puts only data rows on the clipboard, matching the
            ' headers already written in row 1.
            DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_ExtractMonthly.SelectAll()
            xlDelimiter = DGV_ExtractMonthly.GetClipboardContent.GetData(DataFormats.UnicodeText)
            System.Windows.Forms.Clipboard.SetText(xlDelimiter, TextDataFormat.UnicodeText)
            ' The target runs from A2 to row RowCount + 1, so 12 grid rows fill rows 2 to 13,
            ' across as many columns as the grid has.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" + ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Clipboard.Clear()
            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33


            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ''this is for autofit the each text cell
            For k As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select
            Next
            Try

                ' Amount columns B to G are right-aligned. B:C and F:G get the Comma style here,
                ' before column E is deleted and shifts F:G to E:F.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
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
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").select
                ' In R1C1 form, D2 computes (C2 - B2) / CalcPerc * 100. CalcPerc is joined in as
                ' text, so with CalcPerc 50000, B2 1000 and C2 0 the result is -2. A CalcPerc of 0
                ' gives #DIV/0!, which is blanked further down.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").select

                Try
                    ' The fill range runs from D2 down to the last grid row, one row per month.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)))
                Catch ex As Exception

                End Try

                ' Copying and pasting as values freezes the percentages as constants before
                ' columns are deleted and rows inserted, so those later changes cannot alter the
                ' computed figures.
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)).select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select
                ' Deleting column E shifts the closing-amount columns from F and G to E and F. The
                ' opening balance below is placed to match this.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").select
                ' These headers overwrite the grid header texts written earlier for B, C and D.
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
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Rows("2:2").Select
                ' A new row 2 is inserted for the opening balance, labelled "OB". A negative
                ' OpBalance such as "-2500.00" goes into E2 as "2500.00", and any other value goes
                ' into F2, the same sides used for closing amounts.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                If OpBalance.Contains("-") Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance.Replace("-", "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.select
                ' LookAt xlWhole replaces only cells whose whole content is "#DIV/0!", which are
                ' the percentage cells left by a zero CalcPerc. All other text is left alone.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                       ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try
            Try
                ' Both tests are needed to drop the sheet: no non-empty amount was read and the
                ' opening balance is exactly the text "0.00". A balance such as "0" keeps the
                ' sheet.
                If month_Arrylst.Count = 0 And OpBalance = "0.00" Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim X1 As String = Globals.ThisAddIn.Application.ActiveSheet.Name()
                    Globals.ThisAddIn.Application.Sheets(X1).Delete()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                End If
            Catch ex As Exception

            End Try
            Try
                ' Runs on whatever sheet is active, which after a deletion above may be a
                ' different sheet.
                CheckRecordsAvailableOrNot()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Also reached after the outer Catch, which has already closed the progress bar, so
        ' EndProgressBar can run twice.
        EndProgressBar()
    End Sub


    ''' <summary>
    ''' Scans columns right to left, so deleting one does not shift columns still to be checked. It
    ''' starts at UsedRange.Columns.Count - 1, so the last used column is never examined, and column
    ''' 1 is the lowest checked.
    ''' </summary>
    Private Sub Delete_EmptyColumns()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim ColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count

        For intColumnCount As Integer = ColCount - 1 To 1 Step -1
            ' A blank header cell in row 1 is the only test; data further down the column is not
            ' looked at before the whole column is removed.
            If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intColumnCount).Value = "") Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intColumnCount).EntireColumn.Delete()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Next
    End Sub

    ''' <summary>
    ''' Treats the active sheet as empty when A2, B2, A3 and B3 are all blank.
    ''' </summary>
    Private Sub CheckRecordsAvailableOrNot()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Empty cells compare equal to Nothing here, so a sheet whose first two data rows are
        ' blank in columns A and B counts as having no records, even if other columns hold values.
        If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing) Then
            ' A1:XFD1048576 spans every cell of a sheet in the modern Excel grid, so all content
            ' is cleared before the message is written.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
            Globals.ThisAddIn.Application.Selection.ClearContents()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Selects from column B to the right edge of the contiguous region and deletes it,
            ' leaving only the message in column A.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
            ' Saves the whole active workbook, not just this sheet, as soon as an empty result is
            ' found.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End If
    End Sub
End Class
