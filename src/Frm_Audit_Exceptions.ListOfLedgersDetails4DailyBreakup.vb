' Fetches a daily ledger report for the ledger in Selected_Item from Tally as XML and loads it
' into the DGV_ExtractMonthly grid. It then copies that grid into a new worksheet of the active
' Excel workbook and formats the sheet. RequestXML is filled in just before Response_TallyRequest
' is called, and that call's reply text is cleaned, parsed and matched by position into grid rows.
' The grid is moved to the sheet through the clipboard. The sheet is deleted again if the reply
' held no non-empty amount at all.
Imports System.Collections
Imports System.IO
Imports System.Media
Imports System.Text.RegularExpressions
Imports System.Xml
Imports WINCER_PF
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop


Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as one pass: request, clean, parse, fill grid, build sheet, format. Each early Return
    ''' ends the progress bar first; the two error handlers below also switch ScreenUpdating back
    ''' on.
    ''' </summary>
    Private Sub ListOfLedgersDetails4DailyBreakup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Collects only non-empty net and closing amounts; its count alone decides at the end
        ' whether the new sheet is kept or deleted.
        Dim suspensedata As New ArrayList
        ' The grid is emptied first so rows from an earlier run are not added to this run's
        ' output.
        DGV_ExtractMonthly.Rows.Clear()
        DGV_ExtractMonthly.DataSource = Nothing
        Try
            STartProgressBar()
            Dim Str As String = Nothing
            RequestXML = Nothing

            Try
                ' The period runs from 1 April of year gReMinVal to 31 March of year gReMaxVal.
                ' The ledger name is escaped so characters such as & or < cannot break the XML.
                ' Both branches build the same text; if neither button is checked, RequestXML
                ' stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWNETT>Yes</DSPSHOWNETT><DSPSHOWTRANS>Yes</DSPSHOWTRANS><DSPSHOWPERC>No</DSPSHOWPERC><SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWNETT>Yes</DSPSHOWNETT><DSPSHOWTRANS>Yes</DSPSHOWTRANS><DSPSHOWPERC>No</DSPSHOWPERC><SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If
                Str = Nothing
                ' If the reply is Nothing, Replace throws; that is swallowed here, and the empty
                ' check below then returns.
                Str = Response_TallyRequest()
                Try
                    Str = Str.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any failure while requesting ends the stage here, before the grid or workbook
                ' are touched.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In VB a string compared with Nothing is also equal when it is "", so an empty reply
            ' returns here too.
            If Str = Nothing Then
                EndProgressBar()
                Return
            End If

            Try
                Dim input As String = Str
                ' Removes encoded CR/LF entity sequences and &quot; entities, so quote characters
                ' vanish from the text values as well. The pair form is listed first so
                ' "&#13;&#10;" is removed as one match.
                Dim regexSubstitution = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result1 As String = regexSubstitution.Replace(input, "")
                Str = result1
            Catch ex As Exception

            End Try

            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so Load would
                ' reject the text without this replacement.
                Str = Str.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim Xd As New XmlDocument
                ' If loading from memory fails, GetNewXMLFile is given the text and the document
                ' is read from test_Db.XML instead. That file is deleted near the end. A second
                ' failure reaches the outer handler and shows its message.
                Try
                    Xd.Load(New StringReader(Str))
                Catch ex As Exception
                    GetNewXMLFile(Str)
                    Xd.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim varDSPPeriod As String = ""
                Dim RecordsBrassCateg As New ArrayList
                Dim strNettAmt As String = ""
                Dim NettAmt As New ArrayList
                Dim strDrStockNettAmt As String = ""
                Dim DrStockNettAmt As New ArrayList
                Dim strCrStockNettAmt As String = ""
                Dim CrStockNettAmt As New ArrayList
                Dim strOpBrassCurr1 As String = ""
                Dim OpBrassCurr As New ArrayList

                ' The path is absolute from the root, so this yields at most the root ENVELOPE.
                ' The lists below read its direct children.
                Dim Xn As XmlNodeList = Xd.DocumentElement.SelectNodes("/ENVELOPE")

                For Each xN1 As XmlNode In Xn


                    ' Each DSPPERIOD becomes one grid row. Rows are built by position: the nth
                    ' period is paired with the nth net amount and the nth closing amount.
                    Dim xn11 As XmlNodeList = xN1.SelectNodes("DSPPERIOD")
                    For Each xnN111 As XmlNode In xn11
                        Try
                            varDSPPeriod = xnN111.InnerText
                            RecordsBrassCateg.Add(varDSPPeriod)
                        Catch ex As Exception

                        End Try
                    Next


                    ' Empty amounts are still added to NettAmt so positions stay aligned with the
                    ' periods. Continue For only keeps them out of suspensedata.
                    Dim xn1111 As XmlNodeList = xN1.SelectNodes("DSPACCINFO/DSPNETTAMT/DSPNETTAMTA")
                    For Each xnN1112 As XmlNode In xn1111
                        Try
                            strNettAmt = xnN1112.InnerText
                            NettAmt.Add(strNettAmt)

                            If strNettAmt = "" Then
                                Continue For
                            End If
                            suspensedata.Add(strNettAmt)

                        Catch ex As Exception
                        End Try
                    Next

                    ' The same pattern applies to the closing amounts, which are stored in
                    ' DrStockNettAmt.
                    Dim xn11112 As XmlNodeList = xN1.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each xnN11122 As XmlNode In xn11112
                        Try
                            strDrStockNettAmt = xnN11122.InnerText
                            DrStockNettAmt.Add(strDrStockNettAmt)

                            If strDrStockNettAmt = "" Then
                                Continue For
                            End If
                            suspensedata.Add(strDrStockNettAmt)

                        Catch ex As Exception
                        End Try
                    Next


                    Dim VarListofDatesrst1 As String = Nothing
                    Dim VarListofLedrst As String = Nothing

                    ' If an amount list is shorter than the period list, the index error is caught
                    ' and that cell stays blank.
                    For dLoop = 0 To xn11.Count - 1
                        DGV_ExtractMonthly.Rows.Add()


                        Try
                            DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = RecordsBrassCateg(dLoop)
                        Catch ex As Exception

                        End Try

                        Try
                            Dim varNettDr As String = CStr(NettAmt(dLoop))
                            ' The amount's sign picks the column. "-1500.00" goes to column 1 as
                            ' "1500.00", and "1500.00" goes to column 2. An empty string has no
                            ' "-", so it lands in column 2 as "".
                            If varNettDr.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = CStr(varNettDr).Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = CStr(varNettDr)
                            End If


                        Catch ex As Exception

                        End Try

                        Try
                            Dim varDrrStock As String = CStr(DrStockNettAmt(dLoop))
                            ' Closing amounts follow the same split: a negative value goes to
                            ' column 3 without its minus, and anything else goes to column 4.
                            If varDrrStock.Contains("-") Then
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(3).Value = CStr(varDrrStock).Replace("-", "")
                            Else
                                DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1).Cells(4).Value = CStr(varDrrStock)
                            End If

                        Catch ex As Exception

                        End Try
                    Next


                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try

            Dim datarange As String = Nothing
            GFName = "LedgersWithDailyBreakUps"

            ' No periods means no rows, so the method returns before any sheet is added.
            If DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                Return
            End If

            ' Worksheets.Add makes the new sheet active, so every later ActiveSheet reference
            ' points to it.
            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim sSheetName As String
            sSheetName = Selected_Item

            Try
                sSheetName = REMOVEALPHANUMERIC(sSheetName)
                ' Excel limits sheet names to 31 characters; longer names are cut to 25.
                If sSheetName.Length > 31 Then
                    sSheetName = sSheetName.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sSheetName
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sSheetName
                End If
            Catch ex As Exception
                ' Used when renaming fails, for example on a duplicate name. It takes at most 28
                ' characters, then "_" and the current second: "Cash" at second 7 becomes
                ' "Cash_7". The result is at most 28+1+2 = 31 characters.
                Globals.ThisAddIn.Application.ActiveSheet.Name = sSheetName.Substring(0, Math.Min(sSheetName.Length, 28)) & "_" & CStr(Now.Second)
            End Try
            datarange = Globals.ThisAddIn.Application.ActiveSheet.Name

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Dim d As Integer
            For d = 0 To DGV_ExtractMonthly.Columns.Count - 1 Step 1
                ' Row 1 takes the grid's header texts; column d of the grid maps to sheet column
                ' d+1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, d + 1) = DGV_ExtractMonthly.Columns(d).HeaderText.ToString() ' this is to set columns the name of columns to excel  
            Next

            Dim oXL As Object
            Dim Missing As Object
            oXL = Globals.ThisAddIn.Application.ActiveSheet
            Missing = System.Reflection.Missing.Value

            Dim strName As String
            With oXL
                .Range("A1", Missing).EntireRow.Font.Bold = True
                ' Headers are left out of the copied text because row 1 is already written. The
                ' data is pasted starting at A2.
                DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_ExtractMonthly.SelectAll()

                ' The grid's selection comes back as tab-separated Unicode text. Pasting it into
                ' the selected range spreads it across cells row by row.
                strName = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(strName, TextDataFormat.UnicodeText)
                ' The last row is RowCount+1 because of the header. For example, 365 grid rows
                ' fill rows 2 to 366.
                .Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & DGV_ExtractMonthly.RowCount + 1, Missing).Select()
                .Paste()
                ' Clearing the clipboard after the paste also removes whatever the user had copied
                ' before.
                Clipboard.Clear()
            End With

            releaseObject1(oXL)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop ' vertical alignment
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            '' Freezing first row and Colmn 

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter  ' vertical alignment
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True ' row heading in bold format
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Columns wider than 80 are capped at 80 and wrapped, so long text does not stretch
            ' the sheet.
            For col As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
            Next
            'Formatting the numeric Values



            Try
                ' Columns B to E hold the split amounts, so they are right-aligned and given the
                ' Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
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


            ' The progress bar ends here, but it is called again at the end of the method.
            EndProgressBar()

            Try
                ' The fallback XML file is removed whether or not the load above used it.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' The B and C headers are replaced to match the sign split: negative net amounts
                ' sit in B as debits and the rest sit in C as credits.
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

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                ' Cells holding exactly "#DIV/0!" are blanked across the whole active sheet.
                ' Partial matches are left alone because of xlWhole.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=XlLookAt.xlWhole _
                                                     , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                ' If the first two cells of both data rows 2 and 3 are blank, the sheet is treated
                ' as empty. It is cleared and left with a single message.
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
                ' Puts an AutoFilter on the region around A1, which starts at the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Dim sheetDeleted As Boolean = False
            Try
                ' A zero count means every net and closing amount was empty. The sheet is then
                ' deleted, and alerts are off so Excel shows no confirm prompt.
                If suspensedata.Count = 0 Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim sht As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Globals.ThisAddIn.Application.Sheets(sht).Delete()
                    sheetDeleted = True
                End If
            Catch ex As Exception

            End Try

            If Not sheetDeleted Then
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            End If

        Catch ex As Exception
            ' Errors not caught by an inner handler end here silently; only the progress bar is
            ' closed.
            EndProgressBar()
        End Try
        EndProgressBar()
    End Sub


End Class
