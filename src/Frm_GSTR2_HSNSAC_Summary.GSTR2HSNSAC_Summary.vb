' Pulls a GST HSN/SAC summary as XML through Response_TallyRequest, loads it into the DGV_Display
' grid, and copies that grid onto a new worksheet in the active Excel workbook. The steps run in a
' fixed order: date check, request, clean-up of the response text, XML parsing into twelve
' parallel lists, filling the grid, creating and naming the sheet, clipboard paste, and then
' formatting. Shared state includes the RequestXML field, which is set from gReSecFld before the
' request. GFName is set after parsing and becomes the base of the sheet name. A fallback XML file
' under pfFolderPath is deleted near the end.
Imports System.Data
Imports System.Management
Imports System.Data.OleDb
Imports WINCER_Tab.CustomTabControl
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports Microsoft.Office.Tools.Excel
Imports System.Reflection.Emit
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO.Path
Imports Newtonsoft.Json
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.Http

Partial Public Class Frm_GSTR2_HSNSAC_Summary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extract-to-sheet flow. Every early exit re-enables ScreenUpdating and
    ''' DisplayAlerts before returning, so Excel is not left frozen or silenced.
    ''' </summary>
    Sub GSTR2HSNSAC_Summary()
        ' Screen updates and alerts are switched off so the many Select calls below do not redraw
        ' the sheet, and so Excel prompts do not interrupt the run.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()
            ' Only the date parts are compared, so a start and end on the same day are accepted,
            ' and time-of-day differences are ignored.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim ResponseXml As String = Nothing
            ' RequestXML is cleared and then set from gReSecFld before Response_TallyRequest is
            ' called. If reading gReSecFld throws, the error is swallowed and RequestXML stays
            ' Nothing.
            RequestXML = Nothing
            Try
                Try
                    RequestXML = gReSecFld
                Catch ex As Exception

                End Try
                ResponseXml = Nothing
                ' Only an exception escaping Response_TallyRequest reaches the "Error in Tally
                ' Connection" handler below, because the later steps in this block each have their
                ' own empty Catch.
                ResponseXml = Response_TallyRequest()
                Try
                    ' Removes every "?" from the response. If the response is Nothing, Replace
                    ' throws, the error is swallowed, and the value stays Nothing, so the check
                    ' below stops the run.
                    ResponseXml = ResponseXml.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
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
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB, comparing a String with = Nothing is also true for an empty string. Both a
            ' null and an empty response therefore end the run quietly, with no message.
            If ResponseXml = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            '.............................................................................................    
            Try
                Dim input As String = ResponseXml
                ' Strips encoded carriage returns, line feeds and &quot; entities before parsing.
                ' The combined CR+LF alternative is listed first, so a pair is removed as one
                ' match: "A&#13;&#10;B" becomes "AB". Quote characters encoded as &quot; disappear
                ' from the text entirely.
                Dim regex1 As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result1 As String = regex1.Replace(input, "")
                ResponseXml = result1
            Catch ex As Exception
            End Try
            Try
                Dim xmlDoc As XmlDocument = New XmlDocument()
                Try
                    ' The response is parsed from memory first. If that fails, GetNewXMLFile is
                    ' given the response text, and the document is reloaded from test_Db.XML,
                    ' which is deleted near the end of this method. An error in the fallback load
                    ' goes to the Catch below.
                    xmlDoc.Load(New StringReader(ResponseXml))
                Catch ex As Exception
                    GetNewXMLFile(ResponseXml)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim xNode As XmlNodeList
                ' The absolute path "/ENVELOPE" matches only a root element with that name. If the
                ' root differs, the loop does nothing, and the grid gains no rows.
                xNode = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each xn As XmlNode In xNode
                    '..............................Load Column 0
                    Dim lNode As XmlNodeList
                    ' Each SelectNodes call returns the direct children of ENVELOPE with one tag
                    ' name, in document order. The twelve lists are built separately, so rows are
                    ' matched purely by position: the i-th HSNSAC value pairs with the i-th value
                    ' of every other tag.
                    lNode = xn.SelectNodes("GSTTRGLHSNSAC")
                    Dim list As String = Nothing
                    Dim ColArr As New ArrayList
                    For Each xnode1 As XmlNode In lNode
                        Try
                            list = xnode1.InnerText
                            ColArr.Add(list)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 1
                    Dim gNode As XmlNodeList
                    gNode = xn.SelectNodes("GSTTRGLVCHPARTICULARS")
                    Dim glist As String = Nothing
                    Dim GlColArr As New ArrayList
                    For Each xNode2 As XmlNode In gNode
                        Try
                            glist = xNode2.InnerText

                            GlColArr.Add(glist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 2
                    Dim sNode As XmlNodeList
                    sNode = xn.SelectNodes("GSTTRGLTYPEOFSUPPLY")
                    Dim slist As String = Nothing
                    Dim SupColArr As New ArrayList
                    For Each xNode3 As XmlNode In sNode
                        Try
                            slist = xNode3.InnerText

                            SupColArr.Add(slist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 3
                    Dim bNode As XmlNodeList
                    bNode = xn.SelectNodes("GSTTRGLBASEUOM")
                    Dim blist As String = Nothing
                    Dim BaseUOMColArr As New ArrayList
                    For Each xNode4 As XmlNode In bNode
                        Try
                            blist = xNode4.InnerText
                            BaseUOMColArr.Add(blist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 4
                    Dim qNode As XmlNodeList
                    qNode = xn.SelectNodes("GSTTRGLQUANTITY")
                    Dim qlist As String = Nothing
                    Dim QtyColArr As New ArrayList
                    ' Quantities are stored as they appear; unlike the amount columns that follow,
                    ' no hyphen is stripped from them.
                    For Each xNode5 As XmlNode In qNode
                        Try
                            qlist = xNode5.InnerText
                            QtyColArr.Add(qlist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 5
                    Dim aNode As XmlNodeList
                    aNode = xn.SelectNodes("GSTTRGLVCHTOTALINVAMT")
                    Dim alist As String = Nothing
                    Dim InvAmtArr As New ArrayList
                    For Each xNode6 As XmlNode In aNode
                        Try
                            alist = xNode6.InnerText
                            Try
                                ' Every hyphen is removed, so a negative amount such as "-1500.00"
                                ' is stored as "1500.00". The same is done for each amount column,
                                ' 5 through 11.
                                alist = alist.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            InvAmtArr.Add(alist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 6
                    Dim tNode As XmlNodeList
                    tNode = xn.SelectNodes("GSTTRGLVCHASSESSABLEVALUE")
                    Dim tlist As String = Nothing
                    Dim AssValArr As New ArrayList
                    For Each xNode7 As XmlNode In tNode
                        Try
                            tlist = xNode7.InnerText
                            Try
                                tlist = tlist.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            AssValArr.Add(tlist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 7
                    Dim iNode As XmlNodeList
                    iNode = xn.SelectNodes("GSTTRGLVCHIGSTAMT")
                    Dim ilist As String = Nothing
                    Dim IGSTAMTArr As New ArrayList
                    For Each xNode8 As XmlNode In iNode
                        Try
                            ilist = xNode8.InnerText
                            Try
                                ilist = ilist.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            IGSTAMTArr.Add(ilist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 8
                    Dim cNode As XmlNodeList
                    cNode = xn.SelectNodes("GSTTRGLVCHCGSTAMT")
                    Dim clist As String = Nothing
                    Dim CGSTAMTArr As New ArrayList
                    For Each xNode9 As XmlNode In cNode
                        Try
                            clist = xNode9.InnerText
                            Try
                                clist = clist.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            CGSTAMTArr.Add(clist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 9
                    Dim yNode As XmlNodeList
                    yNode = xn.SelectNodes("GSTTRGLVCHSGSTAMT")
                    Dim ylist As String = Nothing
                    Dim SGSTAMTArr As New ArrayList
                    For Each xNode10 As XmlNode In yNode
                        Try
                            ylist = xNode10.InnerText
                            Try
                                ylist = ylist.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            SGSTAMTArr.Add(ylist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 10
                    Dim vNode As XmlNodeList
                    vNode = xn.SelectNodes("GSTTRGLVCHCESSAMT")
                    Dim vlist As String = Nothing
                    Dim CessAMTArr As New ArrayList
                    For Each xNode12 As XmlNode In vNode
                        Try
                            vlist = xNode12.InnerText
                            Try
                                vlist = vlist.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            CessAMTArr.Add(vlist)
                        Catch ex As Exception
                        End Try
                    Next
                    '..............................Load Column 11
                    Dim fNode As XmlNodeList
                    fNode = xn.SelectNodes("GSTTRGLVCHTOTALTAXAMT")
                    Dim flist As String = Nothing
                    Dim TotalTaxArr As New ArrayList
                    For Each xNode11 As XmlNode In fNode
                        Try
                            flist = xNode11.InnerText
                            Try
                                flist = flist.Replace("-", "")
                            Catch ex As Exception

                            End Try
                            TotalTaxArr.Add(flist)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The row count comes from the number of HSNSAC nodes. If another list is
                    ' shorter, indexing it throws, the error is swallowed, and that cell stays
                    ' empty. For example, 3 HSNSAC nodes with 2 quantity nodes leave row 3's
                    ' quantity blank, and extra entries in longer lists are ignored.
                    For i As Integer = 0 To lNode.Count - 1
                        ' Each new row is appended, and RowCount - 1 addresses it. Cells 0 to 11
                        ' must line up with the grid's twelve columns in this order.
                        DGV_Display.Rows.Add()
                        '...................................Add Column 0
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ColArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 1
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = GlColArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 2
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = SupColArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 3
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = BaseUOMColArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 4
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = QtyColArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 5
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = InvAmtArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 6
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = AssValArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 7
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = IGSTAMTArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 8
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = CGSTAMTArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 9
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = SGSTAMTArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 10
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = CessAMTArr(i)
                        Catch ex As Exception
                        End Try
                        '...................................Add Column 11
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = TotalTaxArr(i)
                        Catch ex As Exception
                        End Try

                    Next

                Next
                ' GFName is only set when parsing finishes without an error reaching the Catch. It
                ' is read below as the base for the new sheet's name.
                GFName = "GSTR2_HSNSAC_Summary"
            Catch ex As Exception

                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Dim qtr As String = Nothing
            ' This checks the total number of rows in the grid. Zero means the response held no
            ' HSNSAC entries under ENVELOPE.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            '.................................................................................................................
            Dim xlWorkSheet1 As Object
            ' The new sheet is placed after the currently active sheet, and Excel makes it the
            ' active sheet. Every later ActiveSheet reference therefore targets this new sheet.
            xlWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name),)
            Dim WSFromTallyDB As String = GFName
            Try

                ' If renaming throws, for example because Excel rejects a duplicate sheet name,
                ' the name is retried with the current millisecond (0 to 999) appended: "Name"
                ' becomes "Name457". A failure in that retry goes to the outer Catch.
                Dim sheetName As String = ListOfSheetNames(WSFromTallyDB)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
                ' assign the new value to the variable

            Catch ex As Exception

                Dim sheetName As String = ListOfSheetNames(WSFromTallyDB)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName & Now.Millisecond
            End Try
            Try
                ' Delimiters is called before the paste, and any error it raises is ignored.
                Delimiters()
            Catch ex As Exception

            End Try

            ' Headers go in row 1 from each grid column's HeaderText. Excel columns start at 1, so
            ' grid column 0 lands in column A.
            For ColIndex As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1) = DGV_Display.Columns(ColIndex).HeaderText.ToString
            Next
            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With ws
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied without its headers, because row 1 already holds them. The
                ' tab-separated text is pasted starting at A2, replacing whatever the user had on
                ' the clipboard, which is cleared afterwards.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim data As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(data, TextDataFormat.UnicodeText)
                ' The target range runs to row RowCount + 1 because the data starts one row below
                ' the header. With 5 grid rows, the range ends on row 6.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(ws)
            ' Gives the new sheet's tab a fixed colour using index 33.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Row 2 is selected before FreezePanes so that only the header row stays fixed while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Each used column is selected so its width can be read through Selection. A column
            ' wider than 80 is capped at 80 with wrapping turned on. For example, width 120
            ' becomes 80 and wraps, while width 60 is left as it is.
            For column As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).select()
            Next
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Columns A to D, which hold the text fields, are set to left alignment across
                ' their entire columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:D2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                ' Columns E to L, which hold quantity and amounts, are right-aligned. This also
                ' overrides the centring on their header cells, which is why the header row is
                ' re-centred next.
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:L2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                ' This must come after the column alignments, or the header cells in E to L would
                ' stay right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' The Comma number style is applied to columns F to L, the amount columns. Column
                ' E, the quantity column, keeps its pasted format.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:L").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' The fallback XML file is deleted if it exists, whether or not this run created
                ' it. Errors during deletion are ignored.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                ' Both calls share one Try, so if HormoniseColName throws, HormoniseWorksheetName
                ' is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form is closed before screen updating and alerts are turned back on.
            Me.Close()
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
        ' Reached after a normal finish or after the catch-all; the flags are re-enabled here
        ' again.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
