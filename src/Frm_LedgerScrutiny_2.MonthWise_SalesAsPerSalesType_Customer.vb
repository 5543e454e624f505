' Builds a monthly summary export request for the ledger in Selected_Item, fetches the XML reply,
' cleans it and parses each month's period, net amount and closing amount into DGV_ExtractMonthly.
' The grid is then copied through the clipboard into a new worksheet of the active Excel workbook.
' Amounts are split by sign into debit and credit columns. The net amounts are also summed into
' CalcPerc, which divides a per-month percentage column. An opening balance row is then inserted
' from OpBalance, and the sheet is removed again when nothing was recorded. The order matters:
' RequestXML is set before Response_TallyRequest, the grid is filled before the sheet is built,
' and column E is deleted before the opening balance is written into the shifted columns.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

#Region "MonthWise_SalesAsPerSalesType_Customer"
    ''' <summary>
    ''' Runs as one long sequence. Most steps are wrapped in their own Try with an empty Catch, so a
    ''' failing formatting step is skipped and the rest still run. Only the fetch, the parse and the
    ''' outer block report errors to the user.
    ''' </summary>
    Private Sub MonthWise_SalesAsPerSalesType_Customer()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts stay off so the column delete and the sheet delete further down go through
        ' without a confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Collects every nonblank net and closing amount from the reply. Its count is the test at
        ' the end for whether the ledger had any activity at all.
        Dim arrCust As New ArrayList
        ' Clears rows left from an earlier run, because later steps use RowCount as the number of
        ' months just parsed.
        DGV_ExtractMonthly.Rows.Clear()
        Try

            GlobalVariable1.STartProgressBar()

            Dim ResponseXML As String = Nothing
            ' RequestXML is a shared field, not a local. It is filled here and
            ' Response_TallyRequest is then called with no argument. If neither radio button is
            ' checked it stays Nothing.
            RequestXML = Nothing
            Dim ShowNett As String = "YES"
            Dim ShowPerc As String = "YES"


            Try
                ' The gateway variant sends no date range. The custom variant below adds
                ' SVFROMDATE and SVTODATE from the two date pickers.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE>" & _
                                     "<HEADER>" & _
                                         "<TALLYREQUEST>Export Data</TALLYREQUEST>" & _
                                     "</HEADER>" & _
                                     "<BODY>" & _
                                         "<EXPORTDATA>" & _
                                             "<REQUESTDESC>" & _
                                                    "<STATICVARIABLES>" & _
                                                         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                                         "<DSPSHOWOPENING>" & "NO" & "</DSPSHOWOPENING>" & _
                                                         "<DSPSHOWNETT>" & "" & ShowNett & "" & "</DSPSHOWNETT>" & _
                                                         "<DSPSHOWTRANS>" & "YES" & "</DSPSHOWTRANS>" & _
                                                         "<DSPSHOWPERC>" & "YES" & "</DSPSHOWPERC>" & _
                                                         "<SVPERIODICITY>Month</SVPERIODICITY>" & _
                                                         "<DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY>" & _
                                                         "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" & _
                                                         "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" & _
                                                    "</STATICVARIABLES>" & _
                                         "<REPORTNAME>Ledger Monthly Summary</REPORTNAME>" & _
                                             "</REQUESTDESC>" & _
                                         "</EXPORTDATA>" & _
                                     "</BODY>" & _
                                 "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are written as day/month/year with no zero padding and are wrapped in
                    ' literal double-quote characters inside the element. Escape turns characters
                    ' such as & and < in the ledger name into entities, so the request stays
                    ' well-formed XML.
                    RequestXML = "<ENVELOPE>" & _
                                     "<HEADER>" & _
                                         "<TALLYREQUEST>Export Data</TALLYREQUEST>" & _
                                     "</HEADER>" & _
                                     "<BODY>" & _
                                         "<EXPORTDATA>" & _
                                             "<REQUESTDESC>" & _
                                                    "<STATICVARIABLES>" & _
                                                         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                                         "<DSPSHOWOPENING>" & "NO" & "</DSPSHOWOPENING>" & _
                                                         "<DSPSHOWNETT>" & "" & ShowNett & "" & "</DSPSHOWNETT>" & _
                                                         "<DSPSHOWTRANS>" & "YES" & "</DSPSHOWTRANS>" & _
                                                         "<DSPSHOWPERC>" & "YES" & "</DSPSHOWPERC>" & _
                                                         "<SVPERIODICITY>Month</SVPERIODICITY>" & _
                                                         "<DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY>" & _
                                                         "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" & _
                                                        "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</SVFROMDATE>" & _
                                                        "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</SVTODATE>" & _
                                                         "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" & _
                                                    "</STATICVARIABLES>" & _
                                         "<REPORTNAME>Ledger Monthly Summary</REPORTNAME>" & _
                                             "</REQUESTDESC>" & _
                                         "</EXPORTDATA>" & _
                                     "</BODY>" & _
                                 "</ENVELOPE>"
                End If


                ResponseXML = Nothing
                ResponseXML = Response_TallyRequest()

                Try
                    ' Every question mark in the reply is removed. The Try absorbs the exception
                    ' raised when the reply is Nothing.
                    ResponseXML = ResponseXML.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any failure while building or fetching the request lands here. The progress bar
                ' ends, screen updating comes back on, the message is shown and the method stops
                ' before anything is written to the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic a string compared with Nothing by = also matches an empty string. So
            ' both a null reply and an empty reply take the Else branch and end the method
            ' quietly.
            If Not ResponseXML = Nothing Then
                Try
                    Dim str As String
                    str = ResponseXML
                    ' The encoded line breaks and &quot; entities are stripped before parsing, so
                    ' text values come through without them.
                    Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim str2 As String = rgx.Replace(str, "")
                    ResponseXML = str2
                Catch ex As Exception

                End Try
            Else
                EndProgressBar()
                Exit Sub
            End If

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow. It is replaced with a
                ' space before parsing so that Load does not reject the document.
                ResponseXML = ResponseXML.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim XmlDoc = New XmlDocument
                Try
                    ' The reply is parsed straight from memory first. Only if that throws is it
                    ' handed to GetNewXMLFile and loaded from the fixed test_Db.XML path, the same
                    ' path deleted after the sheet is built.
                    XmlDoc.Load(New StringReader(ResponseXML))
                Catch ex As Exception
                    GetNewXMLFile(ResponseXML)
                    XmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim str_DSPPERIOD = ""
                Dim arr_DSPPERIOD As New ArrayList
                Dim str_NettTransDebit = ""
                Dim arr_NettTransDebit As New ArrayList
                Dim str_ClTransDebit = ""
                Dim arr_ClTransDebit As New ArrayList
                Dim str_ClTransCredit = ""
                Dim arr_ClTransCredit As New ArrayList
                Dim str_NettPercDebit = ""
                Dim arr_NettPercDebit As New ArrayList
                Dim str_NettPercCredit = ""
                Dim arr_NettPercCredit As New ArrayList
                Dim str_ClPercDebit = ""
                Dim arr_ClPercDebit As New ArrayList
                ' CalcPerc is a shared field. It is reset here so that net amounts from an earlier
                ' ledger are not added to this one's divisor.
                CalcPerc = 0
                ' The query matches only the root ENVELOPE, so the outer loop body runs once.
                ' DSPPERIOD and DSPACCINFO are read as its direct children.
                For Each node As XmlNode In XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                    ' The periods, net amounts and closing amounts are collected as parallel lists
                    ' matched by position. The J-th period is paired with the J-th amount of each
                    ' kind, so their order in the reply must agree.
                    Dim NODE_DSPPERIOD = node.SelectNodes("DSPPERIOD")
                    For Each nd_DSPPERIOD As XmlNode In NODE_DSPPERIOD
                        Try
                            str_DSPPERIOD = nd_DSPPERIOD.InnerText
                            arr_DSPPERIOD.Add(str_DSPPERIOD)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim NODE_NettTransDebit = node.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each nd_NettTransDebit As XmlNode In NODE_NettTransDebit
                        Try
                            str_NettTransDebit = nd_NettTransDebit.InnerText
                            arr_NettTransDebit.Add(str_NettTransDebit)
                            ' CDec throws on an empty or non-numeric value; when it throws, the
                            ' value is already in arr_NettTransDebit but is left out of CalcPerc
                            ' and arrCust. CalcPerc adds signed amounts, so debits (negative)
                            ' offset credits: -100 and 300 give 200.
                            CalcPerc += CDec(str_NettTransDebit)
                            If str_NettTransDebit = "" Then
                            Else
                                arrCust.Add(str_NettTransDebit)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' Closing amounts go only into the list and arrCust. They are not added to
                    ' CalcPerc.
                    Dim NODE_ClTransDebit = node.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each nd_ClTransDebit As XmlNode In NODE_ClTransDebit
                        Try
                            str_ClTransDebit = nd_ClTransDebit.InnerText
                            arr_ClTransDebit.Add(str_ClTransDebit)
                            If str_ClTransDebit = "" Then
                            Else
                                arrCust.Add(str_ClTransDebit)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Dt As String = Nothing
                    Dim DT_Fetch As String = Nothing

                    ' One grid row per period. If an amount list is shorter than the period list,
                    ' indexing it throws, the Catch swallows it, and that row's amount cells stay
                    ' empty.
                    For J As Integer = 0 To NODE_DSPPERIOD.Count - 1
                        DGV_ExtractMonthly.Rows.Add()

                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = arr_DSPPERIOD(J)
                        Catch ex As Exception

                        End Try

                        Try
                            DT_Fetch = arr_NettTransDebit(J)
                            ' The sign picks the column, and the minus is dropped. For example,
                            ' "-1500.00" goes into column 1 as "1500.00", while "2300.00" goes
                            ' into column 2. An empty amount has no minus, so it lands in column 2
                            ' as an empty string.
                            If DT_Fetch.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = DT_Fetch.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = DT_Fetch
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            DT_Fetch = arr_ClTransDebit(J)
                            If DT_Fetch.Contains("-") Then
                                ' Closing amounts follow the same sign rule, into columns 5 and 6.
                                ' That leaves columns 3 and 4 blank for the percentage and the
                                ' column deleted later.
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = DT_Fetch.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = DT_Fetch
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                Next


            Catch ex As Exception
                ' A parse or grid failure is reported here, and the method exits before any sheet
                ' is added.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim str_name As String = Nothing
            ' GFName is shared state and is set before either sheet-building branch.
            GFName = "DB_ExtractMonthly"

            ' No periods parsed: a new sheet is still added after the active one, and the new
            ' sheet becomes active. It is named like the result sheet and holds only a bold "No
            ' Records Found" in A1.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Cust_Name = Selected_Item
                Try
                    Cust_Name = REMOVEALPHANUMERIC(Cust_Name)
                    ' 31 is Excel's limit on sheet name length. Longer names are cut to 25
                    ' characters, and names of 26 to 31 characters are kept whole.
                    If Cust_Name.Length > 31 Then
                        Cust_Name = Cust_Name.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = Cust_Name
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = Cust_Name
                    End If
                Catch ex As Exception
                    ' Renaming throws when the name is invalid or already taken. The fallback adds
                    ' "_" and the current second to the first 25 characters, for example "..._42",
                    ' which gives at most 28 characters.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(Cust_Name, 1, 25) & "_" & Now.Second
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Cust_Name1 = Selected_Item
            Try
                Cust_Name1 = REMOVEALPHANUMERIC(Cust_Name1)
                If Cust_Name1.Length > 31 Then
                    Cust_Name1 = Cust_Name1.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Cust_Name1
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Cust_Name1
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = Mid(Cust_Name1, 1, 25) & "_" & Now.Second
            End Try
            str_name = Globals.ThisAddIn.Application.ActiveSheet.Name

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 gets the grid's header texts. The data is pasted below it, starting at A2.
            For i = 0 To (DGV_ExtractMonthly.Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_ExtractMonthly.Columns(i).HeaderText.ToString
            Next
            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A1").EntireRow.Font.Bold = True
            End With
            ' Copying without headers keeps the clipboard text to data rows only. The grid's
            ' Unicode text is tab-separated, so the paste fills one cell per grid cell.
            DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_ExtractMonthly.SelectAll()
            Dim ClipText As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(ClipText, TextDataFormat.UnicodeText)
            With Globals.ThisAddIn.Application.ActiveSheet
                ' The target ends at row RowCount + 1 because row 1 holds headers. For example, 12
                ' months across 7 columns end in row 13.
                .Range("A2" & ":" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1).Select()
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            ' Clearing the clipboard stops the grid's data from staying there after the paste.
            Clipboard.Clear()

            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before FreezePanes keeps the header row fixed while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select ()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.verticalalignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            'added to limit the columnwidth to 80 if width > 80
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select ()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    ' Wrapping lets text in a column capped at 80 continue onto extra lines
                    ' instead of being hidden.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select ()
            Next
            'end of code
            Try
                ' Columns B through G hold amounts and are right-aligned. B, C, F and G also get
                ' the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select ()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select ()
                Globals.ThisAddIn.Application.Selection.style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select ()
                Globals.ThisAddIn.Application.Selection.style = "Comma"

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
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select ()
                ' In R1C1 notation the formula is (C minus B) divided by CalcPerc, times 100. For
                ' example, B2 empty, C2 500 and CalcPerc 2000 give 25. CalcPerc is pasted in as a
                ' literal, so a zero sum gives #DIV/0!, which is blanked further down.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select ()

                Try
                    ' The fill range runs from D2 down to the last pasted month row, one row per
                    ' month.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)))
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & (DGV_ExtractMonthly.RowCount + 1)).Select ()
                ' Pasting the filled range back as values leaves fixed numbers in column D in
                ' place of formulas.
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select ()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Deleting column E shifts the closing debit and credit columns from F and G into
                ' E and F. The opening balance below is written to match this new layout.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select ()

                ' These headers overwrite the grid's own texts in D1, B1 and C1.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Percentages"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select ()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select ()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select ()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select ()
            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Rows("2:2").Select

                ' Inserting a row at 2 pushes the months down to start at row 3. The new row
                ' copies its formatting from the header row above and carries the opening balance.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select ()

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' The opening balance follows the same sign rule as the amounts. For example,
                ' "-2500.00" goes to E2 as "2500.00", and a positive value goes to F2. If
                ' OpBalance is Nothing, Contains throws and the rest of this block, including the
                ' autofit, is skipped.
                If OpBalance.Contains("-") Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select ()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance.Replace("-", "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select ()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OpBalance
                End If

                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select ()

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' Matching on the whole cell blanks only cells that are exactly the division
                ' error, which happens when CalcPerc was zero. Other cells are left as they are.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select ()
            Catch ex As Exception

            End Try
            Dim SheetDeleted As Boolean = False
            Try
                ' The sheet is dropped only when no nonblank amount was read and OpBalance is
                ' exactly the text "0.00". A value written as "0" does not match and keeps the
                ' sheet.
                If arrCust.Count = 0 And (OpBalance = "0.00") Then

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim sn As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(sn).Delete()
                    SheetDeleted = True
                End If
            Catch ex As Exception

            End Try
            ' After a delete the active sheet is a different one, so the cell selection runs only
            ' when this sheet still exists.
            If Not SheetDeleted Then
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select ()
            End If
            Try
                CheckRecordsAvailableOrNot()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Ends the progress bar on the normal path, where it already ran once, and after the outer
        ' Catch. Every earlier Exit Sub path ends it before leaving.
        EndProgressBar()
    End Sub
#End Region


End Class
