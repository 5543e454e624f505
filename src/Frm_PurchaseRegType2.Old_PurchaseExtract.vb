' Asks an external accounting server for its purchase vouchers as XML and copies the result into a
' new Excel worksheet. It builds an export request from the form's source and detail options and
' sends it through Response_TallyRequest. The reply is cleaned and parsed, and the k-th DSPACCNAME
' name is paired with the k-th EXTRACTAMOUNT node to fill the DGV_Display_Ext grid. Unless this is
' a rerun, the request and sheet details are then logged through TCAAT_AddTo_Table. Finally the
' grid is pasted below a header row on an added sheet, which is formatted and filtered.
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO
Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form

    Private Sub Old_PurchaseExtract()
        ' Alerts and screen updating are switched off for the whole run, and each exit path in
        ' this method switches them back on before leaving.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date parts are compared, so equal start and end dates pass. The check comes
            ' before the progress bar starts, so this exit has nothing to end.
            If Dtp_StartDate_Ext.Value.Date > Dtp_EndDate_Ext.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Every later exit calls EndProgressBar, so the bar is never left running after the
            ' method returns.
            STartProgressBar()
            Dim response As String = Nothing
            RequestXML = Nothing
            Try
                ' Rb_TallyGateway_Ext requests carry no SVFROMDATE or SVTODATE, so no period is
                ' sent. If neither Details nor Summary is checked, RequestXML stays Nothing.
                If Rb_TallyGateway_Ext.Checked = True Then
                    If Rb_Details_Ext.Checked = True Then
                        ' Details and Summary requests differ only in ExplodeFlag: Yes for
                        ' Details, No for Summary.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""><ADD> SET: ExtractMode :""Yes""</ADD><ADD> SET: ExplodeFlag :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    If Rb_Summary_Ext.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""><ADD> SET: ExtractMode :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                ElseIf Rb_Custom_Ext.Checked = True Then
                    If Rb_Details_Ext.Checked = True Then
                        ' Dates are written as day/month/year with no zero padding, so day 5 of
                        ' month 4 gives "5/4/" followed by the year.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""><ADD> SET: ExtractMode :""Yes""</ADD><ADD> SET: ExplodeFlag :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    If Rb_Summary_Ext.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""><ADD> SET: ExtractMode :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                End If
                Try
                    ' The request text is kept in gReSecFld so the activity log can record it
                    ' through ALgReSecFld later on.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                response = Nothing
                ' Any exception while the request is built or sent goes to the catch below, which
                ' reports a connection error and leaves.
                response = Response_TallyRequest()
                Try
                    ' Every question mark is stripped from the reply. A Nothing reply throws here,
                    ' the error is swallowed, and the empty-reply check below ends the run.
                    response = response.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' This path shows a message, unlike the empty-reply exit below, which ends
                ' silently.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' HttpReplace runs again here, after the request block, whether or not the call
                ' inside that block failed.
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic a string compared with Nothing is also equal to "", so an empty
            ' reply takes this silent exit too. The form stays open.
            If response = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else
                Try
                    Dim input As String = response
                    ' CR/LF character references and &quot; are removed before parsing. Line
                    ' breaks and double quotes therefore vanish from ledger names.
                    Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim output As String = rgx.Replace(input, "")
                    response = output
                Catch ex As Exception
                End Try
            End If
            Try
                Dim xmlfile As XmlDocument = New XmlDocument
                Dim xmlread_Nodes As XmlNodeList
                Try
                    ' If the cleaned text will not load as XML, the reply is passed to
                    ' GetNewXMLFile and the document is read instead from test_Db.XML under
                    ' pfFolderPath. That file is deleted near the end of a successful run.
                    xmlfile.Load(New StringReader(response))
                Catch ex As Exception
                    GetNewXMLFile(response)
                    xmlfile.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path matches the root only when it is ENVELOPE, so the outer loop
                ' runs once or not at all.
                xmlread_Nodes = xmlfile.DocumentElement.SelectNodes(String.Concat("/ENVELOPE"))
                Dim lcl_DSPDISPNAME_Ledgername As String = ""
                For Each RawROw As XmlNode In xmlread_Nodes

                    ' AmtNodeIncrement is the index of the current DSPACCNAME node, and it picks
                    ' which EXTRACTAMOUNT node supplies that name's amounts.
                    Dim AmtNodeIncrement As Integer = 0
                    Dim xmlread_FldFirstNodes As XmlNodeList = RawROw.SelectNodes(String.Concat("DSPACCNAME"))
                    For Each xmlnode_fld1 As XmlNode In xmlread_FldFirstNodes
                        Try
                            ' If DSPDISPNAME is missing, the error is swallowed and an empty name
                            ' is written for this amount.
                            lcl_DSPDISPNAME_Ledgername = xmlnode_fld1.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                            lcl_DSPDISPNAME_Ledgername = ""
                        End Try
                        Dim CounterInc_Amt As Integer = 0
                        Try
                            ' All EXTRACTAMOUNT siblings are scanned again for each name, and only
                            ' the one whose position equals the name's index is used. With names A
                            ' and B and amounts a0 and a1, A gets a0 and B gets a1. Names beyond
                            ' the last amount add no row, and amounts beyond the last name are
                            ' ignored.
                            Dim xmlread_FldThirdNodes As XmlNodeList = RawROw.SelectNodes(String.Concat("EXTRACTAMOUNT"))
                            For Each xmlnode_Fld333333333 As XmlNode In xmlread_FldThirdNodes
                                If AmtNodeIncrement = CounterInc_Amt Then
                                    Dim DRAMT As String = Nothing
                                    Dim CRAMT As String = Nothing
                                    Try
                                        DRAMT = xmlnode_Fld333333333.SelectSingleNode("EXTRACTDRAMT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        CRAMT = xmlnode_Fld333333333.SelectSingleNode("EXTRACTCRAMT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' GFName is set only when a row is added. If the reply gives
                                    ' no rows, GFName keeps whatever value it already held, and
                                    ' that value still names the new sheet and the log entry.
                                    If Rb_Details_Ext.Checked = True Then
                                        GFName = "Tally_PurRegExtract_Details"

                                        Try
                                            DGV_Display_Ext.Rows.Add()
                                            DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = lcl_DSPDISPNAME_Ledgername
                                            ' Only the debit has its minus sign stripped; the
                                            ' credit keeps its sign. If EXTRACTDRAMT was absent,
                                            ' DRAMT is Nothing and the debit cell is left empty
                                            ' while the credit is still written.
                                            DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = If(DRAMT, "").Replace("-", "")
                                            ' A missing EXTRACTCRAMT leaves CRAMT as Nothing, so
                                            ' the credit cell stays empty.
                                            DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = CRAMT
                                        Catch ex As Exception
                                        End Try
                                        ' After the matching amount the counter moves past the
                                        ' index, so later amount nodes under this name fall to the
                                        ' Else branch and are skipped.
                                        CounterInc_Amt = CounterInc_Amt + 1
                                    Else
                                        If Rb_Summary_Ext.Checked = True Then
                                            GFName = "Tally_PurRegExtract_Summary"
                                            Try
                                                DGV_Display_Ext.Rows.Add()
                                                DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = lcl_DSPDISPNAME_Ledgername
                                                DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = If(DRAMT, "").Replace("-", "")
                                                DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = CRAMT
                                            Catch ex As Exception
                                            End Try
                                            CounterInc_Amt = CounterInc_Amt + 1
                                        End If
                                    End If
                                Else
                                    ' Non-matching amount nodes only advance the counter until it
                                    ' reaches the name's index.
                                    CounterInc_Amt = CounterInc_Amt + 1
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        AmtNodeIncrement = AmtNodeIncrement + 1
                    Next
                Next
            Catch ex As Exception
                ' A failure while parsing or reading the nodes ends the run with the exception
                ' text, before any sheet is added.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' A rerun skips the activity log, so only first runs are recorded through
                ' TCAAT_AddTo_Table.
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try
                    ' The AL* fields are filled from the current function name, the request text
                    ' and the active workbook and sheet before TCAAT_AddTo_Table(1) is called.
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
                    ' Each workbook and sheet lookup has its own Try, so a missing workbook leaves
                    ' that field unchanged and still lets the log entry be written.
                    ALgReintFld = "Purchase - Extract"
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try
            If DGV_Display_Ext.RowCount = 0 Then
                ' The first argument (Before) is omitted and the second is the active sheet, so
                ' the new sheet goes after the current one and becomes active.
                ' ListOfSheetNames(GFName) supplies its name. If renaming fails, the default name
                ' stays.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim TESTGFNAME As String = GFName
                Try
                    Dim TESTGFNAMENEW As String = ListOfSheetNames(TESTGFNAME)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = TESTGFNAMENEW
                Catch ex As Exception
                End Try
            Else
                ' The non-empty branch adds and names the sheet the same way, then writes headers
                ' and pastes the grid.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim TESTGFNAME As String = GFName
                Try
                    Dim TESTGFNAMENEW As String = ListOfSheetNames(TESTGFNAME)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = TESTGFNAMENEW
                Catch ex As Exception
                End Try
                Dim column_index As Int32
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 takes the grid's column header texts, one per column starting at column A.
                ' Grid column 1 lands in B and column 2 in C.
                For column_index = 0 To DGV_Display_Ext.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column_index + 1) = DGV_Display_Ext.Columns(column_index).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The grid is copied without headers, since row 1 already has them. Its text
                    ' goes through the Windows clipboard and is pasted starting at A2.
                    DGV_Display_Ext.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display_Ext.SelectAll()
                    Dim lcllstr As String = TryCast(DGV_Display_Ext.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(lcllstr, TextDataFormat.UnicodeText)
                    ' The paste range ends at the letter ConvertToLetter returns for the column
                    ' count and at row RowCount + 1. For example, 10 grid rows end at row 11.
                    .Range("A2:" & ConvertToLetter(DGV_Display_Ext.ColumnCount) & DGV_Display_Ext.RowCount + 1, misValue).Select()
                    .Paste()
                    ' Clearing the clipboard also removes whatever the user had copied before this
                    ' run.
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Each used column is capped at width 80, and a capped column gets wrapped text so
                ' long names stay readable.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If
            ' Columns B and C hold the debit and credit amounts, so they get the Comma number
            ' style. This also runs on the empty-grid path.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Column A is left-aligned and columns B through Z are right-aligned, so the
                ' amount columns line up by their digits.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' This left alignment of row 1 replaces the centring set on the header row
                ' earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            EndProgressBar()
            Try
                ' The fallback parse file is deleted whether or not it was used this run.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is applied to the region around A1, so the header row gets filter
                ' buttons.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()

                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' If the first five cells of row 2 are all empty, the whole sheet is cleared and
                ' only "No Records Found" is left in A1. An empty grid always leads here, since
                ' its sheet never gets a data row.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes only on this success path. Every error exit above leaves it open.
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Any error not handled by an inner block ends here. Excel's state is restored before
            ' the message is shown.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub
End Class
