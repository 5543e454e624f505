' Fetches outstanding purchase orders from Tally as XML, loads them into the form's grid, and
' exports the grid to a new formatted Excel worksheet. The main method sends a Tally export
' request built from the radio-button and date-picker choices and reads the response through
' Response_TallyRequest. It cleans the response text, parses it, and fills DGV_Display one row per
' DORDATE element. It records an activity-log entry, then copies the grid to a newly added sheet
' through the clipboard. Finally it formats the sheet and inserts section headings above the
' positive and negative pending-quantity rows.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml

Imports Microsoft.Office.Interop
Imports excel = Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions

Partial Public Class Frm_PurchaseRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs start to finish with no parameters, reading the form's controls and shared fields.
    ''' Every early exit stops the progress bar and turns Excel ScreenUpdating back on, and the
    ''' outer Catch does the same for any error the inner blocks do not swallow.
    ''' </summary>
    Private Sub PurchaseOrderUsing_PurchaseOrderTable()
        'PurchaseOrderTable

        Try
            ' Started before the Tally call so the user sees activity during the request, the
            ' parse and the export. Each exit path below calls EndProgressBar to stop it.
            STartProgressBar()
            Dim ResponseXML As String = Nothing
            ' Cleared first so an earlier request is never resent; if neither radio button is
            ' checked, RequestXML stays Nothing when the request is made.
            RequestXML = Nothing
            Try
                ' The gateway variant carries no SVFROMDATE or SVTODATE, so the export is not
                ' limited to a date range by this request.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Orders</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Orders"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are built from Day, Month and Year with no zero padding, and each is
                    ' wrapped in literal double-quote characters inside the element; for example
                    ' day 5 and month 3 give the text "5/3/" followed by the year, enclosed in
                    ' quotes.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Orders</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Orders"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                Try
                    ' The request text is kept in gReSecFld so that it is copied into the activity
                    ' log (ALgReSecFld) further down.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                ResponseXML = Nothing
                ' Any exception raised while getting the response falls to the Catch below and is
                ' shown as a Tally connection error.
                ResponseXML = Response_TallyRequest()
                Try
                    ' Strips every question-mark character from the response. If the response is
                    ' Nothing, Replace throws, the error is swallowed, and the Nothing check after
                    ' this block ends the run.
                    ResponseXML = ResponseXML.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                'STOP PROGRESS BAR
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' ScreenUpdating is restored before the message so Excel is usable again when the
                ' method exits here.
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End Try
            Try
                ' HttpReplace is called again here, outside the request block, whether or not the
                ' earlier call succeeded.
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic a string compared with = Nothing is also True when the string is
            ' empty, so an empty response ends the run quietly, just like a missing one.
            If ResponseXML = Nothing Then
                'STOP PROGRESS BAR
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            'Remove the special characters
            Dim CharReplace As String = ResponseXML

            Try
                ' Encoded line breaks and &quot; entities are removed before parsing. Quote marks
                ' inside names therefore disappear from the output.
                Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Replace all matches with empty string.
                Dim val As String = regex.Replace(CharReplace, "")
                ResponseXML = val
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that is not allowed in XML 1.0 text, so it is
                ' turned into a space to keep Doc.Load from rejecting the document.
                ResponseXML = ResponseXML.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim Doc As XmlDocument
                Doc = New XmlDocument()
                ' With no resolver set, the parser does not fetch external DTDs or entities
                ' referenced by the response.
                Doc.XmlResolver = Nothing
                Try
                    ' Parses the cleaned response straight from memory; this is the normal path.
                    Doc.Load(New StringReader(ResponseXML))
                Catch ex As Exception
                    ' On a parse failure GetNewXMLFile is given the response, and the document is
                    ' then read from a fixed file under pfFolderPath. That file is deleted near
                    ' the end of a successful run. If this second load also fails, the outer Catch
                    ' shows the parser's message and stops.
                    GetNewXMLFile(ResponseXML)
                    Doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim dorddate As String = ""
                ' Each tag gets its own ArrayList. Rows are later rebuilt by index, so the nth
                ' entry of every list is taken as belonging to the same order line.
                Dim arrdorddate As New ArrayList
                Dim dordername As String = ""
                Dim arrdordername As New ArrayList
                Dim dorditmname As String = ""
                Dim arrdorditmname As New ArrayList
                Dim dorpndgqty As String = ""
                Dim arrdorpndgqty As New ArrayList
                Dim dorrate As String = ""
                Dim arrdorrate As New ArrayList
                Dim dordamt As String = ""
                Dim arrdordamt As New ArrayList
                Dim dordueon As String = ""
                Dim arrdordueon As New ArrayList
                Dim orderduedays As String = ""
                Dim arrorderduedays As New ArrayList
                ' The absolute path "/ENVELOPE" can match only the root element, so the outer loop
                ' runs at most once, and only when the root is ENVELOPE.
                Dim nodelist As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node As XmlNode In nodelist
                    'DORDATE
                    Dim xnTOList1 As XmlNodeList = node.SelectNodes("DORDATE")
                    ' SelectNodes with a bare name returns only direct children of ENVELOPE, in
                    ' document order; elements nested deeper are not collected.
                    For Each xn1 As XmlNode In xnTOList1
                        Try
                            dorddate = xn1.InnerText
                            arrdorddate.Add(dorddate)
                        Catch ex As Exception

                        End Try
                    Next
                    'DORNAME
                    Dim xnTOList2 As XmlNodeList = node.SelectNodes("DORNAME")
                    For Each xn2 As XmlNode In xnTOList2
                        Try
                            dordername = xn2.InnerText
                            arrdordername.Add(dordername)
                        Catch ex As Exception

                        End Try
                    Next
                    'DORITEM
                    Dim xnTOList3 As XmlNodeList = node.SelectNodes("DORITEM")
                    For Each xn3 As XmlNode In xnTOList3
                        Try
                            dorditmname = xn3.InnerText
                            arrdorditmname.Add(dorditmname)
                        Catch ex As Exception

                        End Try
                    Next
                    'DORPNDGQTY
                    Dim xnTOList4 As XmlNodeList = node.SelectNodes("DORPNDGQTY")
                    For Each xn4 As XmlNode In xnTOList4
                        Try
                            dorpndgqty = xn4.InnerText
                            arrdorpndgqty.Add(dorpndgqty)
                        Catch ex As Exception

                        End Try
                    Next
                    'DORRATE
                    Dim xnTOList5 As XmlNodeList = node.SelectNodes("DORRATE")
                    For Each xn5 As XmlNode In xnTOList5
                        Try
                            dorrate = xn5.InnerText
                            arrdorrate.Add(dorrate)
                        Catch ex As Exception

                        End Try
                    Next
                    'DORVALUE
                    Dim xnTOList6 As XmlNodeList = node.SelectNodes("DORVALUE")
                    For Each xn6 As XmlNode In xnTOList6
                        Try
                            dordamt = xn6.InnerText
                            arrdordamt.Add(dordamt)
                        Catch ex As Exception

                        End Try
                    Next
                    'DORDUEON
                    Dim xnTOList7 As XmlNodeList = node.SelectNodes("DORDUEON")
                    For Each xn7 As XmlNode In xnTOList7
                        Try
                            dordueon = xn7.InnerText
                            arrdordueon.Add(dordueon)
                        Catch ex As Exception

                        End Try
                    Next
                    'ORDERDUEDAYS
                    Dim xnTOList8 As XmlNodeList = node.SelectNodes("ORDERDUEDAYS")
                    For Each xn8 As XmlNode In xnTOList8
                        Try
                            orderduedays = xn8.InnerText
                            arrorderduedays.Add(orderduedays)
                        Catch ex As Exception

                        End Try
                    Next
                    '--------------------------------------------------------------

                    Dim nodedorditmname As String = Nothing
                    Dim nodedordername As String = Nothing
                    ' The row count is driven only by the number of DORDATE elements. If another
                    ' list is shorter, Item(irow) throws ArgumentOutOfRangeException, the error is
                    ' swallowed, and that cell stays blank while the rest of the row is still
                    ' filled.
                    For irow As Integer = 0 To xnTOList1.Count - 1
                        DGV_Display.Rows.Add()
                        'DORDATE
                        Try
                            ' Rows are added to the end of the grid, so RowCount - 1 is always the
                            ' row just added by Rows.Add.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = arrdorddate.Item(irow)
                        Catch ex As Exception

                        End Try
                        'DORNAME
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = arrdordername.Item(irow)
                        Catch ex As Exception

                        End Try
                        'DORITEM
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = arrdorditmname.Item(irow)
                        Catch ex As Exception

                        End Try
                        'DORPNDGQTY
                        Try
                            Dim ExportedQty As String = arrdorpndgqty.Item(irow)
                            ' A pending quantity containing "-" is shown blank in column index 3.
                            ' Column index 4, filled next, always keeps the raw value, and the
                            ' later search for "-" in sheet column E depends on that.
                            If ExportedQty.Contains("-") Then
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = ""
                            Else
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = arrdorpndgqty.Item(irow)
                            End If
                        Catch ex As Exception

                        End Try
                        'DORPNDGQTY
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrdorpndgqty.Item(irow)
                        Catch ex As Exception

                        End Try
                        'DORRATE
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrdorrate.Item(irow)
                        Catch ex As Exception

                        End Try
                        'DORVALUE
                        Try
                            Dim AmountExp As String = arrdordamt.Item(irow)
                            ' The amount's sign is flipped: "-1200.00" becomes "1200.00" and "500"
                            ' becomes "-500". An empty amount becomes a lone "-".
                            If AmountExp.Contains("-") Then
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = AmountExp.Replace("-", "")
                            Else
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = "-" & AmountExp
                            End If

                        Catch ex As Exception

                        End Try
                        'DORDUEON
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = arrdordueon.Item(irow)
                        Catch ex As Exception

                        End Try
                        'ORDERDUEDAYS
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = arrorderduedays.Item(irow)
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                'STOP PROGRESS BAR
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            'ACTIVITY LOG ENTRY
            '****************************IMP********************************
            GFName = "Purchase_AllOrders"
            '****************************IMP********************************
            Try
                ' On a rerun no activity-log entry is written; the rest of the export still
                ' happens.
                If TCAAT_Rerun_Status = "Yes" Then
                    'Do  Not Delete
                Else

                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try

                    ALgReActualFuncName = GFName
                    ' gReFirstFld is copied as it stands; this method does not assign it.
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ' The workbook name, sheet name and path are read before the new sheet is
                        ' added, so they describe the sheet that was active when the export
                        ' started.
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
                    ALgReintFld = "Purchase_AllOrders"
                    ' The log entry is written before the empty-grid check, so a run that finds no
                    ' records is still logged.
                    TCAAT_AddTo_Table(1)

                End If
            Catch ex As Exception

            End Try
            'ACTIVITY LOG ENTRY
            If DGV_Display.RowCount = 0 Then
                'STOP PROGRESS BAR
                EndProgressBar()

                ' An empty grid ends the run without adding a sheet.
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' Worksheets.Add makes the new sheet active, so every later ActiveSheet reference
            ' below writes to this new sheet.
            Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            'Export data to EXCEL
            Dim SheetNameGHFV As String

            ' Visual Basic names are not case-sensitive, so gFName is the same variable as GFName
            ' and holds "Purchase_AllOrders" here. ListOfSheetNames turns it into the name given
            ' to the new sheet.
            SheetNameGHFV = gFName
            Try

                'VERY IMPORTANT FOR EXPORTING TO EXCEL WITH WORKSHEET NAME A
                Dim ValidString As String
                ValidString = ListOfSheetNames(SheetNameGHFV)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ValidString
                'VERY IMPORTANT FOR EXPORTING TO EXCEL WITH WORKSHEET NAME A
            Catch ex As Exception

            End Try
            'HEADERS
            '*******************************************************************************************************************************
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            For y As Integer = 0 To DGV_Display.Columns.Count - 1
                ' Row 1 gets the grid's header texts, one cell per grid column, starting at column
                ' A.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y + 1) = DGV_Display.Columns(y).HeaderText.ToString()

            Next
            Dim Filename, missing As Object
            Filename = Globals.ThisAddIn.Application.ActiveSheet
            missing = System.Reflection.Missing.Value
            With Filename
                'BOLD THE HEADER FONT
                .Range("A1", missing).EntireRow.font.Bold = True


                ' The data rows are copied as tab-separated Unicode text without headers, then
                ' pasted below the header row. This replaces whatever the user had on the
                ' clipboard, and the clipboard is cleared afterwards.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim str As String
                str = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)
                ' The target range starts at A2 and ends at the column that ConvertToLetter
                ' returns for the grid's column count, on row RowCount + 1; for example, 40 grid
                ' rows end the range on row 41.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, missing).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' The sheet reference used for the paste is handed to releaseObject1 once the paste is
            ' done.
            releaseObject1(Filename)
            '********************************************************************************************************************************
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' Autofit runs before the column-width cap below so the cap acts on fitted widths.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            'MIS code starts here

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
            'HorizontalAlignment
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, which keeps
            ' the header row in view.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Any column that autofit made wider than 80 is cut to 80, and wrapping is turned on
            ' so its text stays visible.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True

                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            '*********************************************************************
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:B").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:E").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:H").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
            Catch ex As Exception

            End Try
            ' The Comma number style is applied only to F and G, the rate and amount columns.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.entirerow.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignCenter 'center
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
            Catch ex As Exception

            End Try
            'STOP PROGRESS BAR
            EndProgressBar()
            Try
                ' Removes the fallback file that may have been written during parsing. This step
                ' is reached only when parsing and export succeed.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter for the block that contains A1, which is the header row and
                ' the data below it.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            ' FreezeHeaderRow is called after the renaming helpers, which run inside their own Try
            ' block.
            FreezeHeaderRow()
            'Added option heading
            '--------------------------------------------------------------------
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                ' A blank row is inserted at row 2 to hold the first section heading, which pushes
                ' every data row down by one.
                Globals.ThisAddIn.Application.Selection.insert(Shift:=excel.XlDirection.xlDown, CopyOrigin:=excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Purchase Orders Outstanding:"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = excel.Constants.xlCenter
                    .VerticalAlignment = excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = excel.Constants.xlContext
                    .MergeCells = False
                End With
                ' The alignment block is applied before and after Merge, so the merged A:C heading
                ' ends up left-aligned and centred vertically.
                Globals.ThisAddIn.Application.Selection.Merge()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = excel.Constants.xlLeft
                    .VerticalAlignment = excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = excel.Constants.xlContext
                    .MergeCells = True
                End With

                Globals.ThisAddIn.Application.Selection.Font.Underline = excel.XlUnderlineStyle.xlUnderlineStyleSingle
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            '--------------------------------------------------------------------
            'BOLD FOR GOODS RECIEVED BUT IN PURCHASE ORDERS OUTSTANDING:
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Selecting column E makes E1 the active cell, so the search starts after it and
                ' finds the first raw pending quantity that contains "-". If there is no such
                ' cell, Find returns Nothing, .Select throws, and the second heading is skipped.
                Globals.ThisAddIn.Application.Selection.Find(What:="-", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=excel.XlFindLookIn.xlFormulas, LookAt _
                        :=excel.XlLookAt.xlPart, SearchOrder:=excel.XlSearchOrder.xlByRows, SearchDirection _
                        :=excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                Dim PurOrdNeg As String
                ' Address returns the absolute address of the match, for example "$E$57".
                PurOrdNeg = Globals.ThisAddIn.Application.Selection.Address

                ' The value REMOVENUMERICAadhar returns is used as a row number in both the Rows
                ' and Range references below.
                PurOrdNeg = REMOVENUMERICAadhar(PurOrdNeg)

                Globals.ThisAddIn.Application.ActiveSheet.Rows(PurOrdNeg & ":" & PurOrdNeg).Select()

                ' A row is inserted above the first negative-quantity row to hold the second
                ' heading. Rows above it stay under the first heading, and rows from the match
                ' onward fall under this one.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=excel.XlDirection.xlDown)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & PurOrdNeg).Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Goods received but Orders not Sent:"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & PurOrdNeg & ":C" & PurOrdNeg).Select()


                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = excel.Constants.xlCenter
                    .VerticalAlignment = excel.Constants.xlTop
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = excel.Constants.xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.Selection.Merge()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = excel.Constants.xlLeft
                    .VerticalAlignment = excel.Constants.xlTop
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = excel.Constants.xlContext
                    .MergeCells = True
                End With
                Globals.ThisAddIn.Application.Selection.Font.Underline = excel.XlUnderlineStyle.xlUnderlineStyleSingle
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                ' Inserting another row above the heading row leaves a blank spacer line between
                ' the two sections.
                Globals.ThisAddIn.Application.Selection.EntireRow.Insert()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            '--------------------------------------------------------------------
            Me.Close()
            ' The form is closed before Excel's ScreenUpdating and DisplayAlerts are turned back
            ' on at the end of a successful run.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            'STOP PROGRESS BAR
            EndProgressBar()
            ' Any error not swallowed by an inner Try lands here. The message is shown, and
            ' Excel's screen updating and alerts are restored before the method exits.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            'STOP PROGRESS BAR
            EndProgressBar()
            Exit Sub
        End Try
    End Sub
End Class
