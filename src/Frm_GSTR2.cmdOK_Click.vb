' Pulls a GSTR2 summary from a remote export service into a new Excel worksheet when OK is
' clicked. The date range is checked first, then an XML export request is built and stored in
' RequestXML before Response_TallyRequest is called. The reply is cleaned and parsed into one list
' per field. The lists are joined by position into rows of DGV_Display, and the run is recorded
' through the activity log globals and TCAAT_AddTo_Table. A sheet is then added after the active
' one, and the grid is copied into it through the clipboard and formatted. Every exit path turns
' Excel screen updating and alerts back on, and the form closes only when the whole sequence
' succeeds.
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json

Partial Public Class Frm_GSTR2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles OK in three stages: request and response, parsing and logging, then writing to the
    ''' sheet. Each stage has its own catch, which shows a message and exits before Me.Close, so the
    ''' form stays open after any failure and the user can retry.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Both flags stay off until one of the exits below restores them. Any new Exit Sub must
        ' also set both back to True, or Excel will stay frozen and silent.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()
            ' Only the date parts are compared, so a start and end on the same day pass. A start
            ' on day 5 with an end on day 4 of the same month stops here with a message.
            If (Dtp_StartDate.Value.Date) > (Dtp_EndDate.Value.Date) Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim lResponse1 As String
            Dim lResponse2 As String
            lResponse1 = Nothing
            ' RequestXML is cleared first. If neither radio button is checked, it is still Nothing
            ' when the request is sent.
            RequestXML = Nothing
            lResponse2 = Nothing
            ' Turns the checkbox into the literal Yes or No that is spliced into the ADD SET line
            ' of both requests. The two branches cover both Boolean values, so lResponse2 is
            ' always set.
            If Chk_Ammen_ZeroVal.Checked = True Then
                lResponse2 = "Yes"
            ElseIf Chk_Ammen_ZeroVal.Checked = False Then
                lResponse2 = "No"
            End If
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' This request carries no from or to date, so the date pickers only take part
                    ' in the check above.
                    RequestXML = "<ENVELOPE>" & _
 "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTR2 Trgl</ID>" & _
 "</HEADER>" & _
 "<BODY>" & _
 "<DESC>" & _
  "<STATICVARIABLES>" & _
   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
  "</STATICVARIABLES>" & _
      "<TDL>" & _
      "<TDLMESSAGE>" & _
       "<REPORT NAME=""GSTR2 Trgl"" ISMODIFY=""Yes"">" & _
        "<ADD> SET: GST ShowNilAmmendments: " & lResponse2 & "</ADD>" & _
       "</REPORT>" & _
      "</TDLMESSAGE>" & _
      "</TDL>" & _
     "</DESC>" & _
    "</BODY>" & _
   "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' The dates are written as day/month/year with no zero padding, wrapped in
                    ' literal quotes made by the doubled "" pairs. For example, day 5 of month 7
                    ' gives "5/7/" followed by the four-digit year.
                    RequestXML = "<ENVELOPE>" & _
 "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTR2 Trgl</ID>" & _
 "</HEADER>" & _
 "<BODY>" & _
 "<DESC>" & _
  "<STATICVARIABLES>" & _
   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
  "</STATICVARIABLES>" & _
      "<TDL>" & _
      "<TDLMESSAGE>" & _
       "<REPORT NAME=""GSTR2 Trgl"" ISMODIFY=""Yes"">" & _
     "<ADD> SET: SVFROMDATE :""" & (Dtp_StartDate.Value.Day) & "/" & _
         (Dtp_StartDate.Value.Month) & "/" & (Dtp_StartDate.Value.Year) & """</ADD>" & _
        "<ADD> SET: SVTODATE :""" & (Dtp_EndDate.Value.Day) & "/" & _
       (Dtp_EndDate.Value.Month) & "/" & (Dtp_EndDate.Value.Year) & """</ADD>" & _
        "<ADD> SET: GST ShowNilAmmendments: " & lResponse2 & "</ADD>" & _
       "</REPORT>" & _
      "</TDLMESSAGE>" & _
      "</TDL>" & _
     "</DESC>" & _
    "</BODY>" & _
   "</ENVELOPE>"
                End If
                Try
                    ' Keeps a copy of the request text in gReSecFld, which is later copied into
                    ' ALgReSecFld for the activity log.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                lResponse1 = Nothing
                ' Called with no arguments after RequestXML has been assigned. The raw response
                ' text comes back here.
                lResponse1 = Response_TallyRequest()

                Try
                    ' Removes every question mark from the response. The empty catch absorbs the
                    ' exception from Replace when the response is Nothing, so lResponse1 stays
                    ' Nothing and the check below ends the run quietly.
                    lResponse1 = lResponse1.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace runs here and again after this block, and its exceptions are
                    ' ignored both times.
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Reached mainly by an exception from Response_TallyRequest, since the other steps
                ' in the block catch their own errors. It restores Excel and reports the
                ' connection error.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' Runs only when the connection block above finished without exiting.
                HttpReplace()
            Catch ex As Exception

            End Try


            ' In VB, comparing a String with Nothing using = treats Nothing as an empty string. So
            ' both a Nothing reply and an empty reply end the run here, with no message.
            If lResponse1 = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Try
                Dim input As String
                input = lResponse1
                Dim str As Regex
                ' Removes the encoded carriage return, line feed and quote entities instead of
                ' decoding them. The text A&#13;&#10;B becomes AB, and quote characters inside
                ' values disappear before parsing.
                str = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String
                result = str.Replace(input, "")
                lResponse1 = result
            Catch ex As Exception

            End Try
            Try
                Dim xmlDoc = New XmlDocument()
                Try
                    ' Parses the text directly first. If that fails, GetNewXMLFile gets the text,
                    ' and the document is loaded from test_Db.XML under pfFolderPath. If no
                    ' parsable file is there, Load throws and the catch at the end of this block
                    ' shows the message. The file is deleted near the end of the method.
                    xmlDoc.Load(New StringReader(lResponse1))
                Catch ex As Exception
                    GetNewXMLFile(lResponse1)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try
                ' The absolute path matches only the document element, and only when it is named
                ' ENVELOPE. The loop therefore runs once or not at all, and a root with another
                ' name leaves the grid unchanged.
                Dim xlfNodeRef1 As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each xlfNodeRef As XmlNode In xlfNodeRef1
                    ' Each field is collected from the direct children of ENVELOPE into its own
                    ' list. Rows are later joined by index, so the nth GSTTABLENUMBER belongs to
                    ' the nth GSTVCHPARTICULARS only if the reply lists every field in the same
                    ' row order.
                    Dim GSTTABLENUMBER As XmlNodeList = xlfNodeRef.SelectNodes("GSTTABLENUMBER")
                    Dim GSTTABLENUMBERitem As String = Nothing
                    Dim GSTTABLENUMBERar As New ArrayList()
                    For Each xNRef As XmlNode In GSTTABLENUMBER
                        Try
                            GSTTABLENUMBERitem = xNRef.InnerText
                            GSTTABLENUMBERar.Add(GSTTABLENUMBERitem)
                        Catch ea As Exception
                        End Try
                    Next
                    Dim GSTVCHPARTICULARS As XmlNodeList = xlfNodeRef.SelectNodes("GSTVCHPARTICULARS")
                    Dim GSTVCHPARTICULARSitem As String = Nothing
                    Dim GSTVCHPARTICULARSar As New ArrayList()
                    For Each xNRef As XmlNode In GSTVCHPARTICULARS
                        Try
                            GSTVCHPARTICULARSitem = xNRef.InnerText
                            GSTVCHPARTICULARSar.Add(GSTVCHPARTICULARSitem)
                        Catch ea As Exception
                        End Try
                    Next
                    Dim GSTVCHCOUNT As XmlNodeList = xlfNodeRef.SelectNodes("GSTVCHCOUNT")
                    Dim GSTVCHCOUNTitem As String = Nothing
                    Dim GSTVCHCOUNTar As New ArrayList()
                    For Each xNRef As XmlNode In GSTVCHCOUNT
                        Try
                            GSTVCHCOUNTitem = xNRef.InnerText
                            GSTVCHCOUNTar.Add(GSTVCHCOUNTitem)
                        Catch ea As Exception
                        End Try
                    Next
                    ' Every minus sign in the amount fields is removed, here and in the loops
                    ' below, so the sheet shows absolute values. For example, -1500.00 becomes
                    ' 1500.00.
                    Dim GSTVCHASSESSABLEVALUE As XmlNodeList = xlfNodeRef.SelectNodes("GSTVCHASSESSABLEVALUE")
                    Dim GSTVCHASSESSABLEVALUEitem As String = Nothing
                    Dim GSTVCHASSESSABLEVALUEar As New ArrayList()
                    For Each xNRef As XmlNode In GSTVCHASSESSABLEVALUE
                        Try
                            GSTVCHASSESSABLEVALUEitem = xNRef.InnerText
                            Try
                                GSTVCHASSESSABLEVALUEitem = GSTVCHASSESSABLEVALUEitem.Replace("-", "")
                            Catch ea As Exception

                            End Try
                            GSTVCHASSESSABLEVALUEar.Add(GSTVCHASSESSABLEVALUEitem)
                        Catch ea As Exception
                        End Try
                    Next
                    Dim GSTVCHIGSTAMOUNT As XmlNodeList = xlfNodeRef.SelectNodes("GSTVCHIGSTAMOUNT")
                    Dim GSTVCHIGSTAMOUNTitem As String = Nothing
                    Dim GSTVCHIGSTAMOUNTar As New ArrayList()
                    For Each xNRef As XmlNode In GSTVCHIGSTAMOUNT
                        Try
                            GSTVCHIGSTAMOUNTitem = xNRef.InnerText
                            Try
                                GSTVCHIGSTAMOUNTitem = GSTVCHIGSTAMOUNTitem.Replace("-", "")
                            Catch ea As Exception

                            End Try
                            GSTVCHIGSTAMOUNTar.Add(GSTVCHIGSTAMOUNTitem)
                        Catch ea As Exception
                        End Try
                    Next
                    Dim GSTVCHCGSTAMOUNT As XmlNodeList = xlfNodeRef.SelectNodes("GSTVCHCGSTAMOUNT")
                    Dim GSTVCHCGSTAMOUNTitem As String = Nothing
                    Dim GSTVCHCGSTAMOUNTar As New ArrayList()
                    For Each xNRef As XmlNode In GSTVCHCGSTAMOUNT
                        Try
                            GSTVCHCGSTAMOUNTitem = xNRef.InnerText
                            Try
                                GSTVCHCGSTAMOUNTitem = GSTVCHCGSTAMOUNTitem.Replace("-", "")
                            Catch ea As Exception

                            End Try
                            GSTVCHCGSTAMOUNTar.Add(GSTVCHCGSTAMOUNTitem)
                        Catch ea As Exception
                        End Try
                    Next
                    Dim GSTVCHSGSTAMOUNT As XmlNodeList = xlfNodeRef.SelectNodes("GSTVCHSGSTAMOUNT")
                    Dim GSTVCHSGSTAMOUNTitem As String = Nothing
                    Dim GSTVCHSGSTAMOUNTar As New ArrayList()
                    For Each xNRef As XmlNode In GSTVCHSGSTAMOUNT
                        Try
                            GSTVCHSGSTAMOUNTitem = xNRef.InnerText
                            Try
                                GSTVCHSGSTAMOUNTitem = GSTVCHSGSTAMOUNTitem.Replace("-", "")
                            Catch ea As Exception

                            End Try
                            GSTVCHSGSTAMOUNTar.Add(GSTVCHSGSTAMOUNTitem)
                        Catch ea As Exception
                        End Try
                    Next
                    Dim GSTVCHADDCESSAMOUNT As XmlNodeList = xlfNodeRef.SelectNodes("GSTVCHADDCESSAMOUNT")
                    Dim GSTVCHADDCESSAMOUNTitem As String = Nothing
                    Dim GSTVCHADDCESSAMOUNTar As New ArrayList()
                    For Each xNRef As XmlNode In GSTVCHADDCESSAMOUNT
                        Try
                            GSTVCHADDCESSAMOUNTitem = xNRef.InnerText
                            Try
                                GSTVCHADDCESSAMOUNTitem = GSTVCHADDCESSAMOUNTitem.Replace("-", "")
                            Catch ea As Exception
                            End Try
                            GSTVCHADDCESSAMOUNTar.Add(GSTVCHADDCESSAMOUNTitem)
                        Catch ea As Exception
                        End Try
                    Next

                    Dim GSTVCHTOTALTAXAMOUNT As XmlNodeList = xlfNodeRef.SelectNodes("GSTVCHTOTALTAXAMOUNT")
                    Dim GSTVCHTOTALTAXAMOUNTitem As String = Nothing
                    Dim GSTVCHTOTALTAXAMOUNTar As New ArrayList()
                    For Each xNRef As XmlNode In GSTVCHTOTALTAXAMOUNT
                        Try
                            GSTVCHTOTALTAXAMOUNTitem = xNRef.InnerText
                            Try
                                GSTVCHTOTALTAXAMOUNTitem = GSTVCHTOTALTAXAMOUNTitem.Replace("-", "")
                            Catch ea As Exception
                            End Try
                            GSTVCHTOTALTAXAMOUNTar.Add(GSTVCHTOTALTAXAMOUNTitem)
                        Catch ea As Exception
                        End Try
                    Next
                    Dim GSTVCHTOTALINVOICEAMOUNT As XmlNodeList = xlfNodeRef.SelectNodes("GSTVCHTOTALINVOICEAMOUNT")
                    Dim GSTVCHTOTALINVOICEAMOUNTitem As String = Nothing
                    Dim GSTVCHTOTALINVOICEAMOUNTar As New ArrayList()
                    For Each xNRef As XmlNode In GSTVCHTOTALINVOICEAMOUNT
                        Try
                            GSTVCHTOTALINVOICEAMOUNTitem = xNRef.InnerText
                            Try
                                GSTVCHTOTALINVOICEAMOUNTitem = GSTVCHTOTALINVOICEAMOUNTitem.Replace("-", "")
                            Catch ea As Exception
                            End Try
                            GSTVCHTOTALINVOICEAMOUNTar.Add(GSTVCHTOTALINVOICEAMOUNTitem)
                        Catch ea As Exception
                        End Try
                    Next

                    ' The number of rows comes from the GSTVCHPARTICULARS count alone. Each cell
                    ' is set inside its own Try, so when a list is shorter the index error leaves
                    ' that cell blank. With 3 particulars and 2 IGST values, row 3 has an empty
                    ' column 4. Entries past the particulars count are dropped.
                    For i As Integer = 0 To (GSTVCHPARTICULARS.Count - 1)
                        ' New rows are added after whatever DGV_Display already holds. RowCount -
                        ' 1 is taken as the row just added.
                        DGV_Display.Rows.Add()
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GSTTABLENUMBERar(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = GSTVCHPARTICULARSar(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = GSTVCHCOUNTar(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = GSTVCHASSESSABLEVALUEar(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = GSTVCHIGSTAMOUNTar(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = GSTVCHCGSTAMOUNTar(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = GSTVCHSGSTAMOUNTar(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = GSTVCHADDCESSAMOUNTar(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = GSTVCHTOTALTAXAMOUNTar(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = GSTVCHTOTALINVOICEAMOUNTar(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next
                ' GFName is set again after GetCompanyName, so the sheet name prefix is GSTR2_
                ' whatever that call does to it.
                GFName = "GSTR2_"
                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try
                ALgReActualFuncName = "GSTR2_"
                ' The log fields are filled from the shared globals just before TCAAT_AddTo_Table
                ' reads the run's details.
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                GFName = "GSTR2_"

                Try
                    ' Each workbook and sheet lookup has its own Try, so logging still goes ahead
                    ' when no workbook is active.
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
                ' Logs the run before any worksheet has been created or written.
                TCAAT_AddTo_Table(1)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Dim flName As String

            flName = Nothing
            ' Both branches add a sheet and name it, but only the second writes headers and data.
            ' An empty grid leaves a named blank sheet, which the check near the end labels No
            ' Records Found.
            If DGV_Display.RowCount = 0 Then
                ' The Before argument is left out and After is the active sheet, so the new sheet
                ' is inserted just after it and becomes the active sheet.
                Dim a = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                flName = GFName
                Try
                    Dim flName1 As String
                    ' If the name from ListOfSheetNames cannot be applied, the retry adds the
                    ' current millisecond (0 to 999), for example GSTR2_ plus 437. The retry has
                    ' no catch of its own, so a second failure goes to the final catch.
                    flName1 = ListOfSheetNames(flName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = flName1
                Catch ex As Exception
                    Dim flName1 As String
                    flName1 = ListOfSheetNames(flName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = String.Concat(flName1, Now().Millisecond)
                End Try
            Else

                Dim a = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                flName = GFName
                Try
                    Dim flName1 As String
                    flName1 = ListOfSheetNames(flName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = flName1
                Catch ex As Exception
                    Dim flName1 As String
                    flName1 = ListOfSheetNames(flName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = String.Concat(flName1, Now().Millisecond)
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Grid column i supplies the header text for sheet column i + 1 in row 1.
                For i = 0 To (DGV_Display.Columns.Count - 1)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString
                Next
                Dim ad1 = Globals.ThisAddIn.Application.ActiveSheet
                With ad1
                    .Range("A1").EntireRow.Font.Bold = True
                End With
                ' Copying without header text avoids writing the headers twice, since row 1 was
                ' filled above. The grid is sent through the clipboard as Unicode tab-separated
                ' text, which replaces whatever the user had there and is then cleared.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim dataObj1 As String
                dataObj1 = Nothing
                dataObj1 = dataObj.GetData(DataFormats.UnicodeText)
                Clipboard.SetText(dataObj1, TextDataFormat.UnicodeText)
                With ad1
                    ' The paste target runs from A2 to column ConvertToLetter(ColumnCount), down
                    ' to row RowCount + 1. For 25 data rows, the last row is 26.
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' ad1 is released here, and the formatting that follows reaches the sheet through
                ' ActiveSheet.
                releaseObject1(ad1)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes, so the header row stays visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                    .bold = True
                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' After autofit, any used column wider than 80 is set to 80 and wraps its text. A
                ' column that autofits to 120 ends up 80 wide with wrapped text.
                For I As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1).select
                Next
            End If
            ' The formatting from here on runs for both branches. Each step has its own Try, so a
            ' failure on an empty sheet does not stop the steps after it.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Right-aligns the whole of column A, overriding the left alignment set above.
                ' Columns C to J follow, and row 1 is centered again afterwards because these
                ' column-wide settings also reach the header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:J2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Columns D to J take the Comma style. These hold grid cells 3 to 9, the amount
                ' fields, while column C (the count) is right-aligned only.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:J").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' Removes the fallback file if the parse fallback created it. A failed delete is
                ' ignored.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If

            Catch ex As Exception

            End Try
            Try
                ' AutoFilter without arguments turns filtering on or off for the region around A1
                ' on the active sheet, which gives the header row filter dropdowns.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' Both helpers share one Try, so an exception in HormoniseColName skips
                ' HormoniseWorksheetName.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' And evaluates all five cells. If A2 to E2 are all empty, the whole sheet is
                ' cleared and only No Records Found is left in A1. This covers both an empty grid
                ' and a paste that put nothing in row 2.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
            Exit Sub
        End Try
        ' Reached only on success, because every failure path exits before this line.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
