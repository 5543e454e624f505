' Fetches a schedule report through GlobalVariable1, lists it in Dgv_Display and exports it to a
' new worksheet in the active Excel workbook. cmdOK_Click and BalSheetSch run the same sequence.
' They check the date range and send a fixed export request, then strip encoded line breaks and
' quotes from the reply and parse it as XML, falling back to a filtered copy that GetNewXMLFile
' writes to disk. They then fill the grid, paste it onto a new sheet through the clipboard and
' format that sheet. Excel screen updating and alerts stay off during the run, and a Finally block
' turns them back on when the main Try is left by any path. The temporary XML file is deleted
' after a successful export, and releaseObject1 frees the worksheet COM reference.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Public Class Frm_BalSheetSchedule

    ''' <summary>
    ''' Presets the two date pickers to an April-to-March financial year. Any error here is ignored,
    ''' so the pickers keep their designer values.
    ''' </summary>
    Private Sub Frm_BalSheetSchedule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Dim Year As Integer
            ' Up to June the year that is ending is chosen, and from July the next one. Today in
            ' May of year Y gives 1 April Y-1 to 31 March Y. Today in September of year Y gives 1
            ' April Y to 31 March Y+1.
            If (Date.Today.Month < 7) Then
                Year = Date.Today.Year
            Else
                Year = Date.Today.Year + 1
            End If

            Dim FinYRStart As Date = New Date(Year - 1, 4, 1)
            Dim FinYRend As Date = New Date(Year, 3, 31)
            Dtp_StartDate.Value = FinYRStart
            Dtp_EndDate.Value = FinYRend

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    End Sub

    ''' <summary>
    ''' Runs the whole fetch, fill and export when OK is pressed, then closes the form. It only
    ''' returns early on a bad date range, a failed or empty reply, a parse failure or an empty
    ''' grid, and each of these paths ends the progress bar.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' This check sits outside the main Try, so its Finally does not run here. That is why
            ' screen updating and alerts are switched back on by hand before leaving.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try

            Call GlobalVariable1.STartProgressBar()
            Dim RequestResponse As String = Nothing
            ' RequestXML is cleared and then set to the request text right before
            ' Response_TallyRequest is called, and the reply string is what this method parses.
            GlobalVariable1.RequestXML = Nothing

            Try
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>TNET SA SchVIBS</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNET SA SchVIBS"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                RequestResponse = Nothing
                RequestResponse = GlobalVariable1.Response_TallyRequest()
            Catch ex As Exception
                ' A thrown error ends the progress bar and shows the message. The Exit Sub passes
                ' through the outer Finally, which restores the Excel flags.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string. An empty reply therefore exits silently, with no message.
            If RequestResponse = Nothing Then
                Call GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                ' If this cleanup throws, the error is swallowed and the reply is parsed
                ' unchanged.
                Dim inputString = RequestResponse
                Dim replacementString = ""
                'Used regex instead of String.Replace() function cause, it is more quicker and easy to apply (more than one String).
                Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Removes encoded line breaks and &quot; from the raw reply before parsing. Line
                ' breaks inside a value would otherwise reach the tab-separated text pasted into
                ' the sheet. The CR LF pair is listed first so it is removed as one match.
                Dim outputString As String = rgx.Replace(inputString, replacementString)
                RequestResponse = outputString
            Catch ex As Exception
            End Try

            Try
                Dim xDoc As New Xml.XmlDocument
                ' With no resolver, loading does not fetch any external DTD or entity that the
                ' reply refers to.
                xDoc.XmlResolver = Nothing
                Try
                    xDoc.Load(New StringReader(RequestResponse))
                Catch Er As Exception
                    ' When the reply does not parse, GetNewXMLFile writes a copy without its UDF
                    ' lines to disk and that file is loaded. If the file is missing or still
                    ' invalid, this Load throws, and the Catch further down shows the error and
                    ' exits.
                    Call GetNewXMLFile(RequestResponse)
                    xDoc.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path matches only the document root, and only when the root is
                ' ENVELOPE. The loop therefore runs once or not at all. With any other root no
                ' rows are added and the "No Records" message follows.
                For Each HeadNode As XmlNode In xDoc.DocumentElement.SelectNodes("/ENVELOPE")
                    ' Each of the five lists gathers the text of one element name, in document
                    ' order. No link is kept between elements; rows are matched up later only by
                    ' their position.
                    Dim VchNode As XmlNodeList = HeadNode.SelectNodes("SYMBOLFIELD")
                    Dim VchValue As String = Nothing
                    Dim VchValueList As New ArrayList
                    For Each FDNode As XmlNode In VchNode
                        Try
                            VchValue = FDNode.InnerText
                            VchValueList.Add(VchValue)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VchDTNode As XmlNodeList = HeadNode.SelectNodes("TNETSCHVIHEAD")
                    Dim FYList As String = Nothing
                    Dim MonthList As New ArrayList
                    For Each FDNode As XmlNode In VchDTNode
                        Try
                            FYList = FDNode.InnerText
                            MonthList.Add(FYList)
                        Catch ex As Exception
                        End Try

                    Next

                    Dim Vchtyno As XmlNodeList = HeadNode.SelectNodes("TNETSASCHVISCHNO")
                    Dim VchNoList As String = Nothing
                    Dim VchTYpeList As New ArrayList
                    For Each FDNode As XmlNode In Vchtyno
                        Try
                            VchNoList = FDNode.InnerText
                            VchTYpeList.Add(VchNoList)
                        Catch ex As Exception
                        End Try

                    Next

                    ' Both amount columns come from children of TNETSCHVIBSCURRYRAMT. If one of
                    ' those parents lacks an amount child, every later value in that list moves up
                    ' one row.
                    Dim RNO As XmlNodeList = HeadNode.SelectNodes("TNETSCHVIBSCURRYRAMT/TNETSCHVIAMOUNT")
                    Dim InvcNoList As String = Nothing
                    Dim InvcNo As New ArrayList

                    For Each FDNode As XmlNode In RNO
                        Try
                            InvcNoList = FDNode.InnerText
                            InvcNo.Add(InvcNoList)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim Aud As XmlNodeList = HeadNode.SelectNodes("TNETSCHVIBSCURRYRAMT/TNETSCHVISUBAMOUNT")
                    Dim AdNo As String = Nothing
                    Dim AuNo As New ArrayList
                    For Each FDNode As XmlNode In Aud
                        Try
                            AdNo = FDNode.InnerText
                            AuNo.Add(AdNo)
                        Catch ex As Exception
                        End Try

                    Next

                    ' The number of SYMBOLFIELD nodes sets the row count. A shorter list makes its
                    ' ArrayList index throw ArgumentOutOfRangeException, which is caught, so that
                    ' cell stays empty. Extra entries in a longer list are never shown. With 4
                    ' symbols and 3 heads, row 4 gets no head.
                    For i = 0 To VchNode.Count - 1
                        Dgv_Display.Rows.Add()

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = VchValueList(i)

                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = MonthList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = VchTYpeList(i)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Column 3 takes the sub-amount and column 4 the amount, the reverse
                            ' of the order in which they were read.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = AuNo(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = InvcNo(i)
                        Catch ex As Exception
                        End Try

                    Next
                Next
                ' GFName is set only after a complete parse. It is the key used to look up the new
                ' sheet's name below.
                GlobalVariable1.GFName = "BalSh_SchVI"
            Catch ex As Exception
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            ' RowCount counts every row in the grid at this point, not just those added by this
            ' run.
            If Dgv_Display.RowCount = 0 Then
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            ' Worksheets.Add with an After argument inserts the sheet right after the current one
            ' and makes it active. Every later ActiveSheet call relies on the new sheet being the
            ' active one.
            Dim sheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FN As String = GlobalVariable1.GFName
            Try
                Dim SheetNameStr As String
                ' If the lookup or the rename throws, the sheet keeps the default name Excel gave
                ' it.
                SheetNameStr = GlobalVariable1.ListOfSheetNames(FN)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetNameStr
            Catch ex As Exception
            End Try
            ' Headers go in row 1 from the grid's HeaderText values. The pasted data starts at row
            ' 2, so the clipboard copy below leaves the headers out.
            For i = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim Act_Sheet As Object
            Act_Sheet = xlWorkSheet
            Act_Sheet.Range("A1", misValue).EntireRow.Font.Bold = True
            ' SelectAll plus GetClipboardContent yields the grid as tab-separated Unicode text.
            ' Excel then splits that text into cells when it is pasted.
            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Dgv_Display.SelectAll()
            Dim Selection As String =
                        TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' Whatever the user had on the clipboard is overwritten, and it is cleared after the
            ' paste.
            Clipboard.SetText(Selection, TextDataFormat.UnicodeText)
            ' Arithmetic binds tighter than & in Visual Basic, so RowCount + 1 is worked out
            ' before joining. With 10 grid rows the range ends on row 11, not on "101".
            Act_Sheet.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
            Act_Sheet.Paste()
            Clipboard.Clear()
            Act_Sheet = Nothing
            ' xlWorkSheet and Act_Sheet refer to the same worksheet, which is released here. From
            ' this point the sheet is reached only through a new ActiveSheet call.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            ' FreezePanes freezes above the selection, so row 2 must be selected first. That keeps
            ' the header row fixed while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap. A column
            ' autofitted to 120 becomes 80 wide with wrapped text. Each column is selected because
            ' the width is read through Selection.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            Try
                ' Columns A and B are left-aligned and C to E right-aligned. A failure here is
                ' ignored, so the export still completes.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch Ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch Ex As Exception
            End Try
            Call GlobalVariable1.EndProgressBar()
            Try
                ' The fallback file is deleted whether or not it was used. An error during the
                ' delete is ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch Ex As Exception
            End Try

            ' The flags are set again just after the close, and the Finally sets them once more.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            ' This catches errors from the worksheet steps, which have no Try of their own. It can
            ' leave a partly built sheet in the workbook.
            Call GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call GlobalVariable1.EndProgressBar()

        Finally
            ' This restores screen updating and alerts after every Exit Sub or error inside the
            ' main Try, including the early exits above.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' Performs the same fetch, fill and export as cmdOK_Click, but as a public method that can be
    ''' called without the button. Here the date check sits inside the main Try, so its Finally
    ''' restores the Excel flags on that early exit.
    ''' </summary>
    Public Sub BalSheetSch()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Try
                If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                    MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            Try

                Call GlobalVariable1.STartProgressBar()
                Dim RequestResponse As String = Nothing
                GlobalVariable1.RequestXML = Nothing
                Try
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>TNET SA SchVIBS</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNET SA SchVIBS"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    RequestResponse = Nothing
                    RequestResponse = GlobalVariable1.Response_TallyRequest()
                Catch ex As Exception
                    Call GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                If RequestResponse = Nothing Then
                    Call GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim inputString = RequestResponse
                    Dim replacementString = ""
                    'Used regex instead of String.Replace() function cause, it is more quicker and easy to apply (more than one String).
                    Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' This is the same removal of encoded line breaks and &quot; as in
                    ' cmdOK_Click.
                    Dim outputString As String = rgx.Replace(inputString, replacementString)
                    RequestResponse = outputString
                Catch ex As Exception

                End Try

                Try
                    Dim xDoc As New Xml.XmlDocument
                    xDoc.XmlResolver = Nothing
                    ' The fallback is the same as in cmdOK_Click: on a parse failure, the filtered
                    ' file written by GetNewXMLFile is loaded instead.
                    Try
                        xDoc.Load(New StringReader(RequestResponse))
                    Catch Er As Exception
                        Call GetNewXMLFile(RequestResponse)
                        xDoc.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    For Each HeadNode As XmlNode In xDoc.DocumentElement.SelectNodes("/ENVELOPE")
                        Dim VchNode As XmlNodeList = HeadNode.SelectNodes("SYMBOLFIELD")
                        Dim VchValue As String = Nothing
                        Dim VchValueList As New ArrayList
                        For Each FDNode As XmlNode In VchNode
                            Try
                                VchValue = FDNode.InnerText
                                VchValueList.Add(VchValue)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim VchDTNode As XmlNodeList = HeadNode.SelectNodes("TNETSCHVIHEAD")
                        Dim FYList As String = Nothing
                        Dim MonthList As New ArrayList
                        For Each FDNode As XmlNode In VchDTNode
                            Try
                                FYList = FDNode.InnerText
                                MonthList.Add(FYList)
                            Catch ex As Exception
                            End Try

                        Next

                        Dim Vchtyno As XmlNodeList = HeadNode.SelectNodes("TNETSASCHVISCHNO")
                        Dim VchNoList As String = Nothing
                        Dim VchTYpeList As New ArrayList
                        For Each FDNode As XmlNode In Vchtyno
                            Try
                                VchNoList = FDNode.InnerText
                                VchTYpeList.Add(VchNoList)
                            Catch ex As Exception
                            End Try

                        Next

                        Dim RNO As XmlNodeList = HeadNode.SelectNodes("TNETSCHVIBSCURRYRAMT/TNETSCHVIAMOUNT")
                        Dim InvcNoList As String = Nothing
                        Dim InvcNo As New ArrayList

                        For Each FDNode As XmlNode In RNO
                            Try
                                InvcNoList = FDNode.InnerText
                                InvcNo.Add(InvcNoList)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim Aud As XmlNodeList = HeadNode.SelectNodes("TNETSCHVIBSCURRYRAMT/TNETSCHVISUBAMOUNT")
                        Dim AdNo As String = Nothing
                        Dim AuNo As New ArrayList
                        For Each FDNode As XmlNode In Aud
                            Try
                                AdNo = FDNode.InnerText
                                AuNo.Add(AdNo)
                            Catch ex As Exception
                            End Try

                        Next

                        ' Rows are matched by position exactly as in cmdOK_Click. A list shorter
                        ' than SYMBOLFIELD leaves its cells empty.
                        For i = 0 To VchNode.Count - 1
                            Dgv_Display.Rows.Add()

                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = VchValueList(i)

                            Catch ex As Exception

                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = MonthList(i)
                            Catch ex As Exception

                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = VchTYpeList(i)
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = AuNo(i)
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = InvcNo(i)
                            Catch ex As Exception
                            End Try

                        Next
                    Next
                    GlobalVariable1.GFName = "BalSh_SchVI"
                Catch ex As Exception
                    Call GlobalVariable1.EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End Try

            Catch ex As Exception
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            If Dgv_Display.RowCount = 0 Then
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The new sheet becomes active, and each later ActiveSheet reference depends on that.
            Dim sheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FN As String = GlobalVariable1.GFName
            Try

                Dim SheetNameStr As String
                SheetNameStr = GlobalVariable1.ListOfSheetNames(FN)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetNameStr
            Catch ex As Exception
            End Try
            For i = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim Act_Sheet As Object
            Act_Sheet = xlWorkSheet
            Act_Sheet.Range("A1", misValue).EntireRow.Font.Bold = True
            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Dgv_Display.SelectAll()
            Dim Selection As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(Selection, TextDataFormat.UnicodeText)
            ' With N grid rows the paste range ends on row N + 1, because the addition is done
            ' before the text is joined.
            Act_Sheet.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
            Act_Sheet.Paste()
            Clipboard.Clear()
            Act_Sheet = Nothing
            ' After this release, the worksheet is used only through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter


            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Call GlobalVariable1.EndProgressBar()
            Try
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch Ex As Exception
            End Try

            ' The form is closed only after a full export. Every early exit leaves it open.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            Call GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form without touching Excel or the clipboard.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Maps a two-digit month string to its three-letter abbreviation. Any other input is returned
    ''' unchanged, so "1" and "13" come back as "1" and "13".
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function

    ''' <summary>
    ''' Writes the raw reply to the fixed file under pfFolderPath with every physical line that
    ''' holds a UDF tag removed, so the caller can load what remains. Errors are swallowed, and the
    ''' caller's Load then fails if the file is missing.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Removing the old copy first means that if the write below fails, the caller's
                ' Load fails rather than reading a file left from an earlier run.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' CR LF is listed first so that a Windows line end counts as one break and does not
            ' produce an empty line. Only real line breaks split the text here, because the
            ' encoded ones were already removed by the caller.
            Dim splArray() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim myList As List(Of String) = New List(Of String)(splArray)
            Dim Count As Integer = myList.Count - 1

            For i = Count To 0 Step -1
                If myList(i).Contains("<UDF:") Or myList(i).Contains("</UDF:") Then
                    myList.RemoveAt(i)
                End If
            Next
            ' WriteAllLines replaces any existing file and ends each kept line with the system
            ' line break.
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML", myList)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Releases the COM reference to the worksheet and then forces a garbage collection. A failed
    ''' release is ignored.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
                ' obj is passed ByVal, so setting it to Nothing clears only this copy and not the
                ' caller's variable.
                obj = Nothing
            Catch ex As Exception
                obj = Nothing
            End Try
        Finally
            ' This runs even when the release throws, so a collection always follows.
            GC.Collect()
        End Try
    End Sub

End Class
