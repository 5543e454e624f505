' Exports the daily breakup of one selected ledger from Tally into a new Excel worksheet. The
' method builds an XML export request and stores it in RequestXML rather than passing it as an
' argument, then calls Response_TallyRequest to get the reply. It cleans the reply and parses the
' day periods, net amounts and closing amounts into parallel lists. It fills DGV_ExtractMonthly
' from those lists, splitting signed amounts into separate columns, then copies the grid through
' the clipboard into a new sheet and formats it. If no amount turns up at all, the new sheet is
' deleted again.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Frm_Assurance_MasterInfo

    ''' <summary>
    ''' Every exit path shown ends the progress bar started below. Most failures inside single steps
    ''' are swallowed so that later steps still run.
    ''' </summary>
    Private Sub ListOfLedgersDetails4DailyBreakup()
        ' Screen updating and alerts are switched off for the whole run. Sheet edits then do not
        ' repaint, and the sheet deletion near the end gets no confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Holds every non-empty net and closing amount from the reply. If it is still empty at the
        ' end, the ledger had no amounts and the new sheet is removed.
        Dim NettAmountColumnList As New ArrayList
        ' The grid is cleared first so that rows from an earlier run are not appended to this
        ' ledger's rows.
        DGV_ExtractMonthly.Rows.Clear()
        DGV_ExtractMonthly.DataSource = Nothing
        Try
            Call GlobalVariable1.STartProgressBar()
            Dim TallyXMLFile As String = Nothing

            RequestXML = Nothing
            Try
                ' Both radio-button branches build the same request. If neither button is checked,
                ' RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    ' The period runs from 1 April of gReMinVal to 31 March of gReMaxVal in
                    ' dd/mm/yyyy form, with literal quote characters around each date. The ledger
                    ' name is escaped so that characters such as & or < in a name cannot break the
                    ' XML.
                    RequestXML = "<ENVELOPE>" &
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
                    "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" &
"<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" &
                    "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
"</STATICVARIABLES>" &
"<REPORTNAME>Ledger Daily</REPORTNAME>" &
"</REQUESTDESC>" &
"</EXPORTDATA>" &
"</BODY>" &
                "</ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE>" &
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
        "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" &
"<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" &
        "<LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME>" &
"</STATICVARIABLES>" &
"<REPORTNAME>Ledger Daily</REPORTNAME>" &
"</REQUESTDESC>" &
"</EXPORTDATA>" &
"</BODY>" &
"</ENVELOPE>"
                End If

                ' RequestXML must already be set at this point, because the request text is not
                ' handed to Response_TallyRequest directly.
                TallyXMLFile = Nothing
                TallyXMLFile = Response_TallyRequest()

                Try
                    ' Strips every "?" from the reply. The Try absorbs the null-reference error
                    ' when the reply is Nothing.
                    TallyXMLFile = TallyXMLFile.Replace("?", "")
                Catch ex As Exception
                End Try
                ' HttpReplace runs here and again after this block. Failures in either call are
                ' ignored.
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any other error while requesting is reported as a connection error, and the
                ' method stops before any grid or sheet work.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic a string compared to Nothing is also equal to "". An empty reply
            ' therefore exits here as well.
            If TallyXMLFile = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If
            Try
                Dim inputString = TallyXMLFile
                ' Removes encoded line breaks and &quot; before parsing, so quote characters never
                ' reach the grid.
                Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Removing &quot; entities before loading means quote characters never become part
                ' of a node's InnerText.
                Dim result = pattern.Replace(inputString, "")
                TallyXMLFile = result
            Catch ex As Exception
            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow. Replacing it with a
                ' space keeps doc.Load from rejecting the text.
                TallyXMLFile = TallyXMLFile.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim doc As XmlDocument = New XmlDocument()
                Try
                    ' The reply is parsed straight from memory first. Only if that fails is
                    ' GetNewXMLFile given the text, after which the document is read from
                    ' test_Db.XML under pfFolderPath. That file is deleted near the end whichever
                    ' path was taken.
                    doc.Load(New System.IO.StringReader(TallyXMLFile))
                Catch ex As Exception
                    Call GetNewXMLFile(TallyXMLFile)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim PeriodTxt As String = ""
                Dim PeriodList As New ArrayList
                Dim DSPNETTAMTTxt As String = ""
                Dim DSPNETTAMTList As New ArrayList
                Dim DSPCLAMTTxt As String = ""
                Dim DSPCLAMTList As New ArrayList
                Dim DOCNOTxt As String = ""
                Dim DOCNOList As New ArrayList
                Dim DocTypeTxt As String = ""
                Dim DocTypeList As New ArrayList
                ' The path is absolute, so the loop runs at most once, and only when the root
                ' element is ENVELOPE.
                For Each node As XmlNode In doc.DocumentElement.SelectNodes("/ENVELOPE")
                    ' Each DSPPERIOD child becomes one grid row, so the number of periods sets the
                    ' row count below.
                    Dim childnode As XmlNodeList = node.SelectNodes("DSPPERIOD")
                    For Each cn As XmlNode In childnode
                        Try
                            PeriodTxt = cn.InnerText
                            PeriodList.Add(PeriodTxt)
                        Catch ex As Exception

                        End Try
                    Next cn
                    ' Empty amounts are still added to DSPNETTAMTList so that index n keeps
                    ' matching the nth period.
                    Dim childnode2 As XmlNodeList = node.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each cn2 As XmlNode In childnode2
                        Try
                            DSPNETTAMTTxt = cn2.InnerText
                            DSPNETTAMTList.Add(DSPNETTAMTTxt)
                            ' Blank amounts are kept in the per-row list but not in
                            ' NettAmountColumnList, so a ledger whose amounts are all blank counts
                            ' as having none.
                            If DSPNETTAMTTxt = "" Then
                            Else
                                NettAmountColumnList.Add(DSPNETTAMTTxt)
                            End If
                        Catch ex As Exception

                        End Try
                    Next cn2
                    ' Closing amounts follow the same rule: every value goes into DSPCLAMTList for
                    ' alignment, and only non-empty ones go into NettAmountColumnList.
                    Dim childnode3 As XmlNodeList = node.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each cn3 As XmlNode In childnode3
                        Try
                            DSPCLAMTTxt = cn3.InnerText
                            DSPCLAMTList.Add(DSPCLAMTTxt)
                            If DSPCLAMTTxt = "" Then
                            Else
                                NettAmountColumnList.Add(DSPCLAMTTxt)
                            End If
                        Catch ex As Exception
                        End Try
                    Next cn3

                    Dim Ledger As String
                    Dim GroupName As String
                    Dim LedgerCount As Integer
                    Ledger = Nothing
                    GroupName = Nothing
                    ' Rows are driven by the period count. If an amount list is shorter, the index
                    ' error is caught and that cell is simply left empty.
                    For index As Integer = 0 To childnode.Count - 1
                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = PeriodList(index)
                        Catch ex As Exception
                        End Try
                        Try
                            Dim Value1 As String = DSPNETTAMTList(index)
                            ' The sign chooses the column. "-1,250.00" goes to column 1 as
                            ' "1,250.00", and "1,250.00" goes to column 2. Replace removes every
                            ' hyphen, not only a leading one. Row 1 of columns B and C is later
                            ' headed NettTrans_Debit and NettTrans_Credit.
                            If Value1.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = Value1.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = Value1
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            Dim Value2 As String = DSPCLAMTList(index)
                            ' Closing amounts are split the same way: negative values go to column
                            ' 3 without the sign, all others to column 4.
                            If Value2.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(3).Value = Value2.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(4).Value = Value2
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next node
            Catch ex As Exception
                ' A parse failure aborts the run before any worksheet is added.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim WorksheetName As String = Nothing
            GFName = "LedgersWithDailyBreakUps"
            ' With no rows there is nothing to export, so the method leaves before creating a
            ' sheet.
            If DGV_ExtractMonthly.RowCount = 0 Then
                Call GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            ' The new sheet is inserted after the current one and becomes the active sheet. Every
            ' later ActiveSheet call refers to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim WorkSheetName1 As String = Selected_Item
            Try
                ' Excel limits sheet names to 31 characters. A longer cleaned name is cut to its
                ' first 25 characters.
                WorkSheetName1 = REMOVEALPHANUMERIC(WorkSheetName1)
                If WorkSheetName1.Length > 31 Then
                    WorkSheetName1 = WorkSheetName1.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName1
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName1
                End If
            Catch exx As Exception
                ' If renaming fails, for example because the name is already taken, the name is
                ' cut to 28 characters and "_" plus the current second (0–59) is added. At most
                ' that gives 28 + 1 + 2 = 31 characters, which stays within the limit.
                If WorkSheetName1.Length > 28 Then WorkSheetName1 = WorkSheetName1.Substring(0, 28)
                Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName1 & "_" & Now.Second
            End Try
            WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try

            ' Headers are written into row 1 from the grid's column header texts.
            For clms As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, clms + 1) = DGV_ExtractMonthly.Columns(clms).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", missing).EntireRow.Font.Bold = True
                ' The grid is copied without headers because row 1 already holds them. The
                ' clipboard text is tab-separated, one line per row.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()

                Dim tabString As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(tabString, TextDataFormat.UnicodeText)
                ' The target range is sized to the grid. For 5 columns and 30 rows it is "A2:E31",
                ' assuming ConvertToLetter maps 5 to E. The clipboard is overwritten by this and
                ' then cleared.
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, missing).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim ColCount As Object
            ' Autofit can make long text very wide, so any column wider than 80 is capped at 80
            ' and its text wraps instead.
            For ColCount = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColCount + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColCount + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColCount + 1).select
            Next
            Try
                ' Columns B to E hold the four amount columns. They are right-aligned and given
                ' the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception
            End Try
            Call GlobalVariable1.EndProgressBar()
            Try
                ' The temporary XML file is removed whether or not the fallback load used it. A
                ' failed delete is ignored.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                ' These two headers replace whatever grid header texts were written in B1 and C1.
                ' They name the split made from the sign of the net amounts.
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
                Globals.ThisAddIn.Application.Cells.Select
                ' Only cells whose whole content is #DIV/0! are blanked.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            Try
                ' If A and B are both empty in the first two data rows, the pasted content is
                ' treated as empty. The whole sheet is then cleared and shows "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' AutoFilter is applied from A1, so the header row gets filter buttons.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' With no non-empty amount anywhere, the sheet is deleted even though period rows
                ' were written. Alerts are off, so Excel asks for no confirmation.
                If NettAmountColumnList.Count = 0 Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim ACTIVESHEET As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(ACTIVESHEET).Delete
                    Call GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any error not handled by an inner block ends up here. It is shown as a warning, and
            ' the sheet is left as it is.
            Call GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Reached on the normal path, even though the progress bar was already ended once above.
        Call GlobalVariable1.EndProgressBar()
    End Sub


End Class
