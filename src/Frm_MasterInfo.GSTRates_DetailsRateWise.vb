' Pulls the rate-wise GST rate setup from Tally through an XML export request, reshapes the reply
' so rate entries carry matching field elements, and lists those fields in the Dgv_GSTRates grid
' before writing the grid to a new Excel worksheet. The reply is held as one string and passes
' through a fixed sequence of regex rewrites, a cleanup of encoded line breaks and control
' characters, and then an XmlDocument parse. Fields are gathered into parallel lists by element
' name and joined back into rows by position, so the row layout depends on the placeholders
' inserted earlier. The sheet is then filled through the clipboard, formatted, filtered and passed
' to the shared naming helpers.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports T_CAAT.GlobalVariable1
Imports System.Threading.Thread
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports System.Management
Imports System.Data.SqlClient
Imports System.Xml
Imports Newtonsoft.Json

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extract-and-export in one call, and nothing is rethrown. Each exit path calls
    ''' EndProgressBar. Failures either show a message box or end silently.
    ''' </summary>
    Sub GSTRates_DetailsRateWise()
        ' The grid is unbound before Rows.Clear because a DataGridView throws when its rows are
        ' cleared while DataSource is set. Both steps swallow errors, so a grid that was never
        ' bound passes through.
        Try : Dgv_GSTRates.DataSource = Nothing : Catch ex As Exception : End Try
        Try : Dgv_GSTRates.Rows.Clear() : Catch ex As Exception : End Try

        ' Screen updating and alert prompts stay off for the sheet work below. The error exits
        ' turn ScreenUpdating back on, and the outer handler also restores DisplayAlerts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Call WINCER_PF.processThread.Show("Extracting GST Rates, Details in Rate-wise...Please Wait")
            Dim ResponseData As String = Nothing
            RequestXML = Nothing
            Try
                ' The request asks Tally to export its "GST Rate Setup" report as XML, modified
                ' with IsGSTRateWise and ExplodeFlag set to Yes. It is stored in the shared
                ' RequestXML field just before Response_TallyRequest is called.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST Rate Setup</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST Rate Setup"" ISMODIFY=""Yes""><ADD> SET: IsGSTRateWise :""Yes""</ADD><ADD> SET: ExplodeFlag :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ResponseData = Nothing
                ResponseData = Response_TallyRequest()
                ' Question marks are stripped from the reply. If the reply is Nothing, Replace
                ' throws and the error is swallowed, which leaves Nothing for the empty check
                ' further down.
                Try : ResponseData = ResponseData.Replace("?", "") : Catch ex As Exception : End Try
                Try : HttpReplace() : Catch ex As Exception : End Try
            Catch ex As Exception
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Any exception from the request step ends the run here with a connection message,
                ' after the progress display is closed.
                Call MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try : HttpReplace() : Catch ex As Exception : End Try

            Try
                Dim inputStr As String = ResponseData
                ' The rewrites below run in a fixed order, because each insertion is keyed on a
                ' closing tag that a later step renames. Moving a rename ahead of its insertion
                ' would leave nothing to match. The patterns are plain tag text with no regex
                ' metacharacters, so each Replace swaps every occurrence literally. Here an empty
                ' GSTITEMOFGRPRATECOUNT is appended after each closing GSTMASTERSTKGRPDISPLAY tag,
                ' before those tags are renamed.
                Dim regex As Regex = New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                Dim replacement As String = "</GSTMASTERSTKGRPDISPLAY><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>"
                Dim resultStr As String = regex.Replace(inputStr, replacement)
                ResponseData = resultStr
            Catch ex As Exception

            End Try
            Try
                Dim inputStr As String = ResponseData
                ' Opening and closing GSTMASTERSTKGRPDISPLAY tags are renamed to GSTRATENAME in
                ' two passes. Group display names and, further down, item rate names end up under
                ' the single element name the parser reads.
                Dim regex As Regex = New Regex("<GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                Dim replacement As String = "<GSTRATENAME>"
                Dim resultStr As String = regex.Replace(inputStr, replacement)
                ResponseData = resultStr
            Catch ex As Exception

            End Try
            Try
                Dim inputStr As String = ResponseData
                Dim regex As Regex = New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                Dim replacement As String = "</GSTRATENAME>"
                Dim resultStr As String = regex.Replace(inputStr, replacement)
                ResponseData = resultStr
            Catch ex As Exception

            End Try
            Try
                Dim inputStr As String = ResponseData
                Dim regex As Regex = New Regex("</GSTITEMOFRATECOUNT>", RegexOptions.Compiled)
                ' An empty element for each rate field is appended after every closing
                ' GSTITEMOFRATECOUNT, so an entry with a count also has one node per field and the
                ' positional lists stay in step. This runs before the next step, so only count
                ' tags already in the reply get these placeholders; the count tags inserted next
                ' do not.
                Dim replacement As String = "</GSTITEMOFRATECOUNT><GSTAPPLFROM></GSTAPPLFROM><GSTHSNCODE></GSTHSNCODE><GSTTAXTYPE></GSTTAXTYPE><IGSTRATE></IGSTRATE><CGSTRATE></CGSTRATE><SGSTRATE></SGSTRATE><GSTADDITIONALCESS></GSTADDITIONALCESS>"
                Dim resultStr As String = regex.Replace(inputStr, replacement)
                ResponseData = resultStr
            Catch ex As Exception

            End Try


            Try
                Dim inputStr As String = ResponseData
                Dim regex As Regex = New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                ' Every closing GSTMASTERITEMSRATE gets an empty GSTITEMOFRATECOUNT after it. This
                ' has to happen before the rename below removes that tag name.
                Dim replacement As String = "</GSTMASTERITEMSRATE><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>"
                Dim resultStr As String = regex.Replace(inputStr, replacement)
                ResponseData = resultStr
            Catch ex As Exception

            End Try
            Try
                Dim inputStr As String = ResponseData
                ' As with the group tags, GSTMASTERITEMSRATE is renamed to GSTRATENAME in an
                ' opening pass and a closing pass.
                Dim regex As Regex = New Regex("<GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                Dim replacement As String = "<GSTRATENAME>"
                Dim resultStr As String = regex.Replace(inputStr, replacement)
                ResponseData = resultStr
            Catch ex As Exception

            End Try
            Try
                Dim inputStr As String = ResponseData
                Dim regex As Regex = New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                Dim replacement As String = "</GSTRATENAME>"
                Dim resultStr As String = regex.Replace(inputStr, replacement)
                ResponseData = resultStr
            Catch ex As Exception

            End Try

            ' In VB, comparing a string with Nothing treats Nothing and an empty string alike, so
            ' an empty reply also stops here. No message is shown in this case.
            If ResponseData = Nothing Then
                Call EndProgressBar() : Exit Sub
            End If

            Try
                Dim inputStr As String = ResponseData
                ' Encoded CR LF pairs, lone CR or LF entities and &quot; entities are deleted
                ' outright. The CR LF alternative is listed first so that a pair is removed as one
                ' match. Quotation marks inside field text therefore never reach the grid.
                Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replacement As String = ""
                Dim resultStr As String = regex.Replace(inputStr, replacement)
                ResponseData = resultStr
            Catch ex As Exception

            End Try

            ' Character 5 is not allowed in XML 1.0 and would make the parse fail, so it becomes a
            ' space.
            Try : ResponseData = ResponseData.Replace(Chr(5), " ") : Catch ex As Exception : End Try
            Try
                Dim doc As New XmlDocument

                ' When parsing the string fails, GetNewXMLFile is given the reply and the document
                ' is loaded from test_Db.XML under pfFolderPath instead. That file is deleted near
                ' the end of the method. If this second load also fails, the handler below reports
                ' it and exits.
                Try : doc.Load(New StringReader(ResponseData)) : Catch ex As Exception : Call GetNewXMLFile(ResponseData) : doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") : End Try

                ' The absolute path matches at most the root element, and only when it is named
                ' ENVELOPE. Every field element is then read as a direct child of that root.
                Dim root As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each node As XmlNode In root


                    ' Each SelectNodes call returns the direct children of that name in document
                    ' order. The n-th GSTRATENAME, the n-th GSTITEMOFRATECOUNT and so on are taken
                    ' to describe the same entry.
                    Dim I_GstRateName As XmlNodeList = node.SelectNodes("GSTRATENAME")
                    Dim A_GstRateName As String = Nothing, List_GstRateName As New ArrayList
                    For Each GstRateName As XmlNode In I_GstRateName
                        Try
                            A_GstRateName = GstRateName.InnerText
                            List_GstRateName.Add(A_GstRateName)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim A_GstRateCnt As String = Nothing, GSTRATECOUNT As String = Nothing, List_GstRateCount As New ArrayList, List_GstRateCnt As New ArrayList
                    Try
                        Dim I_GstRateCnt As XmlNodeList = node.SelectNodes("GSTITEMOFRATECOUNT")
                        For Each GstRateCnt As XmlNode In I_GstRateCnt
                            Try
                                A_GstRateCnt = GstRateCnt.InnerText
                                List_GstRateCnt.Add(A_GstRateCnt)
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try


                    Dim I_GstRateApp As XmlNodeList = node.SelectNodes("GSTAPPLFROM")
                    Dim A_GstRateApp As String = Nothing, List_GstRateApp As New ArrayList
                    For Each GstRateApp As XmlNode In I_GstRateApp
                        Try
                            A_GstRateApp = GstRateApp.InnerText
                            List_GstRateApp.Add(A_GstRateApp)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim I_GstHSNCode As XmlNodeList = node.SelectNodes("GSTHSNCODE")
                    Dim A_GstHSNCode As String = Nothing, List_GstHSNCode As New ArrayList
                    For Each GstHSNCode As XmlNode In I_GstHSNCode
                        Try
                            A_GstHSNCode = GstHSNCode.InnerText
                            List_GstHSNCode.Add(A_GstHSNCode)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim I_GstTaxType As XmlNodeList = node.SelectNodes("GSTTAXTYPE")
                    Dim A_GstTaxType As String = Nothing, List_GstTaxType As New ArrayList
                    For Each GstTaxType As XmlNode In I_GstTaxType
                        Try
                            A_GstTaxType = GstTaxType.InnerText
                            List_GstTaxType.Add(A_GstTaxType)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim I_GstIGSTRate As XmlNodeList = node.SelectNodes("IGSTRATE")
                    Dim A_GstIGSTRate As String = Nothing, List_GstIGSTRate As New ArrayList
                    For Each GstIGSTRate As XmlNode In I_GstIGSTRate
                        Try
                            A_GstIGSTRate = GstIGSTRate.InnerText
                            List_GstIGSTRate.Add(A_GstIGSTRate)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim I_GstCGSTRate As XmlNodeList = node.SelectNodes("CGSTRATE")
                    Dim A_GstCGSTRate As String = Nothing, List_GstCGSTRate As New ArrayList
                    For Each GstCGSTRate As XmlNode In I_GstCGSTRate
                        Try
                            A_GstCGSTRate = GstCGSTRate.InnerText
                            List_GstCGSTRate.Add(A_GstCGSTRate)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim I_GstSGSTRate As XmlNodeList = node.SelectNodes("SGSTRATE")
                    Dim A_GstSGSTRate As String = Nothing, List_GstSGSTRate As New ArrayList
                    For Each GstSGSTRate As XmlNode In I_GstSGSTRate
                        Try
                            A_GstSGSTRate = GstSGSTRate.InnerText
                            List_GstSGSTRate.Add(A_GstSGSTRate)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim I_GstAddCess As XmlNodeList = node.SelectNodes("GSTADDITIONALCESS")
                    Dim A_GstAddCess As String = Nothing, List_GstAddCess As New ArrayList
                    For Each GstAddCess As XmlNode In I_GstAddCess
                        Try
                            A_GstAddCess = GstAddCess.InnerText
                            List_GstAddCess.Add(A_GstAddCess)
                        Catch ex As Exception

                        End Try
                    Next

                    ' One grid row is added per GSTRATENAME node, and row i takes the i-th item of
                    ' every list. If a list is shorter than the names, Item(i) throws, the error
                    ' is swallowed and that cell stays empty. For example, with three rate names
                    ' but two IGSTRATE nodes, the third row gets a blank IGST cell. Extra items in
                    ' a longer list are never shown.
                    For i = 0 To I_GstRateName.Count - 1
                        Dgv_GSTRates.Rows.Add()

                        ' Cells are addressed through the row just added. The cell index fixes the
                        ' column order that the sheet alignment further down relies on.
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(0).Value = List_GstRateName.Item(i) : Catch ex As Exception : End Try ''GSTRATENAME
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(1).Value = List_GstRateCnt.Item(i) : Catch ex As Exception : End Try ''GSTITEMOFRATECOUNT
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(2).Value = List_GstRateApp.Item(i) : Catch ex As Exception : End Try ''GSTAPPLFROM
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(3).Value = List_GstHSNCode.Item(i) : Catch ex As Exception : End Try ''GSTHSNCODE
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(4).Value = List_GstTaxType.Item(i) : Catch ex As Exception : End Try ''GSTTAXTYPE
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(5).Value = List_GstIGSTRate.Item(i) : Catch ex As Exception : End Try ''IGSTRATE
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(6).Value = List_GstCGSTRate.Item(i) : Catch ex As Exception : End Try ''CGSTRATE
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(7).Value = List_GstSGSTRate.Item(i) : Catch ex As Exception : End Try ''SGSTRATE
                        Try : Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(8).Value = List_GstAddCess.Item(i) : Catch ex As Exception : End Try ''GSTADDITIONALCESS
                    Next
                Next
                ' GFName supplies the base of the output sheet name in both branches below.
                GFName = "GSTRate_DetailsRatewise"

            Catch ex As Exception
                Call EndProgressBar()
                ' Any parse or grid error ends the run here, after screen updating is restored.
                Call MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim SelectedWorkBook As String = Nothing
            ''WriteToExcel 
            If Dgv_GSTRates.RowCount = 0 Then
                ' Only the second argument is passed, so the new sheet is added after the active
                ' sheet and becomes active itself. That is why the code below works through
                ' ActiveSheet. A failed rename, for example when the name is already taken, is
                ' swallowed and the sheet keeps Excel's default name.
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim FileName As String = GFName
                    Try : Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & FileName : Catch ex As Exception : End Try
                    Call .Select()

                    Call Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' With no rows, the sheet holds only this message in A1, plus a coloured tab
                    ' and auto-fitted columns. The alignment and filter steps after the If still
                    ' run on it.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Call Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Call Globals.ThisAddIn.Application.Cells(1, 1).Select()

                End With

            Else
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim FileName As String = GFName
                    Try
                        ' Here the sheet name passes through ListOfSheetNames before the Mst_
                        ' prefix is added. Any failure is ignored and the default name stays.
                        Dim SheetNameNew As String = ListOfSheetNames(FileName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & SheetNameNew
                    Catch

                    End Try
                    Try : Call Delimiters() : Catch ex As Exception : End Try


                    For COL = 0 To Dgv_GSTRates.Columns.Count - 1
                        ' Row 1 takes the grid's column header texts, so the sheet columns follow
                        ' the grid's column order.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, COL + 1) = Dgv_GSTRates.Columns(COL).HeaderText.ToString
                    Next

                    Dim ws As Worksheet = CType(Globals.ThisAddIn.Application.ActiveSheet, Worksheet)

                    With ws.Range("A1").EntireRow.Font
                        .Bold = True
                    End With

                    ''Dataview to Clip copy then added to datarowcount
                    'Clear ClipBoard and Add OneTab Data
                    Dgv_GSTRates.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    ' The copy mode leaves out headers because row 1 already holds them. The
                    ' selected cells come out as tab-separated Unicode text, which Excel pastes
                    ' one cell per column. This replaces whatever was on the user's clipboard, and
                    ' the clipboard is cleared after the paste.
                    Dgv_GSTRates.SelectAll()
                    Dim dataObj As IDataObject = Dgv_GSTRates.GetClipboardContent
                    Dim dataText As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataText, TextDataFormat.UnicodeText)

                    ' The paste target starts at A2 and spans ColumnCount columns and RowCount
                    ' rows below the header. For 9 columns and 5 rows, it ends at row 6 in the
                    ' column whose letter ConvertToLetter gives for 9.
                    Call ws.Range("A2:" & ConvertToLetter(Dgv_GSTRates.ColumnCount) & CStr(Dgv_GSTRates.RowCount + 1)).Select()
                    Call ws.Paste()

                    Clipboard.Clear()
                    ws = Nothing
                    Call releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

                    ''Change TAb
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Call Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    ''Range Alignment
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                    Call Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    ' Row 2 is selected before FreezePanes is set, which freezes everything above
                    ' it, so the header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ''Autofit Cell Width
                    Call Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' After auto-fit, any column wider than 80 is cut back to 80 and its text is
                    ' wrapped, so long values make rows taller instead of columns wider.
                    For columnIndex = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnIndex + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnIndex + 1).entirecolumn.WrapText = True
                        End If
                        Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnIndex + 1).select()
                    Next

                End With
            End If

            Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' Column A is left-aligned. Column C (applicable-from) and columns F to I (IGST,
                ' CGST, SGST and additional cess) are right-aligned. Each step reselects A1
                ' afterwards so the next one starts from a known selection.
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Call Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                Call Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("F2:I2").Select()
                Call Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' The header row is centred last so that it overrides the column alignments just
                ' applied to row 1.
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Call Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try


            Call EndProgressBar()

            Try
                ' Removes the temporary file that the parse fallback may have loaded. A missing
                ' file or a failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            Catch ex As Exception

            End Try

            Try
                Call Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter from A1 applies to the contiguous region around it, which is the
                ' header row and the pasted data.
                Call Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            ' Both helpers run only after the sheet is filled and named, and a failure in either
            ' is ignored.
            Try : Call HormoniseColName() : Call HormoniseWorksheetName() : Catch ex As Exception : End Try


            Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception : Call EndProgressBar() : Call MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The outer handler covers failures in the Excel steps and restores both application
            ' settings before leaving.
            Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True
            Call EndProgressBar()

            Exit Sub

        End Try


    End Sub

End Class
