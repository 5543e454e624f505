' Builds a monthly summary sheet in the active Excel workbook for the ledger named in
' Selected_Item, covering the span between the two date pickers. It sends an XML export request
' through the RequestXML field and parses the response into parallel lists of periods, net amounts
' and closing amounts. It then fills DGV_ExtractMonthly with one row per period, splitting each
' signed amount into two columns by its minus sign. The grid is pasted through the clipboard onto
' a new worksheet, where a percentage column built from the CalcPerc total, an opening balance row
' and formatting are added. Every early exit ends the progress bar first, and the final sheet name
' is appended to Ary_SelectedWorkSheetNames.
Partial Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

    Private Sub Extract_Monthly_Reports()
        ' Screen updating and alerts stay off for the whole run. Only the connection failure, the
        ' parse failure and the outer catch turn screen updating back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is dropped before Rows.Clear because a DataGridView refuses to clear
        ' rows while it is data-bound.
        DGV_ExtractMonthly.DataSource = Nothing
        DGV_ExtractMonthly.Rows.Clear()

        Try
            STartProgressBar()
            Dim RegResponse As String = Nothing
            RequestXML = Nothing
            Try

                ' Dates are written as day/month/year with no zero padding and wrapped in literal
                ' quote characters, so day 5 of month 3 becomes "5/3/" plus the year. The ledger
                ' name goes through SecurityElement.Escape so that characters such as & or < in it
                ' cannot break the XML.
                RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC>" & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>YES</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS><DSPSHOWPERC>YES</DSPSHOWPERC><SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & Chr(34) & "</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" & "</STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC>" & "</EXPORTDATA></BODY></ENVELOPE>"

                RegResponse = Nothing
                ' No argument is passed here, so the request reaches this call only through the
                ' RequestXML field set just above. Any exception raised in this block is reported
                ' as a connection error and ends the method.
                RegResponse = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the response before it is parsed.
                    RegResponse = RegResponse.Replace("?", "")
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

            ' In VB, comparing a String with = Nothing is true for both Nothing and "", so an
            ' empty reply also stops here without a message.
            If RegResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim strinput As String = RegResponse
                ' Strips encoded line breaks and &quot; entities so they do not end up in the
                ' InnerText values read below.
                Dim r As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim output As String = r.Replace(strinput, "")
                RegResponse = output
            Catch ex As Exception

            End Try

            Try
                Dim XD As Xml.XmlDocument = New Xml.XmlDocument()
                Try
                    ' The response is parsed in memory first. If that fails, GetNewXMLFile is
                    ' given the text and the document at the test_Db.XML path is loaded instead;
                    ' that same file is deleted once the sheet has been built.
                    XD.Load(New IO.StringReader(RegResponse))
                Catch ex As Exception
                    GetNewXMLFile(RegResponse)
                    XD.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim str_periods As String = ""
                Dim ary_periods As New ArrayList()
                Dim str_netDebit As String = ""
                Dim ary_netDebit As New ArrayList()
                Dim str_netCredit As String = ""
                Dim ary_netCredit As New ArrayList()
                Dim str_DebitTrans As String = ""
                Dim ary_DebitTrans As New ArrayList()
                Dim Str_CreditTrans As String = ""
                Dim Ary_CreditTrans As New ArrayList()
                Dim str_percentage As String = ""
                Dim ary_percentage As New ArrayList()
                Dim str_closing As String = ""
                Dim ary_closing As New ArrayList()
                ' CalcPerc is reset here because it is a field that the percentage formula reads
                ' later. It must hold only this ledger's total.
                CalcPerc = 0
                ' The XPath is absolute, so this loop runs at most once, for a root element named
                ' ENVELOPE. The child paths below are relative to that root.
                For Each BD As Xml.XmlNode In XD.DocumentElement.SelectNodes("/ENVELOPE")

                    Dim PRDList As Xml.XmlNodeList = BD.SelectNodes("DSPPERIOD")
                    For Each PRD As Xml.XmlNode In PRDList
                        Try
                            str_periods = PRD.InnerText
                            ary_periods.Add(str_periods)

                        Catch ex As Exception

                        End Try

                    Next

                    For Each NetD As Xml.XmlNode In BD.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                        Try
                            str_netDebit = NetD.InnerText
                            ary_netDebit.Add(str_netDebit)
                            ' The string is added to the list before CInt runs. A value CInt
                            ' cannot convert therefore still gets a grid cell but is left out of
                            ' the total. CInt rounds fractions, so "120.6" adds 121.
                            CalcPerc = CalcPerc + CInt(str_netDebit)
                        Catch ex As Exception

                        End Try
                    Next

                    For Each NetC As Xml.XmlNode In BD.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                        Try
                            str_netCredit = NetC.InnerText
                            ary_netCredit.Add(str_netCredit)

                        Catch ex As Exception

                        End Try
                    Next
                    Dim ConvStr_DebitTrans As String = Nothing
                    Dim ConvStr_CreditTrans As String = Nothing

                    ' One grid row is added for each DSPPERIOD node, and the lists are read by the
                    ' same index. When a list is shorter than the period list, the out-of-range
                    ' read is caught and that cell stays blank.
                    For inc = 0 To PRDList.Count - 1


                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = ary_periods(inc)
                        Catch ex As Exception

                        End Try
                        Try
                            Dim StrNetDebit As String = ary_netDebit(inc)
                            ' A net amount with a minus sign goes into column 1 with the sign
                            ' removed, and any other goes into column 2. So "-300" shows as 300 in
                            ' column 1, and "450" shows in column 2.
                            If StrNetDebit.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = StrNetDebit.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = StrNetDebit
                            End If


                        Catch ex As Exception

                        End Try

                        Try
                            Dim StrNetCredit As String = ary_netCredit(inc)

                            ' Closing amounts use the same split, into columns 5 and 6.
                            If StrNetCredit.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = StrNetCredit.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = StrNetCredit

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
            GFName = "DB_ExtractMonthly"

            Dim sheetname As String = Nothing
            ' With no rows there is nothing to export, so no worksheet is created.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                Exit Sub
            End If
            Dim xlWorkSheet2 As Object
            ' Passing the active sheet as the After argument inserts the new sheet right after it,
            ' and Excel makes the new sheet active. Every later ActiveSheet reference relies on
            ' that.
            xlWorkSheet2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add( _
                System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), _
                System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            Dim XSht_GFName As String = "DB_ExtractMonthly"
            Try

                ' If the rename fails, the sheet keeps Excel's default name. The name captured
                ' next is the one used later to delete the sheet if it turns out empty.
                Dim ChName As String = ListOfSheetNames(XSht_GFName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ChName
            Catch

            End Try

            sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Delimiters()
            Catch ex As Exception

            End Try


            ' Row 1 takes the grid's header texts, one column per grid column.
            For colhead = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colhead + 1) = DGV_ExtractMonthly.Columns(colhead).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                Dim text As String

                ' Headers are left out of the copy because row 1 is already filled. The text is
                ' pasted from A2 down to row RowCount+1, so 12 grid rows fill rows 2 through 13.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                text = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(text, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim max_width_column As Object
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
            ' period or text values do not stretch the sheet.
            For max_width_column = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, max_width_column + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, max_width_column + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, max_width_column + 1).select()
            Next
            Try

                ' At this point the sheet still has the grid's layout. B through G hold amounts
                ' and are right-aligned, and the signed pairs B:C and F:G get the Comma style.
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
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' In R1C1 notation, at column D, RC[-1] is C and RC[-2] is B, and CalcPerc is
                ' written into the formula as a literal. With B=200, C=500 and CalcPerc=1000, D
                ' shows (500-200)/1000*100 = 30. A CalcPerc of 0 gives #DIV/0!, which is cleared
                ' further down.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/" & CalcPerc & "*100"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13"))
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D13").Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' Pasting values over the filled range replaces the formulas with their results,
                ' so column D holds plain numbers from here on.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Deleting column E shifts the closing-amount pair from F:G to E:F. The opening
                ' balance below is written against that shifted layout.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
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

                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                GettingOpbalance()
            Catch ex As Exception

            End Try

            Try
                ' A new row 2 is inserted for the opening balance, pushing every period row down
                ' by one. OpBalance is read after GettingOpbalance has run. If Contains throws,
                ' the row keeps only its label.
                Globals.ThisAddIn.Application.Rows("2:2").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Opening Balance"
                ' The same sign rule as the closing amounts applies here: a negative balance goes
                ' to E without its minus sign, and any other value goes to F.
                If OpBalance.Contains("-") = True Then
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
                Globals.ThisAddIn.Application.Cells.Select()
                ' Only cells whose whole content matches #DIV/0! are blanked, which removes the
                ' results of a zero CalcPerc.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole,
                                                                   SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            Try
                Dim strA3 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value
                Dim strA4 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A4").Value
                Dim strA5 As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A5").Value

                ' After the row insert, A3 through A5 are the first three period cells. If all
                ' three are blank, the new sheet is deleted, and the ledger is not added to the
                ' name lists.
                If strA3 = "" And strA4 = "" And strA5 = "" Then

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(sheetname & "").Delete()
                    EndProgressBar()
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            Dim getSelectedItem As String = Selected_Item
            ' The ledger name is recorded in both lists before the sheet is renamed, so these
            ' lists hold the original name, not the sheet name.
            Ary_MonthlyLedName.Add(Selected_Item)
            Ary_MonthlyLedNameExp.Add(Selected_Item)
            Try

                getSelectedItem = REMOVEALPHANUMERIC(getSelectedItem)
                ' Excel sheet names are limited to 31 characters. Longer names are cut to their
                ' first 25, and shorter ones are used as they are.
                If getSelectedItem.Length > 31 Then
                    getSelectedItem = getSelectedItem.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = getSelectedItem
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = getSelectedItem
                End If
            Catch ex As Exception
                ' If the rename is rejected, for example because another sheet already uses that
                ' name, the current second is appended, such as "Cash_42". If this also fails, the
                ' outer catch reports it.
                Globals.ThisAddIn.Application.ActiveSheet.Name = getSelectedItem & "_" & Now.Second
            End Try
            Dim xlSteSheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The name read back from the sheet is the one Excel actually kept, which may differ
            ' from the ledger name recorded above.
            Ary_SelectedWorkSheetNames.Add(xlSteSheetname)
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any error not caught earlier ends up here. This path restores both screen updating
            ' and alerts before the method ends.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
    End Sub
End Class
