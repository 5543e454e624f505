' Requests a daily ledger report for the ledger in Selected_Item over a span of financial years,
' parses the XML reply and writes one row per reported period into a new Excel worksheet. The
' request text is placed in RequestXML, and Response_TallyRequest returns the reply. The reply is
' cleaned of encoded line breaks, quotes and control characters and then read with XmlDocument.
' Period texts and the DSPNETTAMTA and DSPCLAMTA amounts are collected into parallel lists and
' joined by position into DGV_ExtractMonthly, which is the staging area for the sheet. The grid is
' pasted through the clipboard onto a sheet added after the active one, formatted there, and the
' sheet is deleted again when no amount text came back non-empty.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selected_Item, gReMinVal and gReMaxVal are read here but never set, so they must already
    ''' hold the ledger name and the year bounds before this runs.
    ''' </summary>
    Private Sub ListOfLedgersDetails4DailyBreakup()
        ' Screen updating and alerts stay off for the whole export. The connection-error exit and
        ' the parse-error exit turn screen updating back on before they leave.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Holds only the non-empty amount texts from both amount lists, and its count decides at
        ' the end whether the new sheet is kept or deleted.
        Dim LedgerName As New ArrayList

        ' Rows are appended with Rows.Add further down, so the grid is emptied first; otherwise
        ' rows from an earlier run would be pasted onto the new sheet as well.
        DGV_ExtractMonthly.Rows.Clear()
        DGV_ExtractMonthly.DataSource = Nothing

        Try
            STartProgressBar()
            Dim DocString As String = Nothing
            RequestXML = Nothing

            '***** This is Write Function Take the Parameter Value Based on the System Name = Name of the Document Name ****
            '***** From Details Take This Parameter Values  *****

            '--- SVFROMDATE,SVTODATE- Accepts Blank Value(Take the Current Date)
            'SVCURRENTCOMPANY- Accepts Blank Value(Take the Tally Default Company)
            'EXPLODEALL- Accepts Yes/No/Blank
            Try
                ' Both options build the same request: daily periodicity, no opening balance, and
                ' transactions and net values shown, running from 1 April of gReMinVal to 31 March
                ' of gReMaxVal, so 2022 and 2023 give 01/04/2022 to 31/03/2023.
                ' SecurityElement.Escape keeps characters such as & or < in the ledger name from
                ' breaking the XML. If neither option is checked, RequestXML is still Nothing when
                ' the request is sent.
                If Rb_TallyGateway.Checked = True Then
                    '--- Note: It is the request String XML 
                    '--- REPORTNAME Contains Which Types of Reports need to Extract 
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
                        & "<REPORTNAME>" & "Ledger Daily" & "</REPORTNAME>" _
                        & "</REQUESTDESC>" _
                        & "</EXPORTDATA>" _
                        & "</BODY>" _
                    & "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    '--- Note: It is the request String XML 
                    '--- REPORTNAME Contains Which Types of Reports need to Extract 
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
                        & "<REPORTNAME>" & "Ledger Daily" & "</REPORTNAME>" _
                        & "</REQUESTDESC>" _
                        & "</EXPORTDATA>" _
                        & "</BODY>" _
                    & "</ENVELOPE>"
                End If

                '********* Auditor Function Send XML Request to Tally ************
                DocString = Nothing
                ' Any exception raised while sending falls to the outer catch below, which reports
                ' a connection error and leaves before any parsing.
                DocString = Response_TallyRequest()

                Try
                    ' Removes every question mark in the reply, including those around an XML
                    ' declaration. If the reply is Nothing, the call throws, the error is ignored,
                    ' and the Nothing check further down ends the sub.
                    DocString = DocString.Replace("?", "")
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

            ' In Visual Basic, comparing a string to Nothing with = is also true for an empty
            ' string, so an empty reply exits here too.
            If DocString = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim Staring As String = DocString
                ' Encoded line breaks and &quot; are removed from the whole response, so quotes
                ' inside a ledger or period text never reach the grid.
                Dim replace As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim stripped As String = replace.Replace(Staring, "")
                DocString = stripped
            Catch ex As Exception

            End Try

            '****************** function to replace the Special character to space (for ASCII code : 05)
            Try
                ' Character code 5 is not allowed in XML 1.0 text, so leaving it in would make
                ' XmlDocument.Load reject the reply.
                DocString = DocString.Replace(Chr(5), " ")

            Catch ex As Exception

            End Try

            '*********** new code for reading the xml file 22-04-2023
            Try
                Dim XMLFP As XmlDocument = New XmlDocument()
                ' With no resolver, external DTDs or entities named in the reply are not fetched
                ' during Load.
                XMLFP.XmlResolver = Nothing
                Try
                    XMLFP.Load(New StringReader(DocString))
                Catch ex As Exception
                    ' When the text fails to parse, GetNewXMLFile is given it and the document is
                    ' reloaded from test_Db.XML in the T_CAAT folder under pfFolderPath. That file
                    ' is removed near the end once the sheet is filled, and a failure of this
                    ' second load falls to the parse-error catch.
                    GetNewXMLFile(DocString)
                    XMLFP.Load(pfFolderPath & "\WINCER\" & "T_CAAT\" & "test_Db.XML")
                End Try
                Dim DetailsDSPPeriod As String = ""
                Dim ListDetailsDSPPeriod As New ArrayList
                Dim D1 As String = ""
                Dim ListD1 As New ArrayList
                Dim D2 As String = ""
                Dim ListD2 As New ArrayList

                '<?xml version="1.0" encoding="utf-16" standalone="yes"?>

                'DSPPeriod>For the Period from 01/04/2022 to 30/09/2023</DSPPeriod>
                '01/04/2022 - 30/09/2023

                Dim AllNodes As XmlNodeList = XMLFP.DocumentElement.SelectNodes("/ENVELOPE")

                ' The absolute path /ENVELOPE yields at most the root element, so this loop runs
                ' at most once and the lists stay aligned with the period index. If the root has
                ' another name, nothing is collected, the grid stays empty, and the sub ends
                ' before a sheet is created.
                For Each AllNode As XmlNode In AllNodes '--- From Root Node First Child Node

                    '*************** For the Period from 01/04/2022 to 30/09/2023
                    Dim DSPPeriod As XmlNodeList = AllNode.SelectNodes("DSPPERIOD") '--- Below First Child Node
                    ' Each DSPPERIOD child of the root becomes one output row, in document order.
                    For Each RowNode As XmlNode In DSPPeriod
                        Try
                            DetailsDSPPeriod = RowNode.InnerText
                            ListDetailsDSPPeriod.Add(DetailsDSPPeriod)

                        Catch ex As Exception

                        End Try

                    Next '--- DSPPeriod

                    '******************** Debit

                    'DSPACCINFO/DSPNETTAMT/DSPNETTAMTA


                    Dim NettTrans_Debit As XmlNodeList = AllNode.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA") '--- Below First Child Node
                    ' Empty amount texts are still added to ListD1 so that position i keeps
                    ' matching the i-th period. Only LedgerName skips them, and ListD2 below
                    ' follows the same rule.
                    For Each RowNode As XmlNode In NettTrans_Debit
                        Try
                            D1 = RowNode.InnerText
                            ListD1.Add(D1)

                            If D1 = "" Then
                            Else
                                LedgerName.Add(D1)
                            End If

                        Catch ex As Exception

                        End Try

                    Next '--- NettTrans_Debit

                    '******************* Credit
                    'DSPACCINFO/DSPCLAMT/DSPCLAMTA

                    Dim NettTrans_Credit As XmlNodeList = AllNode.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA") '--- Below First Child Node
                    For Each RowNode As XmlNode In NettTrans_Credit
                        Try
                            D2 = RowNode.InnerText
                            ListD2.Add(D2)

                            If D2 = "" Then
                            Else
                                LedgerName.Add(D2)
                            End If

                        Catch ex As Exception

                        End Try

                    Next '--- NettTrans_Credit
                    '*********** End
                    Dim b As String = Nothing
                    ' Rows are driven by the period count. If an amount list is shorter, ListD1(i)
                    ' or ListD2(i) throws and the error is caught, so that row keeps its period
                    ' text and leaves those amount cells blank.
                    For i As Integer = 0 To DSPPeriod.Count - 1

                        DGV_ExtractMonthly.Rows.Add()
                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = ListDetailsDSPPeriod(i)
                        Catch ex As Exception

                        End Try

                        Try
                            b = CStr(ListD1(i))
                            ' The sign decides the column: "-1500.00" goes into column 1 as
                            ' "1500.00", while "1500.00" goes into column 2. The second list fills
                            ' columns 3 and 4 the same way. Replace removes every hyphen in the
                            ' text, not just a leading one.
                            If b.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = b.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = b
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            b = CStr(ListD2(i))
                            If b.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(3).Value = b.Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(4).Value = b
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
            Dim GFolder As String = Nothing
            GFName = "LedgersWithDailyBreakUps"
            ' Zero rows means there was no ENVELOPE root or no DSPPERIOD node, and the sub ends
            ' without adding a sheet.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                Exit Sub
            End If
            ' Worksheets.Add makes the new sheet active, so every ActiveSheet reference that
            ' follows addresses it.
            Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ws7 As String = Selected_Item

            Try
                ws7 = REMOVEALPHANUMERIC(ws7)


                ' Excel limits sheet names to 31 characters, and a longer name is cut to its first
                ' 25. Any rename failure, such as a name another sheet already uses, goes to the
                ' catch, which keeps 25 characters and appends an underscore and the current
                ' second, for example "Cash_42".
                If ws7.Length > 31 Then
                    ws7 = ws7.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ws7
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ws7
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = Microsoft.VisualBasic.Left(ws7, 25) & "_" & Now.Second
            End Try

            GFolder = Globals.ThisAddIn.Application.ActiveSheet.Name

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            'Extracting the values to excel sheet
            Dim iX As Integer
            ' Header texts are written straight into row 1, which is why the clipboard copy below
            ' is set to leave headers out.
            For iX = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iX + 1) = DGV_ExtractMonthly.Columns(iX).HeaderText.ToString()
            Next

            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A1").EntireRow.Font.Bold = True
                'Clipboard Macro

                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()
                ' The whole grid is copied as tab-separated Unicode text through the system
                ' clipboard. Whatever the user had on the clipboard is overwritten, and the
                ' clipboard is cleared after the paste.
                Dim ctnts22 = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(ctnts22, TextDataFormat.UnicodeText)
                ' The target starts at A2 and ends at row RowCount + 1, so 12 grid rows land in
                ' rows 2 through 13 under the header.
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1).Select()
                .Paste()
                Clipboard.Clear()


            End With
            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes pins the header row so it stays visible
            ' while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            'for wrap with multiple columns
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .font.bold = True
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            'to adjust width
            Dim iy As Object
            ' Each used column that is wider than 80 after autofit is capped at 80 and set to
            ' wrap, so long period texts grow taller instead of wider.
            For iy = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iy + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then : Globals.ThisAddIn.Application.Selection.ColumnWidth = 80 : Globals.ThisAddIn.Application.ActiveSheet.cells(1, iy + 1).entirecolumn.WrapText = True : End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iy + 1).select()
            Next
            Try
                ' Columns B to E receive the amount cells, so they are right-aligned and given the
                ' built-in Comma number style.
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

            EndProgressBar()

            Try
                ' The fallback file from the parse step is removed here whether or not the parse
                ' actually used it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\" & "T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\" & "T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' These two labels overwrite the headers taken from grid columns 1 and 2, and
                ' HormoniseColName and HormoniseWorksheetName run on the sheet afterwards.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Debit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NettTrans_Credit"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            'Hormonise colnames
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            '#DIV/0!
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selecting Cells on the application selects every cell of the active sheet, so
                ' the whole-cell #DIV/0! replacement covers the entire new sheet.
                Globals.ThisAddIn.Application.Cells.Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            'Delete  records if no data found
            Try
                ' When the first two cells of rows 2 and 3 all read as Nothing, the whole grid
                ' A1:XFD1048576 is cleared and only a "No Records Found" note is left.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            '********************* 11-08-2023
            '****** If there is no Data (No Debit   Credit  Leadger ) it will delete the sheet 

            Dim SheetDeleted As Boolean = False
            Try
                ' LedgerName is empty when every amount text was empty, even if period rows were
                ' written. The sheet is then deleted with alerts off, so Excel asks for no
                ' confirmation, and SheetDeleted keeps the final selection from touching whichever
                ' sheet becomes active after the delete.
                If LedgerName.Count = 0 Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim ActiveSheetName1 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(ActiveSheetName1).Delete
                    SheetDeleted = True
                    Exit Try
                End If
            Catch ex As Exception

            End Try
            If Not SheetDeleted Then
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            End If

            '********************* End *************************************

        Catch ex As Exception

            ' Errors that no inner block caught land here. EndProgressBar runs again after the Try
            ' on every path that reaches the end of the sub.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()

    End Sub




End Class
