' Fetches account balances from Tally, lists them in the form's grid and copies that grid into a
' new Excel worksheet. VerifyBalance sends a fixed XML export request for the TNetSA
' AccountBalances report, cleans the reply and parses it. Each TNETSAACCNAME element is paired
' with the TNETSABAL element at the same position to fill one grid row. Unless a rerun is flagged,
' the request and the active workbook details are logged through TCAAT_AddTo_Table. The grid is
' then pasted through the clipboard under a header row, formatted, and replaced by "No Records
' Found" when row 2 is blank; finally the temporary XML file is deleted and the form closes.
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_VerifyBalance
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

    ''' <summary>
    ''' Runs fetch, parse, log and export in one pass. Screen updating is switched off first and set
    ''' back to True only in the outer Catch. Any exception not absorbed by an inner Try ends the
    ''' progress bar and is reported in a message box.
    ''' </summary>
    Sub VerifyBalance()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim strResponse As String
        Try

            strResponse = Nothing
            RequestXML = Nothing

            ''Send TallyResponse and Get Response
            Try
                ' The request asks Tally to export the TNetSA AccountBalances report as XML. The
                ' same text is kept in gReSecFld, which becomes ALgReSecFld in the activity log
                ' further down.
                RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA AccountBalances</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA AccountBalances"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                gReSecFld = RequestXML
                strResponse = Nothing
                ' A failure while fetching goes to the Catch below, which ends the progress bar,
                ' shows the connection error and returns before anything reaches the grid or
                ' workbook.
                strResponse = Response_TallyRequest()
                Try
                    ' Every "?" character is removed from the reply. If the reply is Nothing,
                    ' Replace throws and the empty Catch absorbs it, so the Nothing check below
                    ' stops the run.
                    strResponse = strResponse.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                ' HttpReplace is called again here, outside the connection Try, and any error it
                ' raises is ignored.
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic a string compared with = Nothing is also True when it is empty, so a
            ' missing reply and an empty reply both end the run here without a message.
            If strResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            ''Remove Specific Tag Starts here
            Try
                Dim strInputFilter As String = strResponse
                ' Encoded line breaks and &quot; entities are stripped before parsing, so ledger
                ' names load without embedded breaks or quotes.
                Dim rxFiscalFft As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim strOutputFilter As String = rxFiscalFft.Replace(strInputFilter, "")
                strResponse = strOutputFilter
            Catch ex As Exception
            End Try
            ''> Remove Specific Tag Ends Here < ''


            Try
                ''Load in XMLDocument and assign XMLNode Starts Here
                Dim doc As New XmlDocument()

                ' If the cleaned text does not parse, GetNewXMLFile is given the reply and the
                ' document is loaded from test_Db.XML under pfFolderPath instead; that file is
                ' deleted near the end of the run. A second failure goes to the Catch that ends
                ' the progress bar and rethrows.
                Try
                    doc.Load(New StringReader(strResponse))
                Catch ex As Exception
                    GetNewXMLFile(strResponse)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                'loading into doc

                Dim xn As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim gStrName As String
                Dim gStrName1 As String
                gStrName = ""
                gStrName1 = ""
                ' The absolute path /ENVELOPE matches only a root named ENVELOPE. With any other
                ' root the loop never runs, the grid stays empty and the "No Records Found" sheet
                ' is produced.
                For Each x As XmlNode In xn

                    ' gIntvar counts the TNETSAACCNAME elements seen so far in this envelope and
                    ' is the index used to find the matching balance block.
                    Dim gIntvar As Integer
                    gIntvar = 0

                    Dim xn1 As XmlNodeList = x.SelectNodes("TNETSAACCNAME")


                    For Each x1 As XmlNode In xn1
                        ' The name is reset for each account, so a missing TNETSADISPNAME gives an
                        ' empty first cell rather than the previous account's name.
                        gStrName1 = ""
                        Try
                            gStrName1 = x1.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception
                        End Try

                        ' This is read from the envelope x, not from x1, so it holds the same
                        ' first SIMPLEFIELD text for every account in the envelope.
                        Try
                            'Get LEDGER ID for Ledger Name
                            gStrName = x.SelectSingleNode("SIMPLEFIELD").InnerText
                        Catch ex As Exception
                        End Try

                        Dim gIntCountin As Integer
                        gIntCountin = 0

                        Try

                            ' Balances are matched by position: all TNETSABAL children are
                            ' scanned, and only the one whose index equals gIntvar is used. For
                            ' example, the third account name (gIntvar = 2) takes the third
                            ' TNETSABAL. If there are fewer balance blocks than names, the extra
                            ' names add no row.
                            Dim xn2 As XmlNodeList = x.SelectNodes("TNETSABAL")

                            For Each x2 As XmlNode In xn2
                                If gIntvar = gIntCountin Then
                                    Dim vStrOpBal As String = ""
                                    Dim vStrDebit As String = ""
                                    Dim vStrCredit As String = ""
                                    Dim vStrClBal As String = ""


                                    ' Each figure is read in its own Try, so a missing element
                                    ' leaves that string empty without stopping the others.
                                    Try
                                        vStrOpBal = x2.SelectSingleNode("TNETSAOPBAL").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        vStrDebit = x2.SelectSingleNode("TNETSANETT/TNETSADEBIT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        vStrCredit = x2.SelectSingleNode("TNETSANETT/TNETSACREDIT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        vStrClBal = x2.SelectSingleNode("TNETSACLBAL").InnerText
                                    Catch ex As Exception
                                    End Try


                                    GFName = "Verification_Balance"
                                    'Aug_25
                                    Dgv_Display.Rows.Add()
                                    ' Cell 0 takes the display name and cells 1 to 6 take the
                                    ' figures laid out below, so the grid needs at least seven
                                    ' columns.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = gStrName1
                                    ' The sign picks the column: "-1500.00" goes to cell 1 as
                                    ' "1500.00", while "1500.00" goes to cell 2. A missing balance
                                    ' element leaves its cell blank; the other figures are still
                                    ' written.
                                    If vStrOpBal.Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = vStrOpBal.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = vStrOpBal
                                    End If
                                    ' The debit figure always loses its minus sign, while the
                                    ' credit figure is written exactly as received.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = vStrDebit.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = vStrCredit
                                    ' The closing balance follows the same sign rule as the
                                    ' opening one, using cells 5 and 6 instead of 1 and 2.
                                    If vStrClBal.Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = vStrClBal.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = vStrClBal
                                    End If
                                End If

                                gIntCountin = gIntCountin + 1
                            Next
                        Catch ex As Exception
                        End Try
                        ' gIntvar advances even when no balance block matched, which keeps later
                        ' names aligned with later blocks.
                        gIntvar = gIntvar + 1

                    Next
                Next
            Catch ex As Exception
                ' Parsing errors outside the inner Trys end the progress bar and are rethrown to
                ' the outer Catch, which shows them under "Verification of Balances".
                EndProgressBar()
                Throw
            End Try

            ' GFName is set again so it holds this value even when the reply had no accounts. It
            ' becomes ALgReActualFuncName in the activity log.
            GFName = "Verification_Balance"

            Try

                ' When TCAAT_Rerun_Status is "Yes", nothing is logged. Otherwise the function
                ' name, the request text and the active workbook's name, sheet name and full path
                ' are copied into the ALg and ActivityLog fields before TCAAT_AddTo_Table(1). Any
                ' failure in this block skips the logging but does not stop the export.
                If TCAAT_Rerun_Status = "Yes" Then
                    'Do Nothing
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try

                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                    End Try

                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try


                    TCAAT_AddTo_Table(1)
                End If

            Catch ex As Exception
            End Try


            If Dgv_Display.RowCount = 0 Then

                ' Passing only the second argument to Worksheets.Add places the new sheet after
                ' the active one. The new sheet becomes active, so every later ActiveSheet call
                ' acts on it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim vStrListOfAllSheets As String
                vStrListOfAllSheets = "SummaryOfBalances" 'Constant Variable for listing all sheets
                Dim vStrShtNameWithoutNum As String
                Try
                    ' ListOfSheetNames supplies the name for the new sheet from the
                    ' "SummaryOfBalances" base.
                    vStrShtNameWithoutNum = ListOfSheetNames(vStrListOfAllSheets)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = vStrShtNameWithoutNum
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Exit Sub returns at once, so on this path the progress bar, the temporary
                    ' XML file and the form are left as they are. If any step above throws, the
                    ' empty Catch lets the run continue into the shared formatting below.
                    Exit Sub
                Catch
                End Try
            Else

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim vStrListOfAllSheets1 = "SummaryOfBalances" 'Constant Variable for listing all sheets
                Dim vStrShtNameWithoutNum1 As String
                Try
                    vStrShtNameWithoutNum1 = ListOfSheetNames(vStrListOfAllSheets1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = vStrShtNameWithoutNum1
                Catch ex As Exception
                End Try

                ''Delimiters
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ''

                ''Column Header Name
                Dim cls As Integer
                ' Row 1 receives the grid's header texts, one per grid column, because the
                ' clipboard copy below leaves headers out.
                For cls = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, cls + 1) = Dgv_Display.Columns(cls).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value

                With xlWorkSheet
                    ''Bold Font
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The grid reaches the sheet through the Windows clipboard as tab-separated
                    ' Unicode text, which replaces whatever the user had copied. Clipboard.Clear
                    ' afterwards leaves the clipboard empty.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    Dim Result As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(Result, TextDataFormat.UnicodeText)
                    ' Because + binds tighter than &, RowCount + 1 is worked out before joining:
                    ' with 10 grid rows the range ends in row 11, covering rows 2 to 11 under the
                    ' header. ConvertToLetter supplies the last column from the grid's column
                    ' count.
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps the header row above it fixed
                ' while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .cells(1, 1).EntireRow.font.bold = True
                End With
                With Globals.ThisAddIn.Application.ActiveSheet
                    .columns.autofit()
                End With

                Dim Count As Object
                ' Each used column has already been autofitted. Any column wider than 80 is capped
                ' at 80 with wrapping on, so long text wraps instead of widening the sheet.
                For Count = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Count + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, Count + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Count + 1).select
                Next
            End If

            ''Column B to G
            Try
                ' Columns B to G receive grid cells 1 to 6 of each row, since column A holds the
                ' name, and they get the Comma number style.
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Columns("B:G").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                End With
            Catch ex As Exception
            End Try

            With Globals.ThisAddIn.Application.ActiveSheet
                .cells(1, 1).select
            End With

            ''Align Has_Ledger Records to Left
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' The figure columns are right-aligned, while the name column above is
                    ' left-aligned.
                    .Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try

                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()

                    Catch ex As Exception

                    End Try

                    Try


                        ' Only A2 to E2 are tested. If all five are blank, every cell of the sheet
                        ' (A1:XFD1048576) is cleared and a "No Records Found" note is left in A1.
                        If .Cells(2, 1).Value = Nothing And .Cells(2, 2).Value = Nothing And .Cells(2, 3).Value = Nothing And .Cells(2, 4).Value = Nothing And .Cells(2, 5).Value = Nothing Then
                            .Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            .cells(1, 1).Value = "No Records Found"
                            .Columns.Autofit()
                        End If
                    Catch ex As Exception
                    End Try

                    .cells(1, 1).select
                End With

            Catch ex As Exception

            End Try

            Try
                ' The header row is centered once more, after HormoniseColName,
                ' HormoniseWorksheetName and the empty-sheet check have run.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            ''

            EndProgressBar()
            ' DisplayAlerts and ScreenUpdating both stay False when the run succeeds.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ''Delete the XML Document
            Try
                ' This removes the fallback file written through GetNewXMLFile, if present. A
                ' failed delete is ignored.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' The form closes only after the sheet is complete and the temporary file is handled.
            Close()
        Catch ex As Exception
            ' The outer Catch is the only place where ScreenUpdating is turned back on.
            EndProgressBar()
            MessageBox.Show("Verification of Balances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try

    End Sub

End Class
