' Builds an XML export request for journal vouchers, sends it through Response_TallyRequest, and
' turns the reply into rows of a name column, a debit column and a credit column in
' DGV_Display_Ext. The radio buttons choose the request. The gateway option sends no period and
' the custom option adds the chosen start and end dates, while the details or summary option sets
' ExplodeFlag to Yes or No. After parsing, the grid is copied through the clipboard onto a new
' Excel worksheet named from GFName and formatted there, and an activity-log entry is written
' unless a rerun is in progress. Form and module fields carry values between the steps: RequestXML
' and gReSecFld hold the request text, GFName holds the sheet and log name, and the progress bar
' is ended on each exit path.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Mixpanel
Imports Newtonsoft.Json.Linq
Imports WINCER_GRD
Imports WINCER_PF

Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

#Region "Extract"

#Region "Extract - Old"

    ''' <summary>
    ''' Runs the whole extract in one pass: request, parse, fill the grid, log, then write and
    ''' format the sheet. Most single steps sit in their own Try with an empty Catch, so a failure
    ''' there is ignored and the run goes on. A failed request or a failed parse ends the run with a
    ''' message.
    ''' </summary>
    Private Sub Old_JournalExtract()
        Try
            STartProgressBar()
            ' Only the date parts are compared, so time of day is ignored. The check runs only
            ' for the custom option, the one that sends dates.
            If Rb_Custom_Ext.Checked = True AndAlso Dtp_StartDate_Ext.Value.Date > Dtp_EndDate_Ext.Value.Date Then
                EndProgressBar()
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim XmlText As String = Nothing
            ' RequestXML is reset so a request from an earlier run is not reused. It is set only
            ' inside the branches below, so if no matching pair of options is checked it stays
            ' Nothing.
            RequestXML = Nothing

            Try
                ' The gateway and custom requests are identical except for the period. The custom
                ' branch adds SVFROMDATE and SVTODATE, and the gateway branch sends no dates at
                ' all.
                If Rb_TallyGateway_Ext.Checked = True Then
                    If Rb_Details_Ext.Checked = True Then
                        ' ExplodeFlag Yes is used for the details view. The summary branch below
                        ' builds the same envelope with ExplodeFlag No.
                        RequestXML = "<ENVELOPE>" _
           & "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER>" _
           & "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
           & "</STATICVARIABLES><TDL><TDLMESSAGE>" _
           & "<REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes"">" _
           & "<ADD> SET: ExtractMode :""Yes""</ADD>" _
           & "<ADD> SET: ExplodeFlag :""Yes""</ADD>" _
           & "</REPORT>" _
           & "</TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Summary_Ext.Checked = True Then
                        RequestXML = "<ENVELOPE>" _
           & "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER>" _
           & "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
           & "</STATICVARIABLES><TDL><TDLMESSAGE>" _
           & "<REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes"">" _
           & "<ADD> SET: ExtractMode :""Yes""</ADD>" _
           & "<ADD> SET: ExplodeFlag :""No""</ADD>" _
           & "</REPORT>" _
           & "</TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                ElseIf Rb_Custom_Ext.Checked = True Then
                    If Rb_Details_Ext.Checked = True Then
                        ' Each date is built by joining the Day, Month and Year integers as text
                        ' with no zero padding. For example, day 5 of month 3 is written as 5/3/
                        ' followed by the year.
                        RequestXML = "<ENVELOPE>" _
                   & "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER>" _
                   & "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                   & "<SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE>" _
                   & "<SVTODATE TYPE=""Date"">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE>" _
                   & "</STATICVARIABLES><TDL><TDLMESSAGE>" _
                   & "<REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes"">" _
                   & "<ADD> SET: ExtractMode :""Yes""</ADD>" _
                   & "<ADD> SET: ExplodeFlag :""Yes""</ADD>" _
                   & "</REPORT>" _
                   & "</TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Summary_Ext.Checked = True Then
                        RequestXML = "<ENVELOPE>" _
                   & "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER>" _
                   & "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                   & "<SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE>" _
                   & "<SVTODATE TYPE=""Date"">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE>" _
                   & "</STATICVARIABLES><TDL><TDLMESSAGE>" _
                   & "<REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes"">" _
                   & "<ADD> SET: ExtractMode :""Yes""</ADD>" _
                   & "<ADD> SET: ExplodeFlag :""No""</ADD>" _
                   & "</REPORT>" _
                   & "</TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                End If

                Try
                    ' The request text is kept in gReSecFld, which is later copied into
                    ' ALgReSecFld for the activity log.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                XmlText = Nothing
                ' An exception from Response_TallyRequest is caught by the outer Catch below,
                ' which reports a connection error and stops before any parsing.
                XmlText = Response_TallyRequest()

                Try
                    ' Every question mark is removed from the reply before parsing. On a Nothing
                    ' reply, Replace throws and the empty Catch leaves XmlText as Nothing for the
                    ' check further down.
                    XmlText = XmlText.Replace("?", "")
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
                ' HttpReplace is called a second time here, outside the request block, and any
                ' failure is ignored.
                HttpReplace()
            Catch ex As Exception

            End Try

            ' With a String operand, = Nothing is also true for an empty string. A missing reply
            ' and an empty reply therefore both end the run here without any message.
            If XmlText = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try

                Dim myinput As String = XmlText
                ' Encoded line breaks and &quot; are deleted outright, not decoded, so names lose
                ' embedded breaks and quotation marks before parsing.
                Dim myStrpattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim myresult As String = myStrpattern.Replace(myinput, "")
                XmlText = myresult
            Catch ex As Exception

            End Try

            Try

                Dim doc As New System.Xml.XmlDocument
                Try
                    ' Parsing first tries the reply text directly. If that fails, the text is
                    ' handed to GetNewXMLFile and the document is loaded from test_Db.XML under
                    ' pfFolderPath, a file that is deleted near the end of the run. If that second
                    ' load also fails, the Catch further down shows the error.
                    doc.Load(New System.IO.StringReader(XmlText))
                Catch ex As Exception
                    GetNewXMLFile(XmlText)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' The XPath is absolute, so only a root ENVELOPE element can match. The outer loop
                ' therefore runs at most once.
                Dim itemNodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedName As String = Nothing
                Dim lOpeningDrAmt As String = Nothing
                Dim lOpeningCrAmt As String = Nothing


                For Each iNodes As XmlNode In itemNodes

                    ' cntJour is the position of the current DSPACCNAME node in its list.
                    Dim cntJour As Integer = 0

                    ' Each DSPACCNAME node supplies one display name, which is paired with an
                    ' amount node further down.
                    Dim NodeList_Jour As XmlNodeList = iNodes.SelectNodes("DSPACCNAME")
                    For Each nodeValue_Jour As XmlNode In NodeList_Jour


                        Try
                            ' LedName and the amounts are declared outside the loops, so a missing
                            ' node resets the value to empty instead of keeping the previous
                            ' ledger's value.
                            LedName = nodeValue_Jour.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                            LedName = ""

                        End Try


                        ' cntLedName restarts at zero for every name and counts its way through
                        ' the EXTRACTAMOUNT list.
                        Dim cntLedName As Integer = 0

                        ' EXTRACTAMOUNT is read from the envelope, not from the name node, so
                        ' names and amounts are two sibling lists linked only by their order. The
                        ' inner loop rescans the whole amount list for each name, so the work
                        ' grows with the square of the voucher count. Example: with names N0, N1,
                        ' N2 and amounts A0, A1, A2, when cntJour is 1 only the pass where
                        ' cntLedName is 1 writes a row, giving N1 with A1.
                        Dim NodeList_LedName As XmlNodeList = iNodes.SelectNodes("EXTRACTAMOUNT")
                        For Each nodeValue_LedName As XmlNode In NodeList_LedName

                            Dim skipRow As Boolean = False
                            ' Both modes pair entries by position. The details branch marks the
                            ' other positions as skipped and counts them further down, while the
                            ' summary branch counts them and moves straight to the next amount.
                            If Rb_Details_Ext.Checked = True Then
                                If Not cntJour = cntLedName Then
                                    skipRow = True
                                End If
                            ElseIf Rb_Summary_Ext.Checked = True Then
                                If Not cntJour = cntLedName Then
                                    cntLedName += 1
                                    Continue For
                                End If
                            End If

                            If Not skipRow Then
                                'Get Opening Values
                                Try
                                    ' When EXTRACTDRAMT is absent, SelectSingleNode returns
                                    ' Nothing, so InnerText throws and the amount becomes an empty
                                    ' string.
                                    lOpeningDrAmt = nodeValue_LedName.SelectSingleNode("EXTRACTDRAMT").InnerText
                                Catch ex As Exception
                                    lOpeningDrAmt = ""

                                End Try

                                Try
                                    lOpeningCrAmt = nodeValue_LedName.SelectSingleNode("EXTRACTCRAMT").InnerText
                                Catch ex As Exception
                                    lOpeningCrAmt = ""

                                End Try
                            End If


                            If Rb_Details_Ext.Checked = True Then
                                If Not skipRow Then
                                    ' GFName is also set after the loops, so with no rows it still
                                    ' matches this run. That value names the new sheet and the
                                    ' log entry.
                                    GFName = "JournalExtract_Details"
                                    Try
                                        'Adding Row To DataGridView
                                        DGV_Display_Ext.Rows.Add()
                                        'Adding Values From XML To DataGridView
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = LedName
                                        ' Replace strips every minus sign, so the grid holds
                                        ' unsigned amounts and the side is shown only by the
                                        ' column a value sits in. Cells 0 to 2 are written, and if
                                        ' the grid has fewer columns the empty Catch leaves a
                                        ' partly filled row.
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = lOpeningDrAmt.Replace("-", "")
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = lOpeningCrAmt.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                End If

                                ' This counter is advanced for both skipped and written positions,
                                ' so cntLedName stays in step with the amount list.
                                cntLedName += 1
                            End If

                            If Rb_Summary_Ext.Checked = True Then
                                GFName = "JournalExtract_Summary"
                                Try
                                    'Adding Row To DataGridView
                                    DGV_Display_Ext.Rows.Add()
                                    'Adding Values From XML To DataGridView
                                    DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = LedName
                                    DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = lOpeningDrAmt.Replace("-", "")
                                    DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = lOpeningCrAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                ' Only the matching position reaches this point, because every
                                ' other position has already left through Continue For above.
                                cntLedName += 1
                            End If

                        Next
                        ' Moves to the next name position, which the next scan of the amount list
                        ' must match.
                        cntJour += 1

                    Next

                Next
            Catch ex As Exception
                EndProgressBar()
                ' A parse failure ends the run here, before any sheet is added or any log entry is
                ' written.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            If Rb_Details_Ext.Checked = True Then
                GFName = "JournalExtract_Details"
            ElseIf Rb_Summary_Ext.Checked = True Then
                GFName = "JournalExtract_Summary"
            End If
            Try
                ' On a rerun, Exit Try skips the whole logging block, but the sheet is still built
                ' afterwards.
                If TCAAT_Rerun_Status = "Yes" Then
                    Exit Try
                End If

                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try

                ' The ALg fields take this run's values: GFName as the function name, the request
                ' text as the second field and a fixed label in ALgReintFld. TCAAT_AddTo_Table(1)
                ' is called after they are set.
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld

                Try
                    ' Workbook and sheet details are read before the new sheet is added, so they
                    ' describe the sheet that was active when the extract started. Each read is
                    ' allowed to fail on its own.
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

                ALgReintFld = "Journal - Extract"
                TCAAT_AddTo_Table(1)
            Catch ex As Exception

            End Try

            ' Both branches add a sheet after the active one, and Excel makes the added sheet
            ' active. Each then tries to rename it with the value ListOfSheetNames returns for
            ' GFName, and keeps the default name if that throws. With no rows, only the empty
            ' sheet is made and the No Records Found check further down fills it.
            If DGV_Display_Ext.RowCount = 0 Then
                Dim oWb2 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim RSNam As String = GFName
                Try
                    Dim RSNamA As String = ListOfSheetNames(RSNam)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = RSNamA
                Catch ex As Exception

                End Try


            Else

                Dim oWb2 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim RSNam As String = GFName
                Try
                    Dim RSNamA As String = ListOfSheetNames(RSNam)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = RSNamA
                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 receives the grid's column headers, one cell per grid column, starting at
                ' column A.
                For intColumnIndex As Integer = 0 To DGV_Display_Ext.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, intColumnIndex + 1) = DGV_Display_Ext.Columns(intColumnIndex).HeaderText.ToString
                Next


                Dim xlActiveSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim oWb3 As Object = xlActiveSheet

                oWb3.Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are left out of the copy because row 1 already holds them.
                DGV_Display_Ext.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                DGV_Display_Ext.SelectAll()

                ' The selected grid is turned into Unicode text and placed on the system
                ' clipboard, replacing whatever the user had there. The clipboard is cleared right
                ' after the paste.
                Dim clipText As String = TryCast(DGV_Display_Ext.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                Clipboard.SetText(clipText, TextDataFormat.UnicodeText)

                ' The paste area starts at A2 and spans one column per grid column and one row per
                ' grid row. With 3 columns and 10 rows, it runs from A2 to the letter
                ' ConvertToLetter gives for 3, followed by 11.
                oWb3.Range("A2:" & ConvertToLetter(DGV_Display_Ext.ColumnCount) & DGV_Display_Ext.RowCount + 1, misValue).Select()

                oWb3.Paste()
                Clipboard.Clear()
                oWb3 = Nothing
                releaseObject1(xlActiveSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before turning on FreezePanes freezes the rows above it, so the
                ' header row stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' After autofit, each used column wider than 80 is capped at 80 and set to wrap,
                ' so long names break over several lines instead of making one very wide column.
                For k = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select
                Next

            End If
            ' Comma style is applied to columns B and C, which hold the debit and credit amounts.
            ' This step and the ones after it also run on an empty sheet, each inside its own Try.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Column A is set to left alignment and columns B to Z to right alignment.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' Row 1 is then set to left alignment, which overrides the centring applied to the
                ' header row earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            EndProgressBar()
            Try
                ' The temporary XML file is removed whether or not the parse actually fell back to
                ' it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is applied to the region around A1, which adds filter buttons to the
                ' header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' HormoniseColName and HormoniseWorksheetName run on the sheet that is now active,
                ' and any failure in them is ignored.
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception

            End Try

            Try
                ' The sheet counts as empty when the first five cells of row 2 are all blank. In
                ' that case every cell is cleared and A1 shows No Records Found. This also covers
                ' the RowCount 0 path, where nothing was written below the headers.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form closes before ScreenUpdating and DisplayAlerts are turned back on.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any error not handled earlier ends here. The message is shown and ScreenUpdating and
            ' DisplayAlerts are restored, but the form is left open.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndProgressBar()
        End Try

    End Sub

#End Region
#End Region

End Class
