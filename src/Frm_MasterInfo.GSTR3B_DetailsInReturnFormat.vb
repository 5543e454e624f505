' Builds a GSTR-3B "return format" worksheet from an XML export. The request envelope is placed in
' the shared RequestXML field and Response_TallyRequest is called with no argument. The reply is
' cleaned and parsed, one list is built per detail tag, and the lists are zipped by index into
' rows of Dgv_GSTR3B. The grid is then copied through the clipboard into a new sheet placed after
' the active one, and that sheet is formatted. Every exit path calls EndProgressBar, and the
' temporary test_Db.XML under pfFolderPath is deleted near the end whether or not it was used.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Vbe.Interop
Imports Microsoft.Office.Interop.Excel

Imports Workbook = Microsoft.Office.Interop.Excel.Workbook
Imports Worksheet = Microsoft.Office.Interop.Excel.Worksheet
Imports Excel = Microsoft.Office.Interop.Excel
Imports msxml2
Imports System.Xml
Imports System.IO
Imports System.Web
Imports System.Data.OleDb
Imports System.Math
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Tools
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Data
Imports System.IO.Compression
Imports Ionic.Zip
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports TallyCon_LANREREL
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no parameters and returns nothing; its result is the grid contents plus a new active
    ''' worksheet. It reads and writes the form fields RequestXML and GFName and reads pfFolderPath.
    ''' </summary>
    Sub GSTR3B_DetailsInReturnFormat()
        Try
            ' The data source is cleared before Rows.Clear because a bound DataGridView refuses
            ' Rows.Clear. Each step has its own Try so a failure in one does not skip the other.
            Dgv_GSTR3B.DataSource = Nothing
        Catch ex As Exception

        End Try
        Try
            Dgv_GSTR3B.Rows.Clear()
        Catch ex As Exception

        End Try
        ' With redrawing off, the many Select calls below do not repaint Excel one by one.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Suppresses Excel prompts during sheet creation and renaming. The outer Catch turns this
        ' back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ' The progress window stays open until one of the EndProgressBar calls on the exit
            ' paths.
            WINCER_PF.processThread.Show("Extracting GSTR-3B Details in Return format...Please Wait")

            Dim txt_Results As String = Nothing
            RequestXML = Nothing

            Try

                ' Asks for an XML export of the report "GSTR3B Trgl". Inline TDL modifies that
                ' report to set ExplodeFlag and vIsGSTTableWiseView to "Yes". The tag names read
                ' below (GSTTABLENUMBER, GSTVCHPARTICULARS and the amount tags) must match what
                ' this report returns.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTR3B Trgl</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GSTR3B Trgl"" ISMODIFY=""Yes""><ADD> SET  : ExplodeFlag : ""Yes"" </ADD><ADD> SET : vIsGSTTableWiseView : ""Yes"" </ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


                txt_Results = Nothing
                ' RequestXML is assigned just before this argument-less call. Any exception here
                ' lands in the connection-error handler below.
                txt_Results = Response_TallyRequest()

                Try
                    ' Strips every "?" from the reply. If the reply is Nothing, Replace throws,
                    ' the error is swallowed, and the Nothing check further down ends the method.
                    txt_Results = txt_Results.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


            Catch ex As Exception
                ' On a connection failure, the progress window is closed and screen updating is
                ' restored before the message is shown and the method leaves.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' VB treats an empty string as equal to Nothing here. Both a Nothing reply and ""
            ' therefore close the progress window and leave without creating a sheet.
            If txt_Results = Nothing Then
                EndProgressBar()
                Exit Sub
            End If


            Try

                Dim ReplaceString As String
                ReplaceString = txt_Results
                Dim CleanString As String
                Dim SCRegex As Regex
                ' Removes encoded CR/LF entities and &quot; entities. The pair "&#13;&#10;" is
                ' listed first so it is removed as a unit. For example, "A&#13;&#10;B" becomes
                ' "AB", and quotes written as &quot; inside values vanish.
                SCRegex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                CleanString = SCRegex.Replace(ReplaceString, "")
                txt_Results = CleanString

            Catch ex As Exception

            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow. Replacing it with a
                ' space lets the parse below succeed.
                txt_Results = txt_Results.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try

                Dim xmlDoc As New XmlDocument
                Try
                    ' Parses the cleaned text in memory first.
                    xmlDoc.Load(New StringReader(txt_Results))
                Catch ex As Exception
                    ' If the in-memory parse fails, the text is handed to GetNewXMLFile and the
                    ' document is then loaded from test_Db.XML under pfFolderPath. A failure there
                    ' reaches the Catch that shows the message and exits.
                    GetNewXMLFile(txt_Results)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' An absolute XPath can match only the single document element. The loop therefore
                ' runs once when the root is ENVELOPE and never otherwise, which leaves the grid
                ' empty.
                Dim MYPATH As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim strGSTTABLENUMBER As String
                Dim strGSTVCHPARTICULARS As String
                Dim strGSTVCHASSESSABLEVALUE As String
                Dim strGSTVCHIGSTAMOUNT As String
                Dim strGSTVCHCGSTAMOUNT As String
                Dim strGSTVCHSGSTAMOUNT As String
                Dim strGSTVCHADDCESSAMOUNT As String
                Dim strGSTVCHTOTALTAXAMOUNT As String

                ' Each tag is gathered into its own list in document order. Rows are later
                ' assembled by position, so the i-th entry of every list is taken to belong to the
                ' same line of the return.
                For Each node0 As XmlNode In MYPATH 'in custom loop we extracting child nodes and pass into datatable.
                    ' A bare name in SelectNodes matches only direct children of ENVELOPE, not
                    ' deeper descendants.
                    Dim ledgerNode100 As XmlNodeList = node0.SelectNodes("GSTTABLENUMBER")
                    strGSTTABLENUMBER = Nothing

                    Dim arrList As New ArrayList

                    ' InnerText is stored unchanged for table numbers and particulars. Only the
                    ' amount lists below drop minus signs.
                    For Each node As XmlNode In ledgerNode100
                        Try
                            strGSTTABLENUMBER = node.InnerText
                            arrList.Add(strGSTTABLENUMBER)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ledgerNode110 As XmlNodeList = node0.SelectNodes("GSTVCHPARTICULARS")
                    strGSTVCHPARTICULARS = Nothing

                    Dim arrList10 As New ArrayList

                    For Each node As XmlNode In ledgerNode110
                        Try
                            strGSTVCHPARTICULARS = node.InnerText
                            arrList10.Add(strGSTVCHPARTICULARS)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ledgerNode120 As XmlNodeList = node0.SelectNodes("GSTVCHASSESSABLEVALUE")
                    strGSTVCHASSESSABLEVALUE = Nothing

                    Dim arrList20 As New ArrayList

                    For Each node As XmlNode In ledgerNode120
                        Try
                            strGSTVCHASSESSABLEVALUE = node.InnerText
                            Try
                                ' Removes every hyphen, so amounts appear as absolute values. For
                                ' example, "-1500.00" becomes "1500.00".
                                strGSTVCHASSESSABLEVALUE = strGSTVCHASSESSABLEVALUE.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            arrList20.Add(strGSTVCHASSESSABLEVALUE)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ledgerNode130 As XmlNodeList = node0.SelectNodes("GSTVCHIGSTAMOUNT")
                    strGSTVCHIGSTAMOUNT = Nothing

                    Dim arrList30 As New ArrayList

                    For Each node As XmlNode In ledgerNode130
                        Try
                            strGSTVCHIGSTAMOUNT = node.InnerText
                            Try
                                ' The same sign stripping is applied to the IGST amount.
                                strGSTVCHIGSTAMOUNT = strGSTVCHIGSTAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            arrList30.Add(strGSTVCHIGSTAMOUNT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ledgerNode140 As XmlNodeList = node0.SelectNodes("GSTVCHCGSTAMOUNT")
                    strGSTVCHCGSTAMOUNT = Nothing

                    Dim arrList40 As New ArrayList

                    For Each node As XmlNode In ledgerNode140
                        Try
                            strGSTVCHCGSTAMOUNT = node.InnerText
                            Try
                                ' The same sign stripping is applied to the CGST amount.
                                strGSTVCHCGSTAMOUNT = strGSTVCHCGSTAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            arrList40.Add(strGSTVCHCGSTAMOUNT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ledgerNode150 As XmlNodeList = node0.SelectNodes("GSTVCHSGSTAMOUNT")
                    strGSTVCHSGSTAMOUNT = Nothing

                    Dim arrList50 As New ArrayList

                    For Each node As XmlNode In ledgerNode150
                        Try
                            strGSTVCHSGSTAMOUNT = node.InnerText
                            Try
                                ' The same sign stripping is applied to the SGST amount.
                                strGSTVCHSGSTAMOUNT = strGSTVCHSGSTAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            arrList50.Add(strGSTVCHSGSTAMOUNT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ledgerNode160 As XmlNodeList = node0.SelectNodes("GSTVCHADDCESSAMOUNT")
                    strGSTVCHADDCESSAMOUNT = Nothing

                    Dim arrList60 As New ArrayList

                    For Each node As XmlNode In ledgerNode160
                        Try
                            strGSTVCHADDCESSAMOUNT = node.InnerText
                            Try
                                ' The same sign stripping is applied to the cess amount.
                                strGSTVCHADDCESSAMOUNT = strGSTVCHADDCESSAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            arrList60.Add(strGSTVCHADDCESSAMOUNT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ledgerNode170 As XmlNodeList = node0.SelectNodes("GSTVCHTOTALTAXAMOUNT")
                    strGSTVCHTOTALTAXAMOUNT = Nothing

                    Dim arrList70 As New ArrayList

                    For Each node As XmlNode In ledgerNode170
                        Try
                            strGSTVCHTOTALTAXAMOUNT = node.InnerText
                            Try
                                ' The same sign stripping is applied to the total tax, so it is
                                ' not re-added from the parts.
                                strGSTVCHTOTALTAXAMOUNT = strGSTVCHTOTALTAXAMOUNT.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            arrList70.Add(strGSTVCHTOTALTAXAMOUNT)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The number of rows comes from the count of GSTVCHPARTICULARS. Suppose there
                    ' are 5 particulars but only 4 table numbers: row 5's index lookup throws, the
                    ' per-cell Try swallows it, and that cell stays blank. Extra entries in longer
                    ' lists are ignored.
                    For iRowIndex As Integer = 0 To ledgerNode110.Count - 1
                        ' Appends a row and fills it through RowCount - 1. Cells 0 to 7 take, in
                        ' order, table number, particulars, assessable value, IGST, CGST, SGST,
                        ' cess and total tax.
                        Dgv_GSTR3B.Rows.Add()
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(0).Value = arrList(iRowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(1).Value = arrList10(iRowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(2).Value = arrList20(iRowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(3).Value = arrList30(iRowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(4).Value = arrList40(iRowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(5).Value = arrList50(iRowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(6).Value = arrList60(iRowIndex)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(7).Value = arrList70(iRowIndex)
                        Catch ex As Exception

                        End Try
                    Next
                Next
                ' GFName is set only after parsing succeeds. It is the base name for the sheet
                ' created below.
                GFName = "GSTR3B_Details_Return"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try

            Dim strSheetName As String = Nothing

            ' With no rows, a sheet holding only a bold "No Record Found" is produced instead of a
            ' data copy.
            If Dgv_GSTR3B.RowCount = 0 Then

                ' Adds the new sheet after the currently active one, which makes it active. Every
                ' later ActiveSheet reference means this new sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim strSN As String = GFName

                Try
                    ' A rename failure, such as a duplicate name, is swallowed and Excel's default
                    ' sheet name is kept.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & strSN

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim strSN As String = GFName

                Try
                    ' The first attempt uses the name from ListOfSheetNames. If that rename fails,
                    ' the retry appends Now.Millisecond (0 to 999), so a clash on "Mst_X" might
                    ' give "Mst_X417".
                    Dim NN As String = ListOfSheetNames(strSN)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & NN

                Catch ex As Exception
                    Dim NN As String = ListOfSheetNames(strSN)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & NN & Now.Millisecond

                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try


                ' Row 1 receives the grid's column headers. Excel cells are 1-based, hence
                ' iColumnIndex + 1.
                For iColumnIndex As Integer = 0 To Dgv_GSTR3B.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColumnIndex + 1) = Dgv_GSTR3B.Columns(iColumnIndex).HeaderText.ToString
                Next

                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value

                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True      'Make Bold to header row

                    '---------Copy the Datagridview data directly without looping as below

                    Dgv_GSTR3B.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    ' Headers are excluded from the copy mode because row 1 already holds them.
                    ' SelectAll makes GetClipboardContent return every cell as tab-separated text.
                    Dgv_GSTR3B.SelectAll()

                    ' Get the clipboard content and save it to a string.
                    Dim dataInClipboard As String = TryCast(Dgv_GSTR3B.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    ' Set the clipboard content by using the datagridview values.
                    Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)

                    ' The target starts at A2 and ends at the column letter from ConvertToLetter
                    ' for the column count, on row RowCount + 1. For example, 10 grid rows end on
                    ' row 11. The paste overwrites the user's clipboard, which is cleared
                    ' afterwards.
                    .Range("A2:" & ConvertToLetter(Dgv_GSTR3B.ColumnCount) & CStr(Dgv_GSTR3B.RowCount + 1), misValue).Select()
                    .Paste()

                    Clipboard.Clear()
                End With

                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, FreezePanes keeps header row 1 visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Caps each used column at width 80 after autofit and turns on wrapping for it.
                ' For example, a particulars column autofitted to 120 becomes 80 with wrapped
                ' text.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count() - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next
            End If

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                ' Right-aligns all of column A, overriding the left alignment set for it above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try

            Try
                ' Right-aligns columns C to J, which start with the amount columns (assessable
                ' value onward). The header row is re-centred just after.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:J2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try

            Try

                ' The "Comma" number style adds thousands separators to the amount columns.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:J").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            'Delete the XML file after import

            EndProgressBar()

            Try
                ' Removes the temporary XML file whether or not the fallback load created or used
                ' it.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on the current region starting at A1 adds filter buttons to the
                ' header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                ' Both calls share one Try, so an exception in HormoniseColName skips
                ' HormoniseWorksheetName.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' If columns A to E of row 2 are all empty, the sheet is treated as having no
                ' data. And, unlike AndAlso, evaluates all five cells.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' This range covers every cell of the sheet, so clearing it also removes the
                    ' headers before the message is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If

            Catch ex As Exception

            End Try

            ' Leaves the cursor on A1 of the new sheet on the success path.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' On any other failure, the progress window is closed and both ScreenUpdating and
            ' DisplayAlerts are switched back on after the message.
            EndProgressBar()

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()

        End Try
    End Sub

End Class
