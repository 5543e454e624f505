' Builds an Excel worksheet of daily Cash ledger figures fetched from Tally through its XML export
' interface, from inside an Excel add-in form. The one method sends a Ledger Daily export request
' through the shared GlobalVariable1 fields, cleans the text reply and parses it into an
' XmlDocument. It then fans the period, nett and closing amounts into the DGV_ExtractMonthly grid,
' splitting each amount by its minus sign into two columns. The grid is copied through the
' clipboard into a new sheet after the active one, which is formatted, filtered on column E to
' drop rows, and saved with the workbook. The Finally block removes the temporary XML file
' whenever the main Try is left, including its early returns.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; all output goes into a new sheet of the active
    ''' workbook, and each failure path ends the progress bar before leaving.
    ''' </summary>
    Public Sub LM_NegativeCashReports()
        ' Screen updating and alerts stay off for the whole run; screen updating is switched back
        ' on only in the connection and parsing error branches.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim arr As New ArrayList
        ' Clearing the grid first matters because its RowCount later decides between the data
        ' sheet and the "No Records Found" sheet.
        DGV_ExtractMonthly.Rows.Clear()
        Try
            ' https://help.tallysolutions.com/docs/Tally.ERP9/XML_integration/Integration_Methods_and_Formats/Import_Data.htm
            GlobalVariable1.STartProgressBar()

            Dim AllData As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Dim NettTFromAllData As String = "YES"
            Dim NettTFromStockSummary As String = "YES"

            Try
                ' Asks Tally's Export Data service for the Ledger Daily report of the ledger named
                ' Cash, in XML, broken up daily, with nett and transaction totals shown and
                ' opening balances hidden. Response_TallyRequest takes no argument, so the request
                ' must be placed in the shared RequestXML field before the call.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWNETT>Yes</DSPSHOWNETT><DSPSHOWTRANS>Yes</DSPSHOWTRANS><DSPSHOWPERC>No</DSPSHOWPERC><SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><LEDGERNAME>Cash</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                AllData = Nothing
                AllData = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every question mark is stripped from the reply. A Nothing reply makes
                    ' Replace throw, which is ignored here, so AllData stays Nothing for the check
                    ' below.
                    AllData = AllData.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Only failures of the request itself land here: the user sees the connection
                ' error and nothing is written to the workbook.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB an empty string also equals Nothing, so both a missing and an empty reply stop
            ' the run quietly here.
            If AllData = Nothing Then
                GlobalVariable1.EndProgressBar()
                Return
            End If

            Try
                Dim input As String = AllData
                ' Removes encoded line breaks and &quot; entities from the raw text, so multi-line
                ' values arrive as single lines and quotes vanish from the parsed text.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regex.Replace(input, "")

                AllData = result
            Catch ex As Exception

            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space to let the document parse.
                AllData = AllData.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xmlDocSTK As New XmlDocument
                Try
                    xmlDocSTK.Load(New StringReader(AllData))
                Catch ex As Exception
                    ' If the text will not parse in memory, it is loaded from the file at this
                    ' path instead. That file is deleted further down, when the run ends.
                    GetNewXMLFile(AllData)
                    xmlDocSTK.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try

                Dim DSPPERIODA As String = ""
                Dim DSPPERIODAALL As New ArrayList
                Dim DSPNETTAMTA As String = ""
                Dim DSPNETTAMTAALL As New ArrayList
                Dim DSPCLAMTA As String = ""
                Dim DSPCLAMTAALL As New ArrayList
                Dim BILLCLTO As String = ""
                Dim BILLCLTOALL As New ArrayList
                ' The absolute path /ENVELOPE matches only a root element of that name, so this
                ' loop runs at most once. Any other root adds no rows and leads to the "No Records
                ' Found" sheet.
                Dim exportslssumry As XmlNodeList = xmlDocSTK.DocumentElement.SelectNodes("/ENVELOPE")
                For Each EnvNode As XmlNode In exportslssumry
                    ' DSPPERIOD, DSPNETTAMTA and DSPCLAMTA are gathered into three parallel lists
                    ' in document order. Row j of the grid pairs the j-th entry of each list, so
                    ' one element missing from a list shifts every later amount onto the wrong
                    ' period.
                    Dim DSPPERIOD As XmlNodeList = EnvNode.SelectNodes("DSPPERIOD")
                    For Each dsPP As XmlNode In DSPPERIOD
                        Try
                            DSPPERIODA = dsPP.InnerText
                            DSPPERIODAALL.Add(DSPPERIODA)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSPNETTAMT As XmlNodeList = EnvNode.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each dsPP As XmlNode In DSPNETTAMT
                        Try
                            DSPNETTAMTA = dsPP.InnerText
                            DSPNETTAMTAALL.Add(DSPNETTAMTA)
                            ' Empty amounts are still kept in DSPNETTAMTAALL to hold list
                            ' positions; only non-empty ones also go into arr.
                            If DSPNETTAMTA = "" Then
                            Else
                                arr.Add(DSPNETTAMTA)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ' Closing amounts are gathered the same way as nett amounts, with empty values
                    ' kept for alignment.
                    Dim DSPCLAMT As XmlNodeList = EnvNode.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each dsPP As XmlNode In DSPCLAMT
                        Try
                            DSPCLAMTA = dsPP.InnerText
                            DSPCLAMTAALL.Add(DSPCLAMTA)
                            If DSPCLAMTA = "" Then
                            Else
                                arr.Add(DSPCLAMTA)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    Dim dblBILLCLTO As String = Nothing
                    Dim sname As String = Nothing
                    ' The row count comes from the number of period nodes. When an amount list is
                    ' shorter, the index throws, the error is swallowed and that cell stays blank.
                    For j As Integer = 0 To DSPPERIOD.Count - 1
                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            ' Column 0 gets the period text exactly as Tally sent it.
                            DGV_ExtractMonthly.Rows.Item(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = DSPPERIODAALL(j)
                        Catch ex As Exception

                        End Try
                        Try
                            Dim tallybal As String = DSPNETTAMTAALL(j)
                            ' Any minus sign sends the value to column 1 with every "-" removed,
                            ' else it goes to column 2. For example "-1,250.00" becomes "1,250.00"
                            ' in column 1, while "980.00" lands in column 2.
                            If tallybal.Contains("-") Then
                                DGV_ExtractMonthly.Rows.Item(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = tallybal.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows.Item(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = tallybal
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            Dim tallybal As String = DSPCLAMTAALL(j)
                            ' Closing amounts split the same way into columns 3 and 4; column 4
                            ' becomes sheet column E, which the later filter tests.
                            If tallybal.Contains("-") Then
                                DGV_ExtractMonthly.Rows.Item(DGV_ExtractMonthly.RowCount - 1).Cells(3).Value = tallybal.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows.Item(DGV_ExtractMonthly.RowCount - 1).Cells(4).Value = tallybal
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                ' Parse or grid errors end the run here. Returning from inside the Try still runs
                ' the Finally block, so the temporary file is removed.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            Dim GSName As String = Nothing
            GlobalVariable1.GFName = "LedgersWithDailyBreakUps"
            ' No periods found: an empty sheet carrying only a "No Records Found" marker is
            ' produced instead of a report.
            If DGV_ExtractMonthly.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                ' Worksheets.Add with only its After argument puts the new sheet right after the
                ' active one and makes it active; every later ActiveSheet call relies on that.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim RepName As String = "NegativeCashReports"
                Try
                    ' Names over Excel's 31-character sheet limit are cut to 25 so the "Mst_"
                    ' prefix still fits: a 40-character cleaned name would give a 29-character
                    ' sheet name.
                    RepName = GlobalVariable1.REMOVEALPHANUMERIC(RepName)
                    If RepName.Length > 31 Then
                        RepName = RepName.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & RepName
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & RepName
                    End If
                Catch ex As Exception
                    ' If the rename fails, for example because the name is already taken, the
                    ' current second (0 to 59) is appended to make it distinct.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & RepName & "_" & Now.Second
                End Try
                ' A1:XFD1048576 covers every cell of a modern worksheet, so the whole sheet is
                ' cleared before the marker is written.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                ' This Return still runs the Finally block, but it skips the last EndProgressBar,
                ' which was already called at the top of this branch.
                Return
            End If
            ' Same sheet creation and naming as the empty branch above.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Wb_Name As Object
            Dim RepName123 As String = "NegativeCashReports"
            Try
                RepName123 = GlobalVariable1.REMOVEALPHANUMERIC(RepName123)
                If RepName123.Length > 31 Then
                    RepName123 = RepName123.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & RepName123
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & RepName123
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & RepName123 & "_" & Now.Second
            End Try
            GSName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 takes the grid's header texts; Excel cells are 1-based, so grid column i goes
            ' to sheet column i + 1.
            For i As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_ExtractMonthly.Columns(i).HeaderText.ToString
            Next
            Wb_Name = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With Wb_Name
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The clipboard copy leaves out headers because row 1 is already written; the grid
                ' then supplies one tab-separated text line per row.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                Dim dataObj As DataObject = DGV_ExtractMonthly.GetClipboardContent()
                Dim strData As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(strData, TextDataFormat.UnicodeText)
                ' The paste target runs from row 2 down to RowCount + 1, so 30 grid rows fill
                ' sheet rows 2 to 31 below the header.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(Wb_Name)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the rows above it, keeping the
            ' header visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Any column wider than 80 after autofit is capped at 80 and set to wrap text, so long
            ' period text grows row height instead of width.
            For h As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).select()
            Next
            Try
                ' Columns B to E hold the amounts: whole columns are right-aligned and given the
                ' Comma number style. Any failure, such as a missing style, is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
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
            ' The progress bar ends here, before the header renames, filtering and saving that
            ' follow.
            GlobalVariable1.EndProgressBar()
            Try
                ' These two headers overwrite the grid's texts: B holds the minus-signed nett
                ' amounts and C the unsigned ones.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            Try
                ' Runs only after B1 and C1 are renamed; errors from either call are ignored.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' Only cells whose entire value is #DIV/0! are emptied, because xlWhole leaves
                ' partial matches alone.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!",
                   Replacement:="", LookAt:=Excel.XlLookAt.xlWhole,
                   SearchOrder:=Excel.XlSearchOrder.xlByRows,
                   MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            Try
                If 3 > 0 Then
                    ' UsedRange counts the header row too, so 31 used rows select rows "2:31".
                    Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rowcount & "").Select()
                    ' Field 5 is column E within A:E, and the criterion "=" shows only blank
                    ' cells. Since E holds only unsigned closing amounts, the visible rows are
                    ' those whose closing amount carried a minus sign or was missing.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$E$" & rowcount & "").AutoFilter(Field:=5, Criteria1:="=", Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)
                    ' With the filter active, Excel deletes only the visible rows of the
                    ' selection. Blank-E rows are removed, and rows with a value in column E
                    ' remain.
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' ShowAllData unhides the remaining rows, and the workbook is then saved with
                    ' alerts still off.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                End If
            Catch ex As Exception

            End Try
            ' If A2, B2, A3 and B3 are all empty, the filter removed every data row, so the sheet
            ' is reset to the same marker as the empty-grid branch.
            Try
                'Adding No Records Found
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
                ' Calling AutoFilter with no arguments toggles it on the region around A1. When
                ' the column E filter is still in place this removes it; otherwise it adds filter
                ' drop-downs.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Try
                ' The temporary file exists only if the fallback load wrote it (or an earlier run
                ' left it behind). Deleting it here covers every return inside the Try, and any
                ' error is ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
        End Try
        ' Reached only when no Return was taken, including after the outer Catch.
        GlobalVariable1.EndProgressBar()

    End Sub

End Class
