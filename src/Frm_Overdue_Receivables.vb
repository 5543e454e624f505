' Pulls the Overdue Receivables report from Tally as XML and lays it out on a new Excel worksheet,
' in two layouts: Overdue_Receiables requests opening bill amounts and fills seven columns, while
' Overdue_Receiables_Detailed leaves the opening amount out. Both follow the same path: build a
' request envelope chosen by gReintFld, call Response_TallyRequest, parse the reply into one list
' per field, join those lists by position into rows of Dgv_Display, then copy the grid through the
' clipboard onto a sheet named from GFName and format it. The form load only presets the date
' pickers, and the Custom request takes its period from FAStartYear, which must be set before
' either report method runs. Data also moves through shared fields that are set here and read
' elsewhere, among them RequestXML, gReSecFld, GFName and the activity-log fields.
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
''' <summary>
''' Form holding the start and end date pickers, the Dgv_Display grid that stages parsed rows before
''' they reach the worksheet, and the Cancel and Help buttons. The two report methods are Public, so
''' code outside the form starts them on a form instance.
''' </summary>
Public Class Frm_Overdue_Receivables
    ''' <summary>
    ''' Fiscal start year as text, read only when gReintFld is "Custom". CDbl parses it and one is
    ''' added for the closing year, so a value Y gives SVFROMDATE 01-Apr-Y and SVTODATE
    ''' 31-Mar-(Y+1). Text that does not parse as a number makes CDbl throw, and that surfaces as an
    ''' error in the Tally connection message.
    ''' </summary>
    Public FAStartYear As String = Nothing
    ''' <summary>
    ''' Presets the pickers to an April-to-March year. In month 5 of year Y, YYYY is Y and the range
    ''' is 1 April Y-1 to 31 March Y. In month 7 of year Y, YYYY is Y+1 and the range is 1 April Y
    ''' to 31 March Y+1. So April, May and June still show the year that closed on the previous 31
    ''' March, and from July the year now running is shown. Any failure leaves the designer values
    ''' in place.
    ''' </summary>
    Private Sub Frm_Overdue_Receivables_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim YYYY As Integer
            If DateTime.Today.Month < 7 Then
                YYYY = DateTime.Today.Year
            Else
                YYYY = DateTime.Today.Year + 1
            End If
            Dim StartD As Date = New Date(YYYY - 1, 4, 1)
            Dim EndD = New Date(YYYY, 3, 31)

            Dtp_StartDate.Value = StartD
            Dtp_EndDate.Value = EndD
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps two-digit, zero-padded month text to a three-letter abbreviation, so "04" gives "Apr".
    ''' Anything else, such as "4", "13" or an empty string, falls through every branch and is
    ''' returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function

    ''' <summary>
    ''' Fallback used when the raw response will not load as XML. It rewrites the response to
    ''' test_Db.XML under pfFolderPath\WINCER\T_CAAT without any line that holds a UDF tag, and the
    ''' callers then load that file in place of the string.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            ' A failed delete is ignored, because WriteAllLines below replaces an existing file
            ' anyway.
            Try
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' vbCrLf is listed before the single-character breaks, so each CRLF pair splits into
            ' one break and does not leave an extra empty line between the parts.
            Dim _string() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As New List(Of String)(_string)

            'remove  UDF tags 
            For num As Integer = list.Count - 1 To 0 Step -1
                ' Whole lines are dropped, so anything sharing a line with a UDF open or close tag
                ' goes too. The loop runs from the last index down so that RemoveAt never shifts
                ' an entry that has not yet been checked.
                If list(num).Contains("<UDF:") Or list(num).Contains("</UDF:") Then
                    list.RemoveAt(num)
                End If
            Next

            ' Lines are written back with the system line break. The file is overwritten on every
            ' fallback, so only the latest response is kept.
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", list)
        Catch ex As Exception
            ' Rethrows to the caller. There the failure lands in the parse block's catch, which
            ' shows the message and ends the run.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Releases the runtime wrapper of a COM object such as a worksheet. Because obj is passed
    ''' ByVal, setting it to Nothing clears only this parameter, so the caller's own variable still
    ''' points at the released wrapper and must not be used again.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
                obj = Nothing
            Catch ex As Exception
                obj = Nothing
            End Try
        Finally
            ' Runs whether or not the release succeeded, so the collector is asked to reclaim the
            ' freed wrapper on every call.
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Summary report with opening amounts. It runs request, parse, grid fill, activity log and
    ''' worksheet output in that order, and each stage depends on the one before it. A failed
    ''' request or parse ends the run with a message. Most failures after parsing are swallowed one
    ''' step at a time, so the sheet may end up partly formatted.
    ''' </summary>
    Public Sub Overdue_Receiables()
        ' Screen updates stay off while the sheet is built. The connection-error path and the
        ' outer catch turn them back on before leaving.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the order of the pickers is checked. The same start and end date passes.
            ' Neither picker value goes into either request: the Custom request takes its period
            ' from FAStartYear.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            Dim dtResult As String = Nothing
            ' Cleared first, so a request left over from an earlier report is not reused if
            ' gReintFld matches neither branch.
            RequestXML = Nothing
            Try
                ' The Active request names no period. Its only change to the report is setting
                ' ShowOpBillAmt, which the Custom request also adds.
                If gReintFld = "Active" Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Receivables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes""><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf gReintFld = "Custom" Then
                    Dim nxtY As String = Nothing
                    ' nxtY holds the closing year as text. The Double sum is turned back into a
                    ' String on assignment, so "Y" becomes "Y+1" with no decimal part as long as Y
                    ' is a whole number.
                    nxtY = CDbl(FAStartYear) + 1
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Receivables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & FAStartYear & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & nxtY & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If
                ' The request text is kept in gReSecFld so the activity log below can record it
                ' through ALgReSecFld.
                gReSecFld = RequestXML
                dtResult = Nothing
                ' Response_TallyRequest takes no arguments. RequestXML and gReSecFld are assigned
                ' just before it and are the only inputs this method prepares for it.
                dtResult = Response_TallyRequest()
                Try
                    ' Every question mark in the response is removed, including any inside field
                    ' values. If the response is Nothing, Replace throws, the empty catch swallows
                    ' it, and the Nothing reaches the no-data check below.
                    dtResult = dtResult.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace runs here inside the request block and again just after it.
                    ' Failures of either call are ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any failure while building the request or calling Response_TallyRequest,
                ' including a bad FAStartYear, ends the run here with screen updating restored.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' A VB string compared with Nothing is also equal when it is empty, so both a missing
            ' and an empty response stop the run here.
            If dtResult = Nothing Then
                EndProgressBar()
                MessageBox.Show("Overdue Receivables: No data returned.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                ' The response is first parsed straight from the string, so the file fallback is
                ' used only when that parse throws.
                Dim KStockXMLDoc As New XmlDocument
                Try
                    ' The fallback path strips the UDF lines and reloads from the file. If that
                    ' reload also fails, the catch at the end of this block shows the error and
                    ' ends the run.
                    KStockXMLDoc.Load(New IO.StringReader(dtResult))
                Catch ex As Exception
                    GetNewXMLFile(dtResult)
                    KStockXMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try

                ' An absolute path from the root can match only the document element, so this list
                ' holds at most one node. If the root is not named ENVELOPE, the list is empty, no
                ' rows are added, and the run goes on to the empty-grid branch.
                Dim xmlEnvelope As XmlNodeList = KStockXMLDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim dtBillDt As String = Nothing
                ' One list per output column. Each list is filled in document order, and row i of
                ' the grid takes entry i from every list.
                Dim arrayBillDt As ArrayList = New ArrayList()
                Dim dtBillRef As String = Nothing
                Dim arrayBillRef As ArrayList = New ArrayList()
                Dim dtBillPrty As String = Nothing
                Dim arrayBillPrty As ArrayList = New ArrayList()
                Dim dtBillOP As String = Nothing
                Dim arrayBillOP As ArrayList = New ArrayList()
                Dim dtBillCLBal As String = Nothing
                Dim arrayBillCLBal As ArrayList = New ArrayList()
                Dim dtBillDue As String = Nothing
                Dim arrayBillDue As ArrayList = New ArrayList()
                Dim dtBillOverDue As String = Nothing
                Dim arrayBillOverDue As ArrayList = New ArrayList()

                For Each envNode As XmlNode In xmlEnvelope
                    ' Each field is collected on its own by relative path, and nothing ties a date
                    ' to its reference or amount except position. So the response must give each
                    ' bill one of every element, in the same order, or the values in later rows
                    ' move across bills.
                    Dim BillDtNodes As XmlNodeList = envNode.SelectNodes("BILLFIXED/BILLDATE")

                    For Each item As XmlNode In BillDtNodes
                        Try
                            dtBillDt = item.InnerText
                            arrayBillDt.Add(dtBillDt)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim BillRefNodes As XmlNodeList = envNode.SelectNodes("BILLFIXED/BILLREF")
                    For Each item As XmlNode In BillRefNodes
                        Try
                            dtBillRef = item.InnerText
                            arrayBillRef.Add(dtBillRef)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim BillPrtyNodes As XmlNodeList = envNode.SelectNodes("BILLFIXED/BILLPARTY")
                    For Each item As XmlNode In BillPrtyNodes
                        Try
                            dtBillPrty = item.InnerText
                            arrayBillPrty.Add(dtBillPrty)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Opening amounts are read from BILLOP. Only this method collects them, and
                    ' only its requests set ShowOpBillAmt.
                    Dim BillOPNodes As XmlNodeList = envNode.SelectNodes("BILLOP")
                    For Each item As XmlNode In BillOPNodes
                        Try
                            dtBillOP = item.InnerText
                            arrayBillOP.Add(dtBillOP)
                        Catch ex As Exception
                        End Try
                    Next
                    'BILLCL
                    Dim BillCLNodes As XmlNodeList = envNode.SelectNodes("BILLCL")
                    For Each item As XmlNode In BillCLNodes
                        Try
                            dtBillCLBal = item.InnerText
                            ' Every minus sign is removed, so closing balances are shown unsigned:
                            ' "-1250.00" becomes "1250.00". A hyphen anywhere else in the text is
                            ' removed as well.
                            dtBillCLBal = dtBillCLBal.Replace("-", "")
                            arrayBillCLBal.Add(dtBillCLBal)
                        Catch ex As Exception
                        End Try
                    Next
                    'BILLDUE
                    Dim BillDueNodes As XmlNodeList = envNode.SelectNodes("BILLDUE")
                    For Each item As XmlNode In BillDueNodes
                        Try
                            dtBillDue = item.InnerText
                            arrayBillDue.Add(dtBillDue)
                        Catch ex As Exception
                        End Try
                    Next
                    'BILLOVERDUE

                    Dim BillOverDueNodes As XmlNodeList = envNode.SelectNodes("BILLOVERDUE")
                    For Each item As XmlNode In BillOverDueNodes
                        Try
                            dtBillOverDue = item.InnerText
                            arrayBillOverDue.Add(dtBillOverDue)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The number of bill dates sets the number of rows. Entries past that count in
                    ' the other lists are ignored. A shorter list throws
                    ' ArgumentOutOfRangeException on its index, the catch swallows it, and that
                    ' cell stays blank.
                    For i As Integer = 0 To BillDtNodes.Count - 1
                        Dgv_Display.Rows.Add()
                        Try
                            ' Cells 0 to 6 take date, reference, party, opening amount, closing
                            ' balance, due date and overdue value, which become worksheet columns
                            ' A to G after the paste.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = arrayBillDt(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = arrayBillRef(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = arrayBillPrty(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = arrayBillOP(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = arrayBillCLBal(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = arrayBillDue(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = arrayBillOverDue(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next

            Catch ex As Exception
                ' A load failure on both the string and the rewritten file, or any other error
                ' while filling the grid, ends the run here. Screen updating is not turned back on
                ' in this path.
                EndProgressBar()
                MessageBox.Show("Overdue Receivables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            ' GFName is the base name for the output sheet and is also the name looked up later
            ' when an empty sheet is deleted. If gReintFld matches neither value, GFName keeps
            ' whatever it held before.
            If gReintFld = "Active" Then
                GFName = "Overdue_Receivables"
            ElseIf gReintFld = "Custom" Then
                GFName = "Overdue_Receivables_Custom"
            End If
            Try
                ' On a rerun nothing is logged. Otherwise each field is read before the output
                ' sheet is added, so the log names the workbook and sheet the user was on, not the
                ' new one.
                If TCAAT_Rerun_Status = "Yes" Then
                Else

                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try
                    ' These fields are assigned for the log entry. TCAAT_AddTo_Table(1) is called
                    ' only once all of them are set.
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try
                        ' Each read has its own catch, so with no workbook open the others are
                        ' still attempted and the failed field keeps its old value.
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

            ' Empty grid: a sheet is still added after the active one, with "No Records Found" in
            ' bold in A1. If naming the sheet throws, the Exit Sub is skipped and the formatting
            ' steps below run on that sheet.
            If Dgv_Display.RowCount = 0 Then
                ' Passing only the second argument of Worksheets.Add places the new sheet after
                ' the named sheet, and Excel makes the new sheet active. All later lines depend on
                ' that, since they work through ActiveSheet.
                Dim AddNewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim SheetName1 = GFName
                Try
                    Dim SheetName = ListOfSheetNames(SheetName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub
                Catch
                End Try
            Else
                ' With data, the sheet goes after the active one. If that Add fails, the plain Add
                ' puts it before the active sheet instead, and it is still the new active sheet.
                Dim AddNewSheet As Object
                Try
                    AddNewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    AddNewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try
                Dim SheetName1 = GFName
                Try
                    Dim SheetName = ListOfSheetNames(SheetName1)
                    ' The name comes from ListOfSheetNames given GFName. If that call or the
                    ' rename fails, the sheet keeps the name Excel gave it.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
                Catch
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try


                ' Row 1 gets the grid's header texts in column order, so the sheet headers follow
                ' the grid's column setup.
                For i As Integer = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()
                Next
                Dim xlSheet = Globals.ThisAddIn.Application.ActiveSheet
                Dim ObjSheet = xlSheet
                ObjSheet.Range("A1").EntireRow.Font.Bold = True
                ' Header text is left out of the copy because row 1 already holds the headers.
                ' SelectAll with GetClipboardContent yields tab-separated rows that Excel splits
                ' into cells when pasted.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim dtClip As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' This replaces whatever the user had on the clipboard, and the Clear below leaves
                ' the clipboard empty afterwards.
                Clipboard.SetText(dtClip, TextDataFormat.UnicodeText)
                ' The paste target starts at row 2 and ends on row RowCount+1. With 40 grid rows,
                ' the data fills rows 2 to 41 under the header.
                ObjSheet.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                ObjSheet.Paste()
                Clipboard.Clear()
                ObjSheet = Nothing
                ' After this the code reaches the sheet only through
                ' Globals.ThisAddIn.Application.ActiveSheet, not through xlSheet or ObjSheet.
                releaseObject1(xlSheet)


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                ' The first autofit sizes columns to the pasted data before the whole used range
                ' is aligned top-left.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Any column wider than 80 after the autofit is capped at 80 and set to wrap. A
                ' column fitted at 95 becomes 80 with wrapped text, and one at 60 is left as it
                ' is.
                For inds As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, inds + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, inds + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, inds + 1).select
                Next
            End If

            Try
                ' Alignment is set by column letter, not by header: A right, B and C left, D to G
                ' right. The whole column is selected each time, so row 1 is changed too until it
                ' is centred again below.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' The filter is applied from A1, so it covers the header row and the pasted
                    ' block beneath it.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' If A2 to E2 are all blank after the paste, the sheet is cleared to one "No
                    ' Records Found" cell. One empty cell alone does not trigger it.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' This address covers every row and column of the current Excel grid, so
                        ' the contents of the whole sheet are cleared. Cell formats stay.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception
            End Try

            ' Alerts are turned off just before the possible Delete, so Excel does not ask the
            ' user to confirm it.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' A blank A1 means the sheet holds no header and no message, so the sheet named
                ' GFName is deleted. The message shown is the same one used for an empty grid.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete
                    EndProgressBar()
                    MessageBox.Show("Overdue Receivables: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try
            Try
                ' Second emptiness test: A2 equal to 0 with C2 and D2 blank also clears the sheet
                ' to "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0 And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit

                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                ' The header row is centred again because the column alignment steps above also
                ' reached row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            EndProgressBar()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select
                ' Columns D and E hold the opening amount and unsigned closing balance, and
                ' Excel's built-in Comma style shows them with thousands separators.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
        Catch ex As Exception
            ' Catches anything not caught by the inner blocks, such as a failure during the
            ' clipboard copy or paste.
            EndProgressBar()
            MessageBox.Show("Overdue Receivables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Overdue_Receiables without opening amounts. The requests do not set
    ''' ShowOpBillAmt, BILLOP is not read, sheet names start with Receivables_Detailed, and an empty
    ''' grid ends the run without adding a sheet.
    ''' </summary>
    Public Sub Overdue_Receiables_Detailed()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' As in the summary report, only the order of the pickers is checked. Neither value is
            ' sent in the request.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            Dim dtResult As String = Nothing
            RequestXML = Nothing
            Try
                If gReintFld = "Active" Then
                    ' The Active request here makes no change to the report: the REPORT element
                    ' carries no ADD lines.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Receivables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf gReintFld = "Custom" Then
                    Dim nxtY As String = Nothing
                    nxtY = CDbl(FAStartYear) + 1
                    ' The Custom request sets only the period from FAStartYear. The closing year
                    ' is one more than the start year, as in the summary report.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Receivables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & FAStartYear & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & nxtY & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If
                ' Kept for the activity log, like the summary report's request.
                gReSecFld = RequestXML
                dtResult = Nothing
                dtResult = Response_TallyRequest()
                Try
                    dtResult = dtResult.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' A missing or empty response both count as no data, because the comparison treats
            ' Nothing and an empty string alike.
            If dtResult = Nothing Then
                EndProgressBar()
                MessageBox.Show("Overdue Receivables: No data returned.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                Dim KStockXMLDoc As New XmlDocument
                Try
                    KStockXMLDoc.Load(New IO.StringReader(dtResult))
                Catch ex As Exception
                    GetNewXMLFile(dtResult)
                    KStockXMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try

                ' At most one ENVELOPE node can match, so the lists below are filled once and
                ' their positions line up row by row.
                Dim xmlEnvelope As XmlNodeList = KStockXMLDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim dtBillDt As String = Nothing
                Dim arrayBillDt As ArrayList = New ArrayList()
                Dim dtBillRef As String = Nothing
                Dim arrayBillRef As ArrayList = New ArrayList()
                Dim dtBillPrty As String = Nothing
                Dim arrayBillPrty As ArrayList = New ArrayList()
                ' No list for BILLOP. Apart from that, the same positional join as the summary
                ' report applies.
                Dim dtBillCLBal As String = Nothing
                Dim arrayBillCLBal As ArrayList = New ArrayList()
                Dim dtBillDue As String = Nothing
                Dim arrayBillDue As ArrayList = New ArrayList()
                Dim dtBillOverDue As String = Nothing
                Dim arrayBillOverDue As ArrayList = New ArrayList()

                For Each envNode As XmlNode In xmlEnvelope
                    Dim BillDtNodes As XmlNodeList = envNode.SelectNodes("BILLFIXED/BILLDATE")

                    For Each item As XmlNode In BillDtNodes
                        Try
                            dtBillDt = item.InnerText
                            arrayBillDt.Add(dtBillDt)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim BillRefNodes As XmlNodeList = envNode.SelectNodes("BILLFIXED/BILLREF")
                    For Each item As XmlNode In BillRefNodes
                        Try
                            dtBillRef = item.InnerText
                            arrayBillRef.Add(dtBillRef)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim BillPrtyNodes As XmlNodeList = envNode.SelectNodes("BILLFIXED/BILLPARTY")
                    For Each item As XmlNode In BillPrtyNodes
                        Try
                            dtBillPrty = item.InnerText
                            arrayBillPrty.Add(dtBillPrty)
                        Catch ex As Exception
                        End Try
                    Next
                    'BILLCL
                    Dim BillCLNodes As XmlNodeList = envNode.SelectNodes("BILLCL")
                    For Each item As XmlNode In BillCLNodes
                        Try
                            dtBillCLBal = item.InnerText
                            dtBillCLBal = dtBillCLBal.Replace("-", "")
                            arrayBillCLBal.Add(dtBillCLBal)
                        Catch ex As Exception
                        End Try
                    Next
                    'BILLDUE
                    Dim BillDueNodes As XmlNodeList = envNode.SelectNodes("BILLDUE")
                    For Each item As XmlNode In BillDueNodes
                        Try
                            dtBillDue = item.InnerText
                            arrayBillDue.Add(dtBillDue)
                        Catch ex As Exception
                        End Try
                    Next
                    'BILLOVERDUE
                    Dim BillOverDueNodes As XmlNodeList = envNode.SelectNodes("BILLOVERDUE")
                    For Each item As XmlNode In BillOverDueNodes
                        Try
                            dtBillOverDue = item.InnerText
                            arrayBillOverDue.Add(dtBillOverDue)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Bill dates again set the row count. Cell 3 is never written, so column D on
                    ' the sheet stays blank in every row.
                    For i As Integer = 0 To BillDtNodes.Count - 1
                        Dgv_Display.Rows.Add()
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = arrayBillDt(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = arrayBillRef(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = arrayBillPrty(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' With no opening amount, cell 3 stays empty. The closing balance,
                            ' due date and overdue days take cells 4, 5 and 6.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = arrayBillCLBal(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = arrayBillDue(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = arrayBillOverDue(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Overdue Receivables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            ' Detailed runs get their own sheet base names, so they are logged and deleted under
            ' names different from the summary report's.
            If gReintFld = "Active" Then
                GFName = "Receivables_Detailed"
            ElseIf gReintFld = "Custom" Then
                GFName = "Receivables_Detailed_Custom"
            End If
            Try
                ' On a rerun the log is skipped, as in the summary report. The names are read
                ' before the new sheet exists.
                If TCAAT_Rerun_Status = "Yes" Then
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

            ' No sheet is added when the grid is empty. The run ends there with a message.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("Overdue Receivables: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                Exit Sub
            Else
                Dim AddNewSheet1 As Object
                Try
                    ' If placing the sheet after the active one fails, the plain Add puts it
                    ' before the active sheet. Either way it becomes active.
                    AddNewSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    AddNewSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try

                Dim SheetName1 = GFName
                Try
                    Dim SheetName = ListOfSheetNames(SheetName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
                Catch
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try


                For i As Integer = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()
                Next
                Dim xlSheet = Globals.ThisAddIn.Application.ActiveSheet
                Dim ObjSheet = xlSheet
                ObjSheet.Range("A1").EntireRow.Font.Bold = True
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim dtClip As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dtClip, TextDataFormat.UnicodeText)
                ' The row bound is RowCount+1 because the data starts on row 2 under the header
                ' row.
                ObjSheet.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                ObjSheet.Paste()
                Clipboard.Clear()
                ObjSheet = Nothing
                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' The same width cap as the summary report: columns wider than 80 are set to 80
                ' and wrap.
                For inds As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, inds + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, inds + 1).entirecolumn.WrapText = True

                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, inds + 1).select
                Next


            End If
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' D is right-aligned along with E to G, although D holds no values in this layout.
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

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
                    ' Column D is always blank here, so in practice this check depends on A2, B2,
                    ' C2 and E2 all being empty.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    ' With A1 blank, the sheet named by the detailed GFName is deleted, with
                    ' alerts already off so no prompt appears.
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete
                    EndProgressBar()
                    MessageBox.Show("Overdue Receivables: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try
            Try
                ' D2 is always blank in this layout, so this test reduces to A2 equal to 0 with C2
                ' blank.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0 And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit

                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                ' Row 1 is centred last, after the column alignments above have changed it.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            EndProgressBar()
            Try
                ' Only E holds an amount in this layout, the unsigned closing balance.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Overdue Receivables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Closes the form without requesting or writing anything.
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    End Sub

End Class
