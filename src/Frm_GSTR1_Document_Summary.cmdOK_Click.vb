' Handles the OK button of the GSTR1 document summary form. It builds an XML export request,
' either plain or with the picked date range, and obtains the response through
' Response_TallyRequest. It then strips encoded line breaks and quotes, parses the reply into
' DGV_Display and writes an activity log entry. Next it copies the grid into a new worksheet by
' way of the clipboard, formats that sheet and closes the form. Shared state runs through
' module-level values such as RequestXML, gReSecFld, GFName, pfFolderPath and the activity-log
' fields. ScreenUpdating and DisplayAlerts are switched off at the start and switched back on
' along every exit path.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data
Imports System
Imports System.Collections
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports Microsoft.Office.Interop
Imports WINCER_GRD
Imports Newtonsoft.Json

Partial Public Class Frm_GSTR1_Document_Summary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Excel screen updating and alerts are switched off for the whole run. Each early Exit Sub
    ''' below turns them back on first, so any new exit path added here must do the same, or Excel
    ''' stays frozen.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()
            ' Only the calendar dates are compared, so a start date equal to the end date is
            ' accepted. A start date one day after the end date shows the message and leaves
            ' before any request is built.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            ' Stays Nothing if the request step throws before Response_TallyRequest returns. The
            ' check further down relies on that.
            Dim responseData As String = Nothing

            RequestXML = Nothing


            Try
                ' The gateway option sends the report request with no period, so whatever period
                ' the source already has applies. The custom option adds SVFROMDATE and SVTODATE
                ' set statements. If neither button is checked, RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTTrglDocSummary DrillDown</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GSTTrglDocSummary DrillDown"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are joined as day/month/year with no leading zeros. For example, day 5
                    ' and month 4 give "5/4/" followed by the four-digit year. Each date is
                    ' wrapped in doubled quotes so it reaches the XML as a quoted value.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTTrglDocSummary DrillDown</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GSTTrglDocSummary DrillDown"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD>" & "<ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                Try
                    ' gReSecFld keeps the request text so the activity log can record it later
                    ' through ALgReSecFld.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try

                responseData = Nothing
                ' Runs after RequestXML and gReSecFld are set. An exception here goes to the outer
                ' catch below, which reports a connection error and leaves with the form still
                ' open.
                responseData = Response_TallyRequest()

                Try
                    ' Removes every "?" in the reply. If the reply is Nothing, Replace throws, the
                    ' empty catch keeps it Nothing, and the Nothing check below ends the run.
                    responseData = responseData.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Excel is restored before the message box, so the user can work with the workbook
                ' while the error is shown.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic a String compared with Nothing is also true for an empty string. So
            ' both a missing reply and an empty reply end here silently, skip Me.Close, and leave
            ' the form open.
            If responseData = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim strText = responseData
                ' The encoded CR/LF and &quot; entities are stripped before parsing. Multi-line
                ' text joins into one line, and quoted text loses its quote marks.
                Dim regExPattern As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Removes the entity text itself, so a value such as "Line&#13;&#10;Two" becomes
                ' "LineTwo" and &quot; marks disappear entirely.
                Dim strOutput As String = regExPattern.Replace(strText, "")
                responseData = strOutput
            Catch ex As Exception

            End Try

            Try
                'To Load XML files into XML DOM object
                Dim Doc As New System.Xml.XmlDocument
                Try
                    ' First tries to parse the reply text directly. If that fails, GetNewXMLFile
                    ' is given the reply, and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead. That file is deleted near the end of this method.
                    Doc.Load(New StringReader(responseData))
                Catch ex As Exception
                    GetNewXMLFile(responseData)
                    Doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                'To Select particular nodes in XML and store into XML NODE List
                Dim nodeList1 As XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")
                'To Read the data from node list
                For Each node As XmlNode In nodeList1
                    'To Select particular nodes in XML and store into XML NODE List
                    Dim nodeLists As XmlNodeList = node.SelectNodes("GSTTRGLVCHPARTICULARS")
                    ' Each of the six element lists below is gathered separately in document
                    ' order. The entries at the same index across the lists make up one grid row:
                    ' particulars, serial from, serial to, total, cancelled and nature of
                    ' document.
                    Dim val7 As String = Nothing
                    Dim GrList7 As New ArrayList
                    For Each nodes As XmlNode In nodeLists
                        Try
                            val7 = nodes.InnerText
                            GrList7.Add(val7)
                        Catch ex As Exception
                        End Try
                    Next

                    'To Select particular nodes in XML and store into XML NODE List
                    Dim nodeLists1 As XmlNodeList = node.SelectNodes("GSTSRNOFROM")
                    Dim val As String = Nothing
                    Dim GrList As New ArrayList
                    For Each nodes As XmlNode In nodeLists1
                        Try
                            val = nodes.InnerText
                            GrList.Add(val)
                        Catch ex As Exception
                        End Try
                    Next
                    'To Select particular nodes in XML and store into XML NODE List
                    Dim nodeLists2 As XmlNodeList = node.SelectNodes("GSTSRNOTO")
                    Dim val1 As String = Nothing
                    Dim GrList1 As New ArrayList
                    For Each nodes As XmlNode In nodeLists2
                        Try
                            val1 = nodes.InnerText
                            GrList1.Add(val1)
                        Catch ex As Exception
                        End Try
                    Next
                    'To Select particular nodes in XML and store into XML NODE List
                    Dim nodeLists3 As XmlNodeList = node.SelectNodes("GSTTOTALNUMBER")
                    Dim val2 As String = Nothing
                    Dim GrList2 As New ArrayList
                    For Each nodes As XmlNode In nodeLists3
                        Try
                            val2 = nodes.InnerText
                            GrList2.Add(val2)
                        Catch ex As Exception
                        End Try
                    Next
                    'To Select particular nodes in XML and store into XML NODE List
                    Dim nodeLists4 As XmlNodeList = node.SelectNodes("GSTCANCELEDNUMBER")
                    Dim val3 As String = Nothing
                    Dim GrList3 As New ArrayList
                    For Each nodes As XmlNode In nodeLists4
                        Try
                            val3 = nodes.InnerText
                            GrList3.Add(val3)
                        Catch ex As Exception
                        End Try
                    Next

                    'To Select particular nodes in XML and store into XML NODE List
                    Dim nodeLists5 As XmlNodeList = node.SelectNodes("GSTNATUREOFDOCNUMBER")
                    Dim val5 As String = Nothing
                    Dim GrList5 As New ArrayList
                    For Each nodes As XmlNode In nodeLists5
                        Try
                            val5 = nodes.InnerText
                            GrList5.Add(val5)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The row count follows the GSTTRGLVCHPARTICULARS count. If another list is
                    ' shorter, its index throws and the per-cell catch leaves that cell blank. For
                    ' example, with 3 particulars and 2 GSTSRNOFROM values, row 3 has an empty
                    ' column 1. Extra entries in longer lists are never shown.
                    For i As Integer = 0 To nodeLists.Count - 1 Step +1
                        ' The row is added before its cells are written, so RowCount - 1 always
                        ' points at this new row.
                        DGV_Display.Rows.Add()
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GrList7(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = GrList(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = GrList1(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = GrList2(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = GrList3(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = GrList5(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next

                'TCAAT - Store Activity Logs:
                GFName = "GSTR1_Doc_Summary"

                ''Active log
                Try
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try

                    ' The activity-log fields are filled before TCAAT_AddTo_Table(1) reads them.
                    ' Each workbook lookup sits in its own Try, so a missing active workbook or
                    ' sheet leaves that field at its previous value instead of stopping the log.
                    gReReRunStatus = False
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
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            ' Both branches insert a sheet after the active one, and the new sheet becomes active.
            ' It is named from ListOfSheetNames(GFName). If the rename throws, the current
            ' millisecond count, 0 to 999, is appended to the name and the rename is tried again.
            Dim TitileName As String = Nothing
            'Checking DataGridViewGird values is empty or not
            If DGV_Display.RowCount = 0 Then
                'Create and Insert new worksheet in excel work book 
                Dim xlNewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                'Create a distinct sheet name and rename to new worksheet name 
                TitileName = GFName
                Try
                    Dim sheetname As String = ListOfSheetNames(TitileName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                Catch ex As Exception
                    Dim sheetname As String = ListOfSheetNames(TitileName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname & Now.Millisecond
                End Try
            Else
                'Create and Insert new worksheet in excel work book 
                Dim xlNewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                'Create a distinct sheet name and rename to new worksheet name 
                TitileName = GFName
                Try
                    Dim sheetname As String = ListOfSheetNames(TitileName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                Catch ex As Exception
                    Dim sheetname As String = ListOfSheetNames(TitileName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname & Now.Millisecond
                End Try
                Try
                    ' Runs after the new sheet is active and before any data reaches it.
                    Delimiters()
                Catch ex As Exception

                End Try
                'To Insert header to new worksheet in excel
                For n As Integer = 0 To DGV_Display.Columns.Count - 1
                    ' Excel cells are 1-based, so grid column n goes to sheet column n + 1 in row
                    ' 1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, n + 1) = DGV_Display.Columns(n).HeaderText.ToString
                Next
                'To Set Bold to headers
                Dim xlWrkSht As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim xlSht As Object
                xlSht = xlWrkSht
                xlSht.Range("A1", misValue).EntireRow.Font.Bold = True
                'Copy datagridview values to Excel sheet
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                ' GetClipboardContent returns the selected cells as tab-separated Unicode text.
                ' That text is placed on the system clipboard so the sheet's Paste can split it
                ' into cells.
                Dim result As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)
                xlSht.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                xlSht.Paste()
                Clipboard.Clear()

                xlSht = Nothing

                ' The local sheet reference is released here. The formatting below reaches the
                ' same sheet again through ActiveSheet.
                releaseObject1(xlWrkSht)
                'To Format the Excel
                'Excel Formatting
                'To Set Tab Color
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                'To Auto fit the Column width
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                'To Set Vertical Alignment
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                'To Set Horizontal Alignment
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Column A is left-aligned separately after the whole used range is set to left
                ' alignment.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                'To Select particular Rows in Excel
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                'Freeze header
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                'To Set  Vertical  and Horizontal alignment for particular Range in Excel
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim i As Object
                ' Any column wider than 80 after autofit is capped at 80 and set to wrap. Long
                ' text then grows the row height instead of the column width.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    ''Wrap Text to Super Long Content
                    If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Alignment is set in this order: column A left, columns B to F right, then row 1
                ' centred. Because the row-1 step comes last, the header cells in B to F end up
                ' centred rather than right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                'To Move to the Beginning of the Sheet
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch NSFE As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                'To Move to the Beginning of the Sheet
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch NSFE As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                'To Move to the Beginning of the Sheet
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch NSFE As Exception
            End Try

            EndProgressBar()
            Try
                ' Removes the file that the fallback parse may have created, so a later run cannot
                ' load stale data from it. A failure to delete is ignored.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ''Use Range Selection as ActiveCell or ActiveSheet is having the Autofiter filterMode = True
            Try
                ' Applying AutoFilter from A1 adds filter buttons to the header row of the data
                ' block that starts at A1.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch NSFE As Exception
            End Try
            Try
                ' Both calls run in one Try, so if HormoniseColName throws, HormoniseWorksheetName
                ' is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch NSFE As Exception
            End Try
            Try
                ' Only cells A2 to E2 are tested. When all of them are empty, including the case
                ' where the grid had no rows, the whole sheet is cleared, headers too, and
                ' replaced with a single message.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing _
                And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing _
                And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch NSFE As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' EndProgressBar is called twice in this catch; the call after the restore repeats the
            ' one made before the message box.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndProgressBar()
        End Try
        ' Reached after the main Try completes or its catch runs. The early Exit Sub paths skip
        ' it, so after those the form stays open for another attempt.
        Me.Close()
        ' Repeats the restore so Excel is left updating and showing alerts whichever path reached
        ' the close.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
