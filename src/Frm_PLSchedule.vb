' Builds a profit-and-loss schedule worksheet in the active Excel workbook from data returned by
' an XML export request. The load handler presets the two period pickers to a financial year
' running from April to March. PLSch does the main work: it checks the dates, sets the shared
' RequestXML envelope, gets the response from Response_TallyRequest, cleans and parses it, fills
' Dgv_Display, and pastes the grid onto a new sheet through the clipboard before formatting it.
' Screen updating and alerts are switched off for the run and turned back on at every exit point
' that follows.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Xml
Public Class Frm_PLSchedule
    ''' <summary>
    ''' Works out a year boundary from today's month. In month 5 of year Y, dtfyear is Y, so the
    ''' range is 1 April Y-1 to 31 March Y. From July onward, dtfyear is Y+1, so the range is 1
    ''' April Y to 31 March Y+1.
    ''' </summary>
    Private Sub Frm_PLSchedule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any failure here is swallowed, and the pickers keep whatever values the designer gave
        ' them.
        Try
            Dim dtfyear As Integer
            If Date.Today.Month < 7 Then
                dtfyear = Date.Today.Year
            Else
                dtfyear = Date.Today.Year + 1
            End If

            Dim dtSpDate As New DateTime(dtfyear - 1, 4, 1)
            Dim dtEPDate As New DateTime(dtfyear, 3, 31)

            Dtp_StartDate.Value = dtSpDate
            Dtp_EndDate.Value = dtEPDate
        Catch ex As Exception

        End Try

    End Sub

#Region "Command Click Event"

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    End Sub
#End Region

#Region "Not In Used"
    ''' <summary>
    ''' Runs the whole export in a fixed order: validate the dates, request and clean the data,
    ''' parse it into the grid, write it to a new sheet, format the sheet, remove the temporary
    ''' file, and close the form. Each early exit ends the progress bar where it has started and
    ''' restores screen updating and alerts.
    ''' </summary>
    Public Sub PLSch()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Only the date parts are compared, so any time of day on the pickers is ignored. A
            ' start date after the end date stops the run before any request is sent.
            If (Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date) Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            STartProgressBar()
            Dim ConStr As String = Nothing
            ' Response_TallyRequest is called without arguments. RequestXML is therefore cleared
            ' and then filled with the envelope first, so that the call is made with the shared
            ' field already holding it.
            RequestXML = Nothing
            Try
                ' The envelope asks for a data export in XML format for the report named in ID.
                ' Its TDL block declares that same report name with ISMODIFY set to Yes.
                RequestXML = "<ENVELOPE>" & _
                       "<HEADER>" & _
                       "<VERSION>1</VERSION>" & _
                       "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                "<TYPE>Data</TYPE>" & _
                "<ID>TNET SA SchVIPL</ID>" & _
                "</HEADER>" & _
                "<BODY>" & _
                "<DESC>" & _
                "<STATICVARIABLES>" & _
                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                "</STATICVARIABLES>" & _
                            "<TDL>" & _
                            "<TDLMESSAGE>" & _
                            "<REPORT NAME=""TNET SA SchVIPL"" ISMODIFY=""Yes"">" & _
                            "</REPORT>" & _
                            "</TDLMESSAGE>" & _
                            "</TDL>" & _
                "</DESC>" & _
                "</BODY>" & _
                "</ENVELOPE>"
                ConStr = Nothing
                ConStr = Response_TallyRequest()
                Try
                    ' Strips every question mark from the response. If the response is Nothing,
                    ' Replace throws; the empty Catch absorbs that so the Nothing check below
                    ' handles the case.
                    ConStr = ConStr.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            ' In VB, comparing a string to Nothing with = is also true for an empty string. Both a
            ' missing and an empty response therefore end the run quietly, with no message.
            If ConStr = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim Incoming As String = ConStr
                ' Removes encoded line breaks and &quot; entities before parsing, so quote marks
                ' never reach the sheet.
                Dim pattern As System.Text.RegularExpressions.Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim CleanOutput As String = pattern.Replace(Incoming, "")
                ConStr = CleanOutput
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As New XmlDocument
                Try
                    ' Tries to parse the cleaned text directly. If that fails, GetNewXMLFile
                    ' writes a line-filtered copy to disk and that file is loaded instead. A
                    ' failure on the second load falls through to the Catch further down, which
                    ' shows the message.
                    xmlDoc.Load(New System.IO.StringReader(ConStr))
                Catch ex As Exception
                    GetNewXMLFile(ConStr)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' Fetching Schedule VI P&L
                Dim TNETTAgrmntlist As String
                Dim TNETTAgrmntnodelist As XmlNodeList
                ' The absolute path returns the document element only when it is named ENVELOPE.
                ' Any other root gives no nodes, the grid gets no rows from this loop, and the run
                ' later reports that no records matched.
                Dim TNETTAgrmntnodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each TNETTAgrmntnodes_Item As XmlNode In TNETTAgrmntnodes
                    ' Four parallel lists are filled from child elements in document order. Row k
                    ' of the grid combines the k-th entry of each list.
                    TNETTAgrmntnodelist = TNETTAgrmntnodes_Item.SelectNodes("SYMBOLFIELD")
                    TNETTAgrmntlist = Nothing
                    Dim SYMBOLFIELD As New ArrayList
                    For Each TNETTAgrmntnode As XmlNode In TNETTAgrmntnodelist
                        Try
                            TNETTAgrmntlist = TNETTAgrmntnode.InnerText
                            SYMBOLFIELD.Add(TNETTAgrmntlist)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim TNETTAgrmntnodelist1 As XmlNodeList
                    TNETTAgrmntnodelist1 = TNETTAgrmntnodes_Item.SelectNodes("TNETSCHVIHEAD")
                    TNETTAgrmntlist = Nothing
                    Dim HEAD As New ArrayList
                    For Each TNETTAgrmntnode As XmlNode In TNETTAgrmntnodelist1
                        Try
                            TNETTAgrmntlist = TNETTAgrmntnode.InnerText
                            HEAD.Add(TNETTAgrmntlist)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim TNETTAgrmntnodelistHead As XmlNodeList
                    TNETTAgrmntnodelistHead = TNETTAgrmntnodes_Item.SelectNodes("TNETSASCHVISCHNO")
                    TNETTAgrmntlist = Nothing
                    Dim NOTENO As New ArrayList
                    For Each TNETTAgrmntnode As XmlNode In TNETTAgrmntnodelistHead
                        Try
                            TNETTAgrmntlist = TNETTAgrmntnode.InnerText
                            NOTENO.Add(TNETTAgrmntlist)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim TNETTAgrmntnodelist2 As XmlNodeList
                    ' Amounts are read from TNETSCHVIAMOUNT elements nested under
                    ' TNETSCHVIPLCURRYRAMT, not from direct children of the envelope.
                    TNETTAgrmntnodelist2 = TNETTAgrmntnodes_Item.SelectNodes("TNETSCHVIPLCURRYRAMT/TNETSCHVIAMOUNT")
                    TNETTAgrmntlist = Nothing
                    Dim AMOUNT As New ArrayList
                    For Each TNETTAgrmntnode As XmlNode In TNETTAgrmntnodelist2
                        Try
                            TNETTAgrmntlist = TNETTAgrmntnode.InnerText
                            AMOUNT.Add(TNETTAgrmntlist)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The number of rows comes only from the SYMBOLFIELD count. Example: with 5
                    ' symbol fields and 4 amounts, 5 rows are added; reading AMOUNT(4) throws and
                    ' is caught, so the last amount cell stays blank. Extra entries in the other
                    ' lists are never shown.
                    For k As Integer = 0 To TNETTAgrmntnodelist.Count - 1
                        Dgv_Display.Rows.Add()
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = SYMBOLFIELD(k)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = HEAD(k)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = NOTENO(k)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = AMOUNT(k)
                        Catch ex As Exception
                        End Try

                    Next

                Next
                ' GFName holds the base name that is later passed to ListOfSheetNames when the new
                ' sheet is named.
                GFName = "PL_SchVI"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub

            End Try


            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Dim i As Integer
            Dim xlSheet As Object

            ' Adds a worksheet after the currently active sheet. Excel makes the new sheet active,
            ' so every later ActiveSheet call in this method works on it.
            xlSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SNme As String
            SNme = GFName
            Try
                ' The sheet is renamed to whatever ListOfSheetNames returns for GFName. If
                ' renaming throws, the sheet keeps the default name Excel gave it.
                SNme = ListOfSheetNames(SNme)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SNme
            Catch ex As Exception
            End Try
            For i = 0 To Dgv_Display.Columns.Count - 1
                ' Row 1 receives the grid's column header texts, one column per grid column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                Dim clipboardstring As String
                ' The copy leaves out header text because row 1 already has the headers. The
                ' pasted tab-separated text then starts at A2.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                clipboardstring = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(clipboardstring, TextDataFormat.UnicodeText)
                ' The target range ends at row RowCount + 1 to allow for the header row. For
                ' example, 10 grid rows fill rows 2 to 11.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), misValue).Select()
                .Paste()
                ' Clearing the clipboard also discards anything the user had copied before the
                ' run.
                Clipboard.Clear()
            End With
            ' Releases the COM reference held in xlWorkSheet. The formatting that follows reaches
            ' the same sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Row 2 is selected before FreezePanes is set, so the freeze falls just below the
            ' header row and row 1 stays in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Caps any used column wider than 80 at 80 and turns on wrapping for it, so long
            ' headings wrap instead of stretching the sheet.
            For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
            Next
            Try
                ' Columns A and B are aligned left and columns C to E right. These whole-column
                ' settings also cover row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Re-centres the header row after the column alignments above changed the
                ' alignment of its cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try
            EndProgressBar()

            'To Delete XML file

            Try
                ' Removes the temporary file that GetNewXMLFile may have written; a failed delete
                ' is ignored.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' The form is closed before screen updating and alerts are turned back on.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Turns a two-digit month string into a three-letter abbreviation. Any other input is returned
    ''' unchanged; for example, "7" without a leading zero comes back as "7".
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
    ''' Writes the response to the temporary file used as a parsing fallback. Any old copy is
    ''' deleted first, and every line containing a UDF opening or closing tag is dropped. Whole
    ''' lines are removed, so other content on those lines is lost too. Any error is swallowed, and
    ''' the caller's later load then fails and reports it.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try

                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception
            End Try

            ' vbCrLf is listed before vbLf and vbCr, so a CR-LF pair is split as one break rather
            ' than producing an extra empty line.
            Dim myFile() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim myLines As List(Of String) = New List(Of String)(myFile)
            ' The loop runs from the last index down so that RemoveAt never shifts lines that have
            ' not been checked yet.
            For f As Integer = myLines.Count - 1 To 0 Step -1
                If myLines(f).Contains("<UDF:") Or myLines(f).Contains("</UDF:") Then
                    myLines.RemoveAt(f)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", myLines)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' ReleaseComObject lowers the runtime wrapper's reference count on the COM object. Since obj
    ''' is passed ByVal, setting it to Nothing clears only this local copy. The Finally block forces
    ''' a garbage collection whether or not the release succeeds.
    ''' </summary>
    Private Sub releaseObject1(obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
#End Region

End Class
