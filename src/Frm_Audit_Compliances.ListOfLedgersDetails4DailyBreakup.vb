' Fetches one ledger's daily breakup from Tally as XML, shows it in DGV_ExtractMonthly and copies
' it into a new formatted worksheet of the active workbook. The XML request is built into
' RequestXML and sent by Response_TallyRequest. The reply is cleaned of encoded line breaks,
' quotes and control characters, then parsed into three parallel lists: periods, net amounts and
' closing amounts. Each period becomes a grid row, with each amount placed in a debit or credit
' column by its sign. The grid then reaches Excel through the clipboard and is formatted. The
' sheet is deleted again if no amount was found.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    Private Sub ListOfLedgersDetails4DailyBreakup()
        ' Screen updating and alerts are turned off first so the many Select calls below do not
        ' redraw the workbook, and so Excel prompts (such as the one on sheet deletion) are
        ' suppressed.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim listObj As New ArrayList
        ' Rows from a previous run are cleared, and the grid is unbound, because rows are later
        ' added one by one with Rows.Add, which a data-bound DataGridView does not allow.
        Me.DGV_ExtractMonthly.Rows.Clear()
        Me.DGV_ExtractMonthly.DataSource = Nothing
        Try
            Call STartProgressBar()
            Dim DBCon4tally As String = Nothing
            ' Response_TallyRequest takes no argument, so the request text is left in RequestXML
            ' before that call; resetting it here keeps an old request from being sent when
            ' neither radio button is checked.
            RequestXML = Nothing
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' Asks Tally for its Ledger Daily report with daily periodicity, net and
                    ' transaction values and no opening balance, covering 1 April of the year in
                    ' gReMinVal to 31 March of the year in gReMaxVal. The ledger name is passed
                    ' through SecurityElement.Escape so that characters such as & or < in a name
                    ' do not break the XML.
                    RequestXML = "<ENVELOPE>" _
                           & "<HEADER>" _
                           & "<TALLYREQUEST>Export Data</TALLYREQUEST>" _
                           & "</HEADER>" _
                           & "<BODY>" _
                           & "<EXPORTDATA>" _
                           & "<REQUESTDESC>" _
                           & "<STATICVARIABLES>" _
                           & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                           & "<DSPSHOWOPENING>No</DSPSHOWOPENING>" _
                           & "<DSPSHOWNETT>Yes</DSPSHOWNETT>" _
                           & "<DSPSHOWTRANS>Yes</DSPSHOWTRANS>" _
                           & "<DSPSHOWPERC>No</DSPSHOWPERC>" _
                           & "<SVPERIODICITY>Daily</SVPERIODICITY>" _
                           & "<DSPSHOWDAILY>Yes</DSPSHOWDAILY>" _
                           & "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" _
                           & "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" _
                           & "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" _
                           & "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" _
                           & "</STATICVARIABLES>" _
                           & "<REPORTNAME>Ledger Daily</REPORTNAME>" _
                           & "</REQUESTDESC>" _
                           & "</EXPORTDATA>" _
                           & "</BODY>" _
                           & "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Same request as the gateway branch; both connection modes send identical
                    ' XML.
                    RequestXML = "<ENVELOPE>" _
                           & "<HEADER>" _
                           & "<TALLYREQUEST>Export Data</TALLYREQUEST>" _
                           & "</HEADER>" _
                           & "<BODY>" _
                           & "<EXPORTDATA>" _
                           & "<REQUESTDESC>" _
                           & "<STATICVARIABLES>" _
                           & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                           & "<DSPSHOWOPENING>No</DSPSHOWOPENING>" _
                           & "<DSPSHOWNETT>Yes</DSPSHOWNETT>" _
                           & "<DSPSHOWTRANS>Yes</DSPSHOWTRANS>" _
                           & "<DSPSHOWPERC>No</DSPSHOWPERC>" _
                           & "<SVPERIODICITY>Daily</SVPERIODICITY>" _
                           & "<DSPSHOWDAILY>Yes</DSPSHOWDAILY>" _
                           & "<DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS>" _
                           & "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" _
                           & "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" _
                           & "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" _
                           & "</STATICVARIABLES>" _
                           & "<REPORTNAME>Ledger Daily</REPORTNAME>" _
                           & "</REQUESTDESC>" _
                           & "</EXPORTDATA>" _
                           & "</BODY>" _
                           & "</ENVELOPE>"
                End If
                DBCon4tally = Nothing
                ' A Nothing reply makes the Replace below throw NullReferenceException, which is
                ' swallowed; the Nothing check after this block then ends the run.
                DBCon4tally = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the reply.
                    DBCon4tally = DBCon4tally.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Only failures from the request block reach here; the bar is stopped and screen
                ' updating is restored before leaving, since the normal exit path is not reached.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic, comparing a String to Nothing is also true for an empty string, so
            ' both a missing reply and an empty reply stop here without a message.
            If DBCon4tally = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            'Remove &#13 &#10 &#13;&#10; & "
            Try
                Dim subjectString As String = DBCon4tally
                ' Removes encoded CR/LF pairs, lone CR or LF entities and &quot; entities
                ' outright, without adding a space. For example, "Cash&#13;&#10;Book" becomes
                ' "CashBook".
                Dim regexSpToSingleSp As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim replacement As String = ""
                Dim resultString As String = regexSpToSingleSp.Replace(subjectString, replacement)
                DBCon4tally = resultString
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is not allowed in XML 1.0, so it would make XmlDocument.Load fail;
                ' it is replaced by a space.
                DBCon4tally = DBCon4tally.Replace(ChrW(5), " ")
            Catch
            End Try

            Try
                Dim DBDocument As New XmlDocument 'XML document object
                Try
                    ' A direct load from the string is tried first. If the reply is still not
                    ' well-formed, GetNewXMLFile is given the text, and the document is loaded
                    ' from the fixed test_Db.XML path instead; that file is deleted near the end
                    ' of the run.
                    DBDocument.Load(New StringReader("" & DBCon4tally & ""))
                Catch ex As Exception
                    Call GetNewXMLFile(DBCon4tally)
                    DBDocument.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") 'Load XML document
                End Try

                Dim DSPPERIOD As String = ""
                Dim XMLDSPPERIOD As New ArrayList
                Dim Debitamt As String = ""
                Dim XMLDebitamt As New ArrayList
                Dim Creditamt As String = ""
                Dim XMLCreditamt As New ArrayList

                Dim XMLnodelist As XmlNodeList
                Dim XMLroot As XmlNode

                ' The absolute path only matches when the root element is ENVELOPE; with any other
                ' root nothing is collected, the grid stays empty and the run ends at the RowCount
                ' check.
                XMLnodelist = DBDocument.DocumentElement.SelectNodes("/ENVELOPE")

                For Each XMLroot In XMLnodelist

                    Dim XMLnodelistmstock As XmlNodeList
                    Dim XMLNodemstock As XmlNode

                    ' Period labels are children of ENVELOPE. Their count decides how many grid
                    ' rows are made further down.
                    XMLnodelistmstock = XMLroot.SelectNodes("DSPPERIOD")

                    For Each XMLNodemstock In XMLnodelistmstock

                        Try
                            DSPPERIOD = XMLNodemstock.InnerText
                            XMLDSPPERIOD.Add(DSPPERIOD)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim XMLnodelistmstockitem As XmlNodeList
                    Dim XMLNodemstockitem As XmlNode

                    ' Net amounts are read in document order, so index i is assumed to line up
                    ' with the i-th period. Non-empty values also go into listObj, which the end
                    ' of the method uses to tell whether the ledger had any amounts at all.
                    XMLnodelistmstockitem = XMLroot.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")

                    For Each XMLNodemstockitem In XMLnodelistmstockitem

                        Try
                            Debitamt = XMLNodemstockitem.InnerText
                            XMLDebitamt.Add(Debitamt)

                            'Code to remove the empty value from the list
                            If Debitamt = "" Then
                            Else
                                listObj.Add(Debitamt)
                            End If

                        Catch ex As Exception
                        End Try
                    Next

                    Dim XMLnodelistmstockgodown As XmlNodeList
                    Dim XMLnodemstockgodown As XmlNode

                    ' Closing amounts are collected the same way as net amounts, and also feed
                    ' listObj when non-empty.
                    XMLnodelistmstockgodown = XMLroot.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")

                    For Each XMLnodemstockgodown In XMLnodelistmstockgodown

                        Try
                            Creditamt = XMLnodemstockgodown.InnerText
                            XMLCreditamt.Add(Creditamt)

                            'Code to remove the empty value from the list
                            If Creditamt = "" Then
                            Else
                                listObj.Add(Creditamt)
                            End If

                        Catch ex As Exception
                        End Try
                    Next
                    Dim stmonth As String = Nothing 'Starting month of the Year =April 
                    Dim edmonth As String = Nothing 'Ending month of the Year=March 
                    ' One row per period. If an amount list is shorter than the period list,
                    ' indexing it throws ArgumentOutOfRangeException, which is swallowed, leaving
                    ' that row's amount cells blank.
                    For i As Integer = 0 To XMLnodelistmstock.Count - 1

                        DGV_ExtractMonthly.Rows.Add()

                        'Period
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = XMLDSPPERIOD(i)
                        Catch ex As Exception

                        End Try
                        'DBNETTRANSDEBITCREDIT
                        Try
                            ' The sign picks the column: a net value such as "-1500.00" goes to
                            ' column 1 as "1500.00", while "2300.00" goes to column 2. Every
                            ' hyphen is removed, not just a leading one.
                            Dim strDEBIT As String = CStr(XMLDebitamt(i))

                            If strDEBIT.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = strDEBIT.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = strDEBIT
                            End If
                        Catch ex As Exception

                        End Try
                        Try

                            ' Closing values follow the same sign rule, into columns 3 (negative)
                            ' and 4 (positive).
                            Dim strqty As String = CStr(XMLCreditamt(i))

                            If strqty.Contains("-") = True Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(3).Value = strqty.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(4).Value = strqty
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim sheetname As String = Nothing

            GFName = "LedgersWithDailyBreakUps"

            ' An empty grid means the reply had no periods, so no sheet is created.
            If DGV_ExtractMonthly.RowCount = 0 Then
                Call EndProgressBar()
                Exit Sub
            End If

            ' The new sheet is inserted after the active sheet and becomes the active sheet, which
            ' every later ActiveSheet call relies on.
            Dim xlNewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
            Dim stitle As String = Me.Selected_Item
            Try
                stitle = REMOVEALPHANUMERIC(stitle)
                ' Excel allows at most 31 characters in a sheet name; longer names are cut to 25.
                If stitle.Length > 31 Then
                    stitle = stitle.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = stitle
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = stitle
                End If
            Catch ex As Exception
                Try
                    ' Setting the name fails, for example, when a sheet of that name already
                    ' exists. The fallback keeps up to 28 characters and appends the current
                    ' second, so "Cash" becomes "Cash_37" at second 37.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = stitle.Substring(0, Math.Min(stitle.Length, 28)) & "_" & Now.Second
                Catch
                End Try
            End Try

            sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            'HEADERS *************************************************************************************************
            For j As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                ' Row 1 receives the grid's header texts; data rows start at row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_ExtractMonthly.Columns(j).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Header text is left out of the copy because row 1 already holds it. The selected
                ' grid is read as tab-separated Unicode text, placed on the system clipboard, and
                ' pasted into a range of exactly RowCount rows and ColumnCount columns starting at
                ' A2. The clipboard is cleared afterwards.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                Dim str As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            ' With row 2 selected, FreezePanes keeps header row 1 visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            'FORMATING *************************************************************************************************
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            'Code added to set Column Widths
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column is selected so that its width can be read through Selection.
            ' Columns wider than 80 are capped at 80 and wrapped so long text does not stretch the
            ' sheet.
            For idx = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, idx + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, idx + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, idx + 1).select
            Next

            'Seting of number format
            Try

                ' Columns B to E hold the four amount columns; they are right-aligned and given
                ' the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Call EndProgressBar()
            'Kill the test_Db.XML file if it exists in the system

            Try

                ' Removes the file that the XML fallback may have loaded, so a later run cannot
                ' read a stale copy.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
            '*******************
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").select
                ' The debit and credit headers of B1 and C1 are overwritten here, before
                ' HormoniseColName runs, so they pass through it like the other headers.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select
            Catch ex As Exception

            End Try
            '***********************

            'Convert Column names in Excel to Title Case
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            'Replace the #DIV/0! with Blank
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' Only cells whose whole content is "#DIV/0!" are blanked, because LookAt is
                ' xlWhole.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=XlLookAt.xlWhole,
                             SearchOrder:=XlSearchOrder.xlByRows,
                             MatchCase:=False,
                             SearchFormat:=False,
                             ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            'Clear the sheet if no record found - STARTS HERE
            Try
                ' When the first two columns of both rows 2 and 3 are empty, the data is treated
                ' as absent: every cell of the sheet is cleared and a single message is left in
                ' A1.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try
            'Clear the sheet if no record found - ENDS HERE

            'Auto filters
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' AutoFilter is applied to the region around A1, which is the header row and the
                ' pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            'End of Auto filters
            Try
                ' An empty listObj means every net and closing amount was blank, even if period
                ' rows were written. The new sheet is then deleted, with alerts off so Excel does
                ' not ask for confirmation.
                If listObj.Count = 0 Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim ShtName As String = Globals.ThisAddIn.Application.ActiveSheet.name
                    Globals.ThisAddIn.Application.Sheets(ShtName).Delete
                    Call EndProgressBar()
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            '-------------------------------------------------------------------------------------
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        ' Reached after both normal completion and the outer error handler, so the progress bar is
        ' always stopped before the method returns.
        Call EndProgressBar()

    End Sub

End Class
