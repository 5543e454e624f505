' Fetches the sales orders export as XML through GlobalVariable1, cleans the response text, reads
' the order fields into parallel lists and fills DGV_Display with one row per order. The grid is
' then copied through the clipboard onto a new worksheet placed after the active one, which is
' formatted, filtered, given a frozen header and a caption row. The request text, sheet names,
' activity log and progress bar all go through shared fields and methods on GlobalVariable1, so
' RequestXML and gReSecFld must be set before the response is fetched and the log is written.
' Every early exit ends the progress bar and turns Excel screen updating back on.
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.Logging
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Management
Partial Public Class Frm_SalesRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in a fixed order: request, clean, parse into the grid, log, then build
    ''' and format the sheet. Each small step has its own Try, so a failure in one cell or one
    ''' formatting step is swallowed. A failure in the connection or in parsing shows a message and
    ''' ends the method.
    ''' </summary>
    Private Sub SalesOrderUsing_SalesOrderTable()
        Try
            ' The progress bar started here is closed again on each exit path below, as well as at
            ' the normal end.
            GlobalVariable1.STartProgressBar()
            Dim values As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' The two radio buttons pick the request. The gateway option asks for the report
                ' with no date variables, and the custom option adds a date range. If neither is
                ' checked, RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then                                                'To Access Data from Live Tally
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Sales Orders</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "</STATICVARIABLES>" & "<TDL><TDLMESSAGE><REPORT NAME=""Sales Orders"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC>" & "</BODY>" & "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are built as day/month/year with no zero padding and wrapped in
                    ' literal double quotes. A start of day 5, month 3 is sent as 5/3/ followed by
                    ' the four-digit year, all inside quote characters.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Sales Orders</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<SVFROMDATE TYPE=""Date"">" & """" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """" & "</SVFROMDATE>" & "<SVTODATE TYPE=""Date"">" & """" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """" & "</SVTODATE>" & "</STATICVARIABLES>" & "<TDL><TDLMESSAGE><REPORT NAME=""Sales Orders"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC>" & "</BODY>" & "</ENVELOPE>"
                End If

                Try
                    ' The request text is kept in gReSecFld so the activity log below can record
                    ' it as ALgReSecFld.
                    GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception
                End Try

                values = Nothing
                ' Response_TallyRequest takes no argument, so the request it sends must come from
                ' shared state such as the RequestXML set above. Any exception it throws lands in
                ' the catch that reports a connection error.
                values = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Strips every question mark from the response, including any inside data
                    ' values. If the response is Nothing, Replace throws and the swallowed error
                    ' leaves values as Nothing, which the check below handles.
                    values = values.Replace("?", "")
                Catch ex As Exception
                End Try

                'To Remove Invalid Characters from XML File Genrated i.e. present inside data string

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' This path reports a connection failure. Like the other early exits, it ends the
                ' progress bar and restores screen updating before leaving.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try

            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string. Both a missing and an empty response therefore end the method here, without
            ' a message.
            If values = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Try
                Dim input As String = values
                ' Encoded line breaks and &quot; are removed outright rather than replaced by a
                ' space. Text that spanned lines is joined without a gap, and quote marks
                ' disappear from the data.
                Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replacement As String = ""
                Dim result As String = pattern.Replace(input, replacement)
                values = result
            Catch ex As Exception
            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before loading. Left in place, it would make the parse fail.
                values = values.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try


            Try
                Dim Xmldata As XmlDocument = New XmlDocument
                Try
                    Xmldata.Load(New StringReader(values))
                Catch ex As Exception
                    ' When the text still does not parse, GetNewXMLFile is given the text and the
                    ' document is loaded from the fixed test_Db.XML path under pfFolderPath. If
                    ' that load also fails, the outer catch shows the error and exits. The file is
                    ' deleted near the end of the method.
                    GetNewXMLFile(values)
                    Xmldata.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim DORDATE_String As String = ""                                                                                'Date field in XML File
                ' Each field gets its own list, filled in document order. Rows are formed later by
                ' matching the same index across the lists, so the export is read as a flat run of
                ' sibling elements with one of each field per order.
                Dim DORDATE_ArrayList As New ArrayList()
                Dim DORNAME_String As String = ""                                                                       'Name field in XML File
                Dim DORNAME_ArrayList As New ArrayList()
                Dim DORITEM_String As String = ""
                Dim DORITEM_ArrayList As New ArrayList()
                Dim DORPNDGQTY_String As String = ""
                Dim DORPNDGQTY_ArrayList As New ArrayList()
                Dim DORRATE_String As String = ""
                Dim DORRATE_ArrayList As New ArrayList()
                Dim DORVALUE_String As String = ""
                Dim DORVALUE_ArrayList As New ArrayList()
                Dim DORDUEON_String As String = ""
                Dim DORDUEON_ArrayList As New ArrayList()
                Dim ORDERDUEDAYS_String As String = ""
                Dim ORDERDUEDAYS_ArrayList As New ArrayList()

                Dim ds As XmlNodeList  'For XML File without Namespace
                ' The absolute path /ENVELOPE matches only the document root, and only when it is
                ' named ENVELOPE, so the loop runs once or not at all. Any other root leaves the
                ' grid empty.
                ds = Xmldata.DocumentElement.SelectNodes("/ENVELOPE")

                For Each row As XmlNode In ds

                    Dim DORDATE As XmlNodeList
                    DORDATE = row.SelectNodes("DORDATE")

                    ' SelectNodes with a bare name matches only direct children of the envelope,
                    ' so the same field nested deeper is not read.
                    For Each row1 As XmlNode In DORDATE
                        Try
                            DORDATE_String = row1.InnerText
                            DORDATE_ArrayList.Add(DORDATE_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DORNAME As XmlNodeList
                    DORNAME = row.SelectNodes("DORNAME")

                    For Each row1 As XmlNode In DORNAME
                        Try
                            DORNAME_String = row1.InnerText
                            DORNAME_ArrayList.Add(DORNAME_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DORITEM As XmlNodeList
                    DORITEM = row.SelectNodes("DORITEM")

                    For Each row1 As XmlNode In DORITEM
                        Try
                            DORITEM_String = row1.InnerText
                            DORITEM_ArrayList.Add(DORITEM_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DORPNDGQTY As XmlNodeList
                    DORPNDGQTY = row.SelectNodes("DORPNDGQTY")

                    For Each row1 As XmlNode In DORPNDGQTY
                        Try
                            DORPNDGQTY_String = row1.InnerText
                            DORPNDGQTY_ArrayList.Add(DORPNDGQTY_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DORRATE As XmlNodeList
                    DORRATE = row.SelectNodes("DORRATE")

                    For Each row1 As XmlNode In DORRATE
                        Try
                            DORRATE_String = row1.InnerText
                            DORRATE_ArrayList.Add(DORRATE_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DORVALUE As XmlNodeList
                    DORVALUE = row.SelectNodes("DORVALUE")

                    For Each row1 As XmlNode In DORVALUE
                        Try
                            DORVALUE_String = row1.InnerText
                            DORVALUE_ArrayList.Add(DORVALUE_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DORDUEON As XmlNodeList
                    DORDUEON = row.SelectNodes("DORDUEON")

                    For Each row1 As XmlNode In DORDUEON
                        Try
                            DORDUEON_String = row1.InnerText
                            DORDUEON_ArrayList.Add(DORDUEON_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim ORDERDUEDAYS As XmlNodeList
                    ORDERDUEDAYS = row.SelectNodes("ORDERDUEDAYS")

                    For Each row1 As XmlNode In ORDERDUEDAYS
                        Try
                            ORDERDUEDAYS_String = row1.InnerText
                            ORDERDUEDAYS_ArrayList.Add(ORDERDUEDAYS_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim frmdat As String = Nothing
                    Dim todat As String = Nothing

                    ' The number of DORDATE elements sets the number of rows. If another list is
                    ' shorter, reading past its end throws, the catch leaves that cell empty and
                    ' the row is kept. Extra entries in a longer list are ignored. For example,
                    ' three dates and two names give three rows, with an empty name in the third.
                    For i As Integer = 0 To DORDATE.Count - 1
                        DGV_Display.Rows.Add()

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DORDATE_ArrayList(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DORNAME_ArrayList(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DORITEM_ArrayList(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DORPNDGQTY_ArrayList(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = DORPNDGQTY_ArrayList(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = DORRATE_ArrayList(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = DORVALUE_ArrayList(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = DORDUEON_ArrayList(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = ORDERDUEDAYS_ArrayList(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            'Activity Log
            GlobalVariable1.GFName = "Sales_AllOrders"
            ' The activity log entry is skipped when TCAAT_Rerun_Status is "Yes". It is written
            ' before the empty-result check, so a run that finds no records is still logged.
            Try
                If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        ' A failure to get the company name is ignored, and the log entry is still
                        ' written.
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
                    Try
                        ' Workbook and sheet details are read before the output sheet is added, so
                        ' the log names the sheet that was active when the run started.
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.ALgReintFld = "Sales_AllOrders"
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                End If
            Catch ex2 As Exception
            End Try


            ' When the grid is empty, no worksheet is added and the user sees a message instead.
            If DGV_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Dim objWorkSheet As Object
            ' Before is omitted and After is the active sheet, so the new sheet lands right after
            ' it and becomes active. From here on, ActiveSheet refers to the output sheet.
            objWorkSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FName As String
            FName = GlobalVariable1.GFName
            Try
                ' The sheet name comes from ListOfSheetNames keyed by GFName. If the lookup or the
                ' rename fails, the sheet keeps its default name.
                Dim shtname As String = GlobalVariable1.ListOfSheetNames(FName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = shtname
            Catch ex As Exception
            End Try

            Try
                GlobalVariable1.Delimiters()

            Catch ex As Exception

            End Try

            For i As Integer = 0 To DGV_Display.Columns.Count - 1
                ' Headers are written from each grid column's HeaderText into row 1, so the
                ' sheet's columns follow the grid's column order.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString   'To Write the Dataset in the Sheet
            Next


            objWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim xlsheet As Object
            xlsheet = objWorkSheet
            xlsheet.Range("A1", misValue).EntireRow.Font.Bold = True                                                             'To Bold First Row i.e. Header Row
            ' Copying without header text limits the pasted block to data rows, because row 1
            ' already holds the headers.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            ' The grid's content as Unicode text has tab-separated cells and one line per row,
            ' which Excel splits back into cells on paste. The user's clipboard is overwritten
            ' here and cleared after the paste.
            Dim clipText As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
            ' The target starts at A2 and ends at the last grid column, on the row equal to the
            ' row count plus one. With nine columns and three rows, it runs to row 4 in the column
            ' that ConvertToLetter gives for 9.
            xlsheet.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
            xlsheet.Paste()
            Clipboard.Clear()
            xlsheet = Nothing
            ' After this call the code reaches the output sheet only through ActiveSheet, never
            ' through objWorkSheet.
            releaseObject1(objWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33                                             'To Change the Color of the Sheet

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected first, so the frozen pane sits above it and keeps the header row
            ' in view.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Any column that autofit made wider than 80 is capped at 80 and set to wrap, so long
            ' text stays readable without a very wide column.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:B").Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:E").Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:H").Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select
                ' Comma number style is applied to the rate and value columns, F and G.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' Row 1 is centred last, because the column-wide alignments above also changed the
                ' header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Catch ex As Exception
            End Try

            GlobalVariable1.EndProgressBar()

            Try
                ' The temporary file exists only if the fallback load ran. The Exists check skips
                ' the delete otherwise, and any delete error is ignored.
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the region around it, which at this point is the
                ' header plus the data.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            ' FreezeHeaderRow is outside any inner Try. If it fails, the outer catch runs and the
            ' caption row and form close below are skipped.
            GlobalVariable1.FreezeHeaderRow()


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                ' Inserting at row 2 pushes every data row down by one and copies formatting from
                ' row 1 above, so the new row starts with the header's formatting.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Sales Orders Outstanding:"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlCenter
                    .VerticalAlignment = Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With

                ' A2:C2 is merged to hold the caption, then set to left alignment and a single
                ' underline.
                Globals.ThisAddIn.Application.Selection.Merge()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .VerticalAlignment = Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = True
                End With

                Globals.ThisAddIn.Application.Selection.Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleSingle
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' Closing the form does not stop this method, so the two Excel settings below still
            ' run afterwards.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Reports any failure not handled above, ends the progress bar, and restores both
            ' screen updating and alerts.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

End Class
