' Handles the OK button of a form that builds an XML export request for a GSTR3B report, sends it,
' and turns the response into a new formatted Excel worksheet. The radio buttons choose the
' request shape, the explode and table-wise view flags, and the output sheet name. Data flows from
' RequestXML to Response_TallyRequest, through text cleanup and XmlDocument parsing, into the
' DGV_Display grid, and then through the clipboard into the sheet. Shared fields (RequestXML,
' gReSecFld, GFName and the ActivityLog values) carry the request and naming details to the
' logging and sheet-naming helpers.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO
Imports MixpanelDotNet
Imports System.Windows.Forms
Partial Public Class Frm_GSTR3B
    Inherits Form

    ''' <summary>
    ''' Every path out of this handler turns ScreenUpdating and DisplayAlerts back on before it
    ''' returns, so any new Exit Sub must do the same. The form closes only when the handler reaches
    ''' its end; the early exits for bad dates, connection errors, an empty response and parse
    ''' errors leave the form open.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Switching off screen redraw and alert prompts lets the many Select and formatting calls
        ' below run without visible flicker, and lets the sheet deletes and renames run without
        ' confirmation dialogs.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try


            STartProgressBar()

            ' Only the Date parts are compared, so a start and end on the same day pass even if
            ' their time parts differ.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub

            End If

            ' RequestXML is a shared field, so it is reset here to keep a request from an earlier
            ' click from being sent again.
            Dim Response As String = Nothing
            RequestXML = Nothing
            Dim SV_Detailed As String
            Dim SV_ReturnFormat As String = Nothing
            SV_Detailed = Nothing
            ' If neither radio button in a pair is checked, the flag stays Nothing, and string
            ' concatenation then puts an empty value into the SET element.
            If Rb_Details.Checked = True Then
                SV_Detailed = "Yes"
            ElseIf Rb_Summary.Checked = True Then
                SV_Detailed = "No"
            End If
            If Rb_ReturnFormat.Checked = True Then
                SV_ReturnFormat = "Yes"
            ElseIf Rb_SummaryFormat.Checked = True Then
                SV_ReturnFormat = "No"
            End If

            Try

                ' The gateway option sends no date range, while the custom option adds SVFROMDATE
                ' and SVTODATE. If neither option is checked, RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTR3B Trgl</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GSTR3B Trgl"" ISMODIFY=""Yes""><ADD> SET  : ExplodeFlag : " & SV_Detailed & " </ADD><ADD> SET : vIsGSTTableWiseView : " & SV_ReturnFormat & " </ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are written as Day/Month/Year with no zero padding, and the doubled
                    ' quotes put literal quote marks around them. A Day of 5 and a Month of 4 give
                    ' "5/4/" followed by the four-digit year.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTR3B Trgl</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GSTR3B Trgl"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET  : ExplodeFlag : " & SV_Detailed & " </ADD><ADD> SET : vIsGSTTableWiseView : " & SV_ReturnFormat & " </ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If

                Try
                    ' The request text is kept in gReSecFld, which is later copied to ALgReSecFld
                    ' for the activity log.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try

                Response = Nothing

                ' The response text comes from Response_TallyRequest. If it returns Nothing, the
                ' Replace below throws, and the empty Catch swallows that, so Response stays
                ' Nothing.
                Response = Response_TallyRequest()
                Try
                    ' Every "?" character is removed from the response text before any parsing is
                    ' done.
                    Response = Response.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    ' Any exception from HttpReplace is ignored here. Only exceptions that escape
                    ' the other steps in this block show the connection error message.
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' HttpReplace runs again here, outside the connection Try. On the normal path it
                ' therefore runs twice, and a failure at this point never produces the connection
                ' message.
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In VB, comparing a String to Nothing with = is also true for an empty string, so
            ' both a missing and an empty response end the handler without showing any message.
            If Response = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub

            End If

            Try
                Dim cleanXML As String = Response
                ' Encoded CR/LF pairs, lone CR or LF entities, and &quot; are removed before
                ' parsing. "&#13;&#10;" is listed first so that a full pair is removed as one
                ' match. Values in the grid therefore contain no line breaks or double quotes.
                Dim removeChars As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = removeChars.Replace(cleanXML, "")
                Response = result
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As XmlDocument = New XmlDocument()
                Try
                    ' The response is parsed from memory first. If that fails, GetNewXMLFile is
                    ' given the text, and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead. That file is deleted near the end of the handler.
                    xmlDoc.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim xmlnodelist As XmlNodeList
                Dim xmlnode As XmlNode
                ' The absolute path "/ENVELOPE" matches the root element. The value elements below
                ' are read as direct children of it, so each field name yields one flat list in
                ' document order.
                xmlnodelist = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each xmlnode In xmlnodelist
                    'getting table number value from xml file
                    Dim xmlsubnodelist As XmlNodeList = xmlnode.SelectNodes("GSTTABLENUMBER")
                    Dim nodevaluetablenumber As String = Nothing
                    Dim arraylisttablenumber As New ArrayList
                    ' Each list is built separately, and its entries line up by position. The Nth
                    ' GSTTABLENUMBER and the Nth GSTVCHPARTICULARS therefore end up in the same
                    ' grid row.
                    For Each node As XmlNode In xmlsubnodelist
                        Try
                            nodevaluetablenumber = node.InnerText
                            arraylisttablenumber.Add(nodevaluetablenumber)
                        Catch ex As Exception

                        End Try

                    Next

                    'getting particular value from the xml file
                    Dim xmlsubnodelist2 As XmlNodeList = xmlnode.SelectNodes("GSTVCHPARTICULARS")
                    Dim nodevalueparticulars As String = Nothing
                    Dim arraylistparticulars As New ArrayList
                    For Each node2 As XmlNode In xmlsubnodelist2
                        Try
                            nodevalueparticulars = node2.InnerText
                            arraylistparticulars.Add(nodevalueparticulars)
                        Catch ex As Exception

                        End Try

                    Next
                    'getting assessable value from xml file
                    Dim xmlsubnodelist3 As XmlNodeList = xmlnode.SelectNodes("GSTVCHASSESSABLEVALUE")
                    Dim nodevalueassessable As String = Nothing
                    Dim arraylistassessable As New ArrayList
                    For Each node3 As XmlNode In xmlsubnodelist3
                        Try
                            nodevalueassessable = node3.InnerText
                            Try
                                ' Minus signs are stripped, so every amount column shows its
                                ' absolute value; for example, "-1500.00" becomes "1500.00". The
                                ' same is done for the IGST, CGST, SGST, cess and total columns,
                                ' but not for the table number or particulars.
                                nodevalueassessable = nodevalueassessable.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arraylistassessable.Add(nodevalueassessable)
                        Catch ex As Exception

                        End Try

                    Next

                    'getting IGST value from xml file
                    Dim xmlsubnodelist4 As XmlNodeList = xmlnode.SelectNodes("GSTVCHIGSTAMOUNT")
                    Dim nodevalueIGST As String = Nothing
                    Dim arraylistIGST As New ArrayList
                    For Each node4 As XmlNode In xmlsubnodelist4
                        Try
                            nodevalueIGST = node4.InnerText
                            Try
                                nodevalueIGST = nodevalueIGST.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arraylistIGST.Add(nodevalueIGST)
                        Catch ex As Exception

                        End Try

                    Next

                    'getting CGST value from xml file
                    Dim xmlsubnodelist5 As XmlNodeList = xmlnode.SelectNodes("GSTVCHCGSTAMOUNT")
                    Dim nodevalueCGST As String = Nothing
                    Dim arraylistCGST As New ArrayList
                    For Each node5 As XmlNode In xmlsubnodelist5
                        Try
                            nodevalueCGST = node5.InnerText
                            Try
                                nodevalueCGST = nodevalueCGST.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arraylistCGST.Add(nodevalueCGST)
                        Catch ex As Exception

                        End Try

                    Next

                    'getting SGST value from xml file
                    Dim xmlsubnodelist6 As XmlNodeList = xmlnode.SelectNodes("GSTVCHSGSTAMOUNT")
                    Dim nodevalueSGST As String = Nothing
                    Dim arraylistSGST As New ArrayList
                    For Each node6 As XmlNode In xmlsubnodelist6
                        Try
                            nodevalueSGST = node6.InnerText
                            Try
                                nodevalueSGST = nodevalueSGST.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arraylistSGST.Add(nodevalueSGST)
                        Catch ex As Exception

                        End Try

                    Next


                    'getting CESS value from xml file
                    Dim xmlsubnodelist7 As XmlNodeList = xmlnode.SelectNodes("GSTVCHADDCESSAMOUNT")
                    Dim nodevalueCESS As String = Nothing
                    Dim arraylistCESS As New ArrayList
                    For Each node7 As XmlNode In xmlsubnodelist7
                        Try
                            nodevalueCESS = node7.InnerText
                            Try
                                nodevalueCESS = nodevalueCESS.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arraylistCESS.Add(nodevalueCESS)
                        Catch ex As Exception

                        End Try

                    Next

                    'getting Overall Tax amount from Xml file
                    Dim xmlsubnodelist8 As XmlNodeList = xmlnode.SelectNodes("GSTVCHTOTALTAXAMOUNT")
                    Dim nodevalueOverallTax As String = Nothing
                    Dim arraylistOverallTax As New ArrayList
                    For Each node8 As XmlNode In xmlsubnodelist8
                        Try
                            nodevalueOverallTax = node8.InnerText
                            Try
                                nodevalueOverallTax = nodevalueOverallTax.Replace("-", "")
                            Catch ex As Exception

                            End Try

                            arraylistOverallTax.Add(nodevalueOverallTax)
                        Catch ex As Exception

                        End Try

                    Next
                    ' The number of rows comes from the particulars count alone. If another list
                    ' is shorter, indexing past its end throws ArgumentOutOfRangeException, which
                    ' the per-cell Try swallows, so that cell stays empty.
                    For I = 0 To xmlsubnodelist2.Count - 1
                        DGV_Display.Rows.Add()
                        Try
                            ' Cells 0 to 7 receive, in order: table number, particulars,
                            ' assessable value, IGST, CGST, SGST, cess and total tax. This order
                            ' becomes the sheet column order A to H.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = arraylisttablenumber(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = arraylistparticulars(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = arraylistassessable(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = arraylistIGST(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arraylistCGST(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arraylistSGST(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = arraylistCESS(I)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = arraylistOverallTax(I)
                        Catch ex As Exception

                        End Try
                    Next
                Next

                Try
                    ' The detail/summary pair and the return/summary format pair give four
                    ' combinations, each mapped to one GFName. GFName is a shared field, so if
                    ' either pair has no selection it keeps its previous value.
                    If Rb_Details.Checked = True And Rb_ReturnFormat.Checked = True Then
                        GFName = "GSTR3B_Return_Det"
                    ElseIf Rb_Details.Checked = True And Rb_SummaryFormat.Checked = True Then
                        GFName = "GSTR3B_Summary_Det"
                    ElseIf Rb_Summary.Checked = True And Rb_ReturnFormat.Checked = True Then
                        GFName = "GSTR3B_Return_Sum"
                    ElseIf Rb_Summary.Checked = True And Rb_SummaryFormat.Checked = True Then
                        GFName = "GSR3B_Summary_Sum"

                    End If

                Catch ex As Exception
                End Try
                Try
                    GetCompanyName()
                Catch ex As Exception
                End Try
                ' These log fields, including the active workbook and sheet names, are captured
                ' before the new worksheet is added. As a result, they describe the sheet that was
                ' active when OK was pressed.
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

                ' This call runs only after the grid has been filled and every log field above has
                ' been assigned.
                TCAAT_AddTo_Table(1)
            Catch ex As Exception
                ' Any error in parsing or filling the grid ends the handler here, before any
                ' worksheet is created.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Dim newname As String = Nothing

            ' Both branches add a sheet after the active one and name it. Only the non-empty
            ' branch writes data. An empty result gets its "No Records Found" text from the row 2
            ' check further down.
            If DGV_Display.RowCount = 0 Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(after:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim TempVar = GFName

                Try
                    ' The sheet name is looked up from GFName through ListOfSheetNames.
                    Dim ShtName1 As String = ListOfSheetNames(TempVar)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName1
                Catch ex As Exception
                    ' If the rename fails, for example because the name is already used, the
                    ' current millisecond count is appended. A name N then becomes N followed by a
                    ' number from 0 to 999.
                    Dim ShtName1 As String = ListOfSheetNames(TempVar)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName1 & Now.Millisecond
                End Try

            Else

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(after:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim TempVar = GFName

                Try
                    Dim ShtName1 As String = ListOfSheetNames(TempVar)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName1
                Catch ex As Exception
                    Dim ShtName1 As String = ListOfSheetNames(TempVar)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName1 & Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 is filled with the grid column header texts, so the sheet columns match
                ' the grid columns one to one.
                For i As Integer = 0 To DGV_Display.Columns.Count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString


                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim WS As Object = xlWorkSheet
                WS.Range("A1", misValue).EntireRow.Font.Bold = True
                ' The copy leaves out header text, because row 1 already holds the headers. The
                ' clipboard is used to move the whole grid into Excel in one paste instead of
                ' writing it cell by cell.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                ' Select all the cells in the DataGridView.
                DGV_Display.SelectAll()

                ' Add the selection to the clipboard.
                Dim dataText As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The clipboard content of the full selection is read back as Unicode text and set
                ' as plain text for Excel to paste.
                Clipboard.SetText(dataText, TextDataFormat.UnicodeText)

                'paste the results below the header row
                WS.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & CStr(DGV_Display.RowCount + 1), misValue).Select()
                ' The paste range starts at A2 and ends at the column letter that ConvertToLetter
                ' returns for ColumnCount, on row RowCount + 1. Ten grid rows therefore fill sheet
                ' rows 2 to 11.
                WS.Paste()

                'Clear Clipboard
                Clipboard.Clear()

                'RELEASE OBJECT
                WS = Nothing
                ' The WS alias is cleared first, and then the worksheet reference itself is passed
                ' to releaseObject1.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim icol As Object
                ' After the autofit, any column wider than 80 is capped at 80 and given wrapped
                ' text, so long particulars wrap instead of stretching the sheet.
                For icol = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1).select
                Next icol


            End If


            ' The formatting from here on runs for both the empty and the filled sheet.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Column A, the table number column, is right-aligned. This runs before any column
                ' deletion, so it applies to the table numbers.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Columns C to J hold the amounts before any deletion, and right-aligning them
                ' lines up the numbers.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:J2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' In the summary format, column A (the table numbers) is deleted, and the
                ' remaining columns shift left by one.
                If Rb_SummaryFormat.Checked = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns(If(Rb_SummaryFormat.Checked = True, "B:I", "C:J")).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            EndProgressBar()

            Try
                ' This removes the temporary file written by the parse fallback, so a later run
                ' does not load stale data from it.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Application.Range refers to the active sheet, so the AutoFilter is applied to
                ' the new sheet's table starting at A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception

            End Try
            Try
                ' If the first five cells of row 2 are all empty, no data rows were written. This
                ' also catches the empty-grid branch, whose sheet has no rows.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                    ' A1:XFD1048576 is the whole worksheet grid, so clearing it removes the
                    ' headers and any leftovers before the message is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception

            ' An unexpected error anywhere in the outer block shows its message and restores the
            ' Excel settings. Unlike the early exits, it then falls through to close the form.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try

        ' The form is closed here, after both the normal path and the outer Catch. The Excel
        ' settings are set to True again afterward.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


End Class
