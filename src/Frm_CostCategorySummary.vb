' Requests the Cost Category Summary report as XML through GlobalVariable1.Response_TallyRequest,
' loads it into the DGV_Display grid and writes the grid to a new formatted Excel worksheet.
' CostCategorySummary and CostCentre_CategorySummary both follow the same path. Each builds
' GlobalVariable1.RequestXML, fetches and cleans the reply, and parses it, falling back to
' GetNewXMLFile and a temporary test_Db.XML when the in-memory parse fails. Each then pairs every
' DSPACCNAME with the DSPACCINFO at the same position and pastes the grid in through the
' clipboard. They share state through GlobalVariable1 fields such as RequestXML, GFName and the
' progress bar, and they switch off ScreenUpdating and DisplayAlerts at entry. The load handler
' only presets the two date pickers to an April-to-March period.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Public Class Frm_CostCategorySummary
    ''' <summary>
    ''' Presets the pickers to an April 1 to March 31 period chosen by today's month. In months 1 to
    ''' 6 the period ends on March 31 of the current year, and from month 7 on it ends March 31 of
    ''' next year. So in month 5 of year Y the range is April 1 of Y-1 to March 31 of Y, and in
    ''' month 8 it is April 1 of Y to March 31 of Y+1. Any failure is swallowed and the pickers keep
    ''' their designer values.
    ''' </summary>
    Private Sub Frm_CostCategorySummary_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "Category Summary"
        Try
            Dim startYear As Integer
            If Date.Today.Month < 7 Then
                startYear = Date.Today.Year
            Else
                startYear = Date.Today.Year + 1
            End If

            Dim StartDate As Date = New DateTime(startYear - 1, 4, 1)
            Dim EndDate As Date = New DateTime(startYear, 3, 31)

            Dtp_StartDate.Value = StartDate
            Dtp_EndDate.Value = EndDate

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the same CategorySummary.html topic, taken from the Pro help file when
    ''' TCAAT_Pro_SelectState is True and from the standard help file otherwise.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        If GlobalVariable1.TCAAT_Pro_SelectState = True Then
            Help.ShowHelp(Me, GlobalVariable1.gReHelpFile_TCPro, HelpNavigator.Topic, "CategorySummary.html")
        Else
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "CategorySummary.html")
        End If

    End Sub
    ''' <summary>
    ''' Builds a Mst_ sheet for the report and records the run in the activity log. The pickers are
    ''' only compared with each other here; their values are not placed into the request. Unlike
    ''' CostCentre_CategorySummary, it still adds a sheet when no rows come back, and that sheet
    ''' ends up reading No Records Found.
    ''' </summary>
    Public Sub CostCategorySummary()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try

            ' Equal dates pass; only a start after the end stops the run, after the Excel settings
            ' switched off above are restored.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            GlobalVariable1.STartProgressBar()

            Dim ResXml As String = Nothing

            ' RequestXML is reset and rebuilt on every run; Response_TallyRequest is called with
            ' no arguments, so nothing else in this method hands it the request.
            GlobalVariable1.RequestXML = Nothing
            Try
                ' Export request for the Cost Category Summary report in XML format; the parsing
                ' loop below relies on the reply having ENVELOPE as its root with DSPACCNAME and
                ' DSPACCINFO children.
                GlobalVariable1.RequestXML = "<ENVELOPE>" _
            & "<HEADER>" _
            & "<VERSION>1</VERSION>" _
            & "<TALLYREQUEST>Export</TALLYREQUEST>" _
            & "<TYPE>Data</TYPE>" _
            & "<ID>Cost Category Summary</ID>" _
            & "</HEADER>" _
            & "<BODY>" _
            & "<DESC>" _
            & "<STATICVARIABLES>" _
            & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
            & "<DSPShowOpening>Yes</DSPShowOpening>" _
            & "</STATICVARIABLES>" _
            & "<TDL>" _
            & "<TDLMESSAGE>" _
            & "<REPORT NAME=""Cost Category Summary"" ISMODIFY=""Yes"">" _
            & "</REPORT>" _
            & "</TDLMESSAGE>" _
            & "</TDL>" _
            & "</DESC>" _
            & "</BODY>" _
            & "</ENVELOPE>"


                Try
                    ' The request text is kept in gReSecFld, which is copied into ALgReSecFld for
                    ' the activity log further down.
                    GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception

                End Try

                ResXml = Nothing
                ResXml = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Every question mark is stripped. If the reply is Nothing, Replace throws and
                    ' the error is swallowed, and the Nothing check below ends the run without a
                    ' message.
                    ResXml = ResXml.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                ' A failure while building the request or fetching the reply ends the run here
                ' with a connection message.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB a String compared with = Nothing is also true when it is empty, so a blank
            ' reply exits silently just like a missing one.
            If ResXml = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                ' Character U+0005 is not allowed in XML 1.0, so it becomes a space before
                ' parsing; left in, it would make Load reject the document.
                ResXml = ResXml.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try
            Dim filteredResponse As XmlDocument
            Try
                filteredResponse = New XmlDocument()
                ' With no resolver set, DTDs or external entities referenced by the reply are not
                ' fetched during Load.
                filteredResponse.XmlResolver = Nothing

                Dim stringStream = New StringReader(ResXml)
                Try
                    ' Parses straight from memory first. On failure the text goes through
                    ' GetNewXMLFile, which drops UDF lines, and is parsed again from disk. If that
                    ' second parse also fails, the exception reaches the outer Catch, which shows
                    ' its message.
                    filteredResponse.Load(stringStream)
                Catch ex As Exception
                    'Writing Response from Tally into XML File
                    GetNewXMLFile(ResXml)
                    filteredResponse.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")

                End Try

                Dim receivedData As XmlNodeList
                ' The absolute path yields the root element only when it is named ENVELOPE, so the
                ' list holds at most one node; any other root gives an empty list and no grid
                ' rows.
                receivedData = filteredResponse.DocumentElement.SelectNodes("/ENVELOPE")

                Dim ActualName As String = ""
                Dim AccName As String = ""


                ' DSPACCNAME and DSPACCINFO are read as sibling lists and matched by position.
                ' Count is the index of the current name, and the inner loop walks the info list
                ' until Count2 equals it. For the third name (Count = 2), Count2 goes 0, 1, 2
                ' while skipping two infos, the third is used, and later ones are skipped because
                ' Count2 has passed Count. A name with no info at its position adds no row, and
                ' surplus infos are never read.
                For Each row As XmlNode In receivedData
                    Dim Count = 0
                    Dim receivedChildData = row.SelectNodes("DSPACCNAME")
                    For Each rowChilddata As XmlNode In receivedChildData
                        AccName = ""
                        Try
                            ' A name element without DSPDISPNAME leaves AccName empty instead of
                            ' stopping the row.
                            AccName = rowChilddata.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Dim Count2 = 0
                        Try
                            Dim receivedChildData2 = row.SelectNodes("DSPACCINFO")

                            For Each rowChilddata2 As XmlNode In receivedChildData2

                                If Count <> Count2 Then
                                    Count2 = Count2 + 1
                                    Continue For
                                End If


                                ' Each amount stays Nothing when its node is missing. The row code
                                ' below then throws on Contains or Replace, and its catch keeps a
                                ' partial row holding only the cells written before the throw,
                                ' such as the name.
                                Dim Col10 As String = Nothing
                                Dim Col11 As String = Nothing
                                Dim Col12 As String = Nothing
                                Dim Col13 As String = Nothing

                                Try
                                    Col10 = rowChilddata2.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    Col11 = rowChilddata2.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    Col12 = rowChilddata2.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    Col13 = rowChilddata2.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception
                                End Try

                                ' This is overwritten with CostCentre_CategorySummary after the
                                ' loop, so the sheet-name lookup below uses that key, not this
                                ' one.
                                GlobalVariable1.GFName = "CostCategorySummary"

                                Try
                                    ' Rows are appended, and nothing in this file clears
                                    ' DGV_Display, so the grid is expected to start empty.
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AccName

                                    ' The sign picks the column. An opening amount of -1500.00
                                    ' goes to column 1 as 1500.00, while 2000.00 goes to column 2,
                                    ' and the other cell of the pair stays empty.
                                    If Col10.Contains("-") Then
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Col10.Replace("-", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Col10

                                    End If
                                    ' These two amounts have one column each (3 and 4) and only
                                    ' lose any minus sign.
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Col11.Replace("-", "")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Col12.Replace("-", "")


                                    ' The closing amount is split by sign the same way, between
                                    ' columns 5 and 6.
                                    If Col13.Contains("-") Then
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Col13.Replace("-", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Col13

                                    End If
                                Catch ex As Exception
                                End Try


                                Count2 = Count2 + 1

                            Next


                        Catch ex As Exception
                        End Try


                        ' Count advances even when no row was added, keeping it equal to the
                        ' name's position in the list.
                        Count = Count + 1
                    Next
                Next


            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            ' This key drives the ListOfSheetNames lookup for the new sheet's name.
            GlobalVariable1.GFName = "CostCentre_CategorySummary"
            Try
                GlobalVariable1.GetCompanyName()
            Catch ex As Exception

            End Try
            ' Activity log fields are filled from this run and the active workbook before
            ' TCAAT_AddTo_Table(1) records it. Each workbook lookup is wrapped, so a failing one
            ' leaves that field's previous value in place.
            GlobalVariable1.ALgReActualFuncName = "CostCentre_CategorySummary"
            GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
            GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
            Try
                GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception

            End Try
            GlobalVariable1.ALgReintFld = "Category Summary"
            GlobalVariable1.TCAAT_AddTo_Table(1)

            ' With no rows, a blank sheet is still added and named, but no headers or data are
            ' written; the empty-row check near the end then turns it into a No Records Found
            ' sheet.
            If DGV_Display.RowCount = 0 Then
                ' Worksheets.Add with the active sheet as its After argument inserts the new sheet
                ' right after it and activates it, so every later ActiveSheet call works on the
                ' new sheet.
                Dim sheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim fName As String = GlobalVariable1.GFName
                Try
                    ' An unknown key, or a name Excel rejects as invalid or already used, throws
                    ' here; the catch leaves Excel's default name on the sheet.
                    Dim RptNAme As String = GlobalVariable1.ListOfSheetNames(fName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & RptNAme
                Catch ex As Exception

                End Try
            Else
                Dim sheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim fName As String = GlobalVariable1.GFName
                Try
                    Dim RptNAme As String = GlobalVariable1.ListOfSheetNames(fName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & RptNAme
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 receives each grid column's HeaderText in column order.
                For counter As Integer = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, counter + 1) = DGV_Display.Columns.Item(counter).HeaderText.ToString()

                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' Copying without headers puts only the data rows on the clipboard, as
                    ' tab-separated Unicode text, so each grid cell pastes into one worksheet cell
                    ' starting at A2.
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()
                    ' Get the clipboard content as a string
                    Dim clipboardContent As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    Clipboard.SetText(clipboardContent, TextDataFormat.UnicodeText)

                    ' The target spans rows 2 through RowCount + 1 because row 1 already holds
                    ' headers; for example 10 grid rows fill rows 2 to 11, across as many columns
                    ' as the grid has.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    ' Paste leaves the report text on the system clipboard, so it is emptied
                    ' afterwards.
                    Clipboard.Clear()
                End With

                ' Only the wrapper held in xlWorkSheet is released; later steps reach the sheet
                ' again through ActiveSheet.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before setting FreezePanes places the split just below the
                ' header row.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Autofit can make long text columns very wide, so any column wider than 80 is cut
                ' back to 80 and set to wrap its text instead.
                For columncounter As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, columncounter + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, columncounter + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, columncounter + 1).select

                Next
            End If

            ' Column A is left-aligned and the amount columns B to G right-aligned; the selections
            ' only pick the columns to format.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Range(("B2:G2")).Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try


            Try
                ' Applies the Comma style to the six amount columns B to G.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"


            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Try
                ' This runs after the header row was centered above, so row 1 ends up
                ' left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Catch ex As Exception

            End Try


            GlobalVariable1.EndProgressBar()

            Try

                ' The temporary file exists only when the in-memory parse failed; it is removed
                ' once the sheet is built.
                If File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If


            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.Range("A1").Select()

                ' Range.AutoFilter with no arguments switches the filter on for the region around
                ' A1, or off if one is already present.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()

            Catch ex As Exception

            End Try
            Try
                ' Treats the sheet as empty when A2 to E2 all equal Nothing. Under late binding an
                ' empty string or a 0 also equals Nothing, so such a row counts as empty too. The
                ' whole sheet is then cleared and left with the single message cell.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try

            GlobalVariable1.FreezeHeaderRow()

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            '-----------------CATCH-------------------

            GlobalVariable1.EndProgressBar()
            ' Any unhandled failure shows the exception text and restores the Excel settings; rows
            ' already added to DGV_Display remain.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try

    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Maps a two-digit month string such as 03 to Mar; any other input, like 3 or 13, is returned
    ''' unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            Select Case Num
                Case "01"
                    Return "Jan"
                Case "02"
                    Return "Feb"
                Case "03"
                    Return "Mar"
                Case "04"
                    Return "Apr"
                Case "05"
                    Return "May"
                Case "06"
                    Return "Jun"
                Case "07"
                    Return "Jul"
                Case "08"
                    Return "Aug"
                Case "09"
                    Return "Sep"
                Case "10"
                    Return "Oct"
                Case "11"
                    Return "Nov"
                Case "12"
                    Return "Dec"
            End Select

        Catch ex As Exception

        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Writes the reply to test_Db.XML with every line that contains a UDF: opening or closing tag
    ''' removed, so a document that failed to parse can be reloaded from the file.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Any earlier copy is deleted first; if the delete fails the error is swallowed,
                ' and WriteAllLines overwrites an existing file anyway.
                If File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            ' vbCrLf is listed first so a CRLF pair counts as one separator rather than leaving an
            ' empty line between CR and LF.
            Dim Xmls() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim list As New List(Of String)(Xmls)

            ' Walking backward lets RemoveAt drop a line without shifting the indexes still to be
            ' checked. Whole lines go, so other markup on a UDF line is lost too, while lines
            ' between a UDF opening and closing tag on separate lines are kept.
            For index As Int32 = list.Count - 1 To 0 Step -1
                If list.Item(index).Contains("<UDF:") Or list.Item(index).Contains("</UDF:") Then
                    list.RemoveAt(index)
                End If
            Next

            ' A failed write goes back to the caller, so its reload never reads an older file.
            File.WriteAllLines(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML", list)

        Catch ex As Exception
            ' Rethrown so the caller's reload from disk is skipped and its outer Catch reports the
            ' error.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Releases the COM wrapper and forces a garbage collection. Because obj is passed ByVal,
    ''' setting it to Nothing clears only this local copy, not the caller's variable.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same fetch, parse and paste as CostCategorySummary, with these differences. There
    ''' is no date check, and entity text for line breaks and quotes is stripped before parsing. No
    ''' activity log entry is written, and an empty result shows a message and adds no sheet. The
    ''' sheet name has no Mst_ prefix, and there is no AutoFilter, empty-sheet check or
    ''' FreezeHeaderRow call.
    ''' </summary>
    Public Sub CostCentre_CategorySummary()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try

            GlobalVariable1.STartProgressBar()

            Dim ResXml As String = Nothing

            GlobalVariable1.RequestXML = Nothing
            Try
                GlobalVariable1.RequestXML = "<ENVELOPE>" _
            & "<HEADER>" _
            & "<VERSION>1</VERSION>" _
            & "<TALLYREQUEST>Export</TALLYREQUEST>" _
            & "<TYPE>Data</TYPE>" _
            & "<ID>Cost Category Summary</ID>" _
            & "</HEADER>" _
            & "<BODY>" _
            & "<DESC>" _
            & "<STATICVARIABLES>" _
            & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
            & "<DSPShowOpening>Yes</DSPShowOpening>" _
            & "</STATICVARIABLES>" _
            & "<TDL>" _
            & "<TDLMESSAGE>" _
            & "<REPORT NAME=""Cost Category Summary"" ISMODIFY=""Yes"">" _
            & "</REPORT>" _
            & "</TDLMESSAGE>" _
            & "</TDL>" _
            & "</DESC>" _
            & "</BODY>" _
            & "</ENVELOPE>"

                ResXml = Nothing
                ResXml = GlobalVariable1.Response_TallyRequest()
                Try
                    ResXml = ResXml.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' A blank or missing reply ends the run without a message, as in CostCategorySummary.
            If ResXml = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim replace As String = ResXml
                ' Removes the literal entity text for CR, LF, a CRLF pair and double quotes before
                ' parsing, so those characters vanish from values: a name written as A&quot;B
                ' comes out as AB. The CRLF pair is listed first so it is removed as one match.
                Dim specialCharRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replaced = specialCharRegex.Replace(replace, "")
                ResXml = replaced
            Catch ex As Exception

            End Try

            Try
                ResXml = ResXml.Replace(ChrW(5), " ")

            Catch ex As Exception

            End Try
            Dim filteredResponse As XmlDocument
            Try
                filteredResponse = New XmlDocument()
                filteredResponse.XmlResolver = Nothing

                Dim stringStream = New StringReader(ResXml)
                Try
                    filteredResponse.Load(stringStream)
                Catch ex As Exception
                    'Writing Response from Tally into XML File
                    GetNewXMLFile(ResXml)
                    ' Reload from the file GetNewXMLFile just wrote; a failure here falls to the
                    ' Catch below, which reports it and exits.
                    filteredResponse.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")

                End Try

                Dim receivedData As XmlNodeList
                receivedData = filteredResponse.DocumentElement.SelectNodes("/ENVELOPE")

                Dim ActualName As String = ""
                Dim AccName As String = ""


                For Each row As XmlNode In receivedData
                    Dim Count = 0
                    Dim receivedChildData = row.SelectNodes("DSPACCNAME")
                    For Each rowChilddata As XmlNode In receivedChildData
                        AccName = ""
                        Try
                            AccName = rowChilddata.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Dim Count2 = 0
                        Try
                            Dim receivedChildData2 = row.SelectNodes("DSPACCINFO")

                            For Each rowChilddata2 As XmlNode In receivedChildData2

                                ' Same positional pairing as in CostCategorySummary: only the info
                                ' whose index equals the current name's index produces a row.
                                If Count <> Count2 Then
                                    Count2 = Count2 + 1
                                    Continue For
                                End If


                                Dim Col10 As String = Nothing
                                Dim Col11 As String = Nothing
                                Dim Col12 As String = Nothing
                                Dim Col13 As String = Nothing


                                Try
                                    Col10 = rowChilddata2.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    Col11 = rowChilddata2.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    Col12 = rowChilddata2.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    Col13 = rowChilddata2.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception
                                End Try


                                ' Nothing between this loop and the lookup below changes GFName in
                                ' this method, so CostCategorySummary is the key used to name the
                                ' sheet.
                                GlobalVariable1.GFName = "CostCategorySummary"

                                Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AccName

                                    ' Negative opening amounts go unsigned into column 1 and
                                    ' others into column 2; closing amounts split the same way
                                    ' into columns 5 and 6.
                                    If Col10.Contains("-") Then
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Col10.Replace("-", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Col10

                                    End If
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Col11.Replace("-", "")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Col12.Replace("-", "")


                                    If Col13.Contains("-") Then
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Col13.Replace("-", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Col13

                                    End If
                                Catch ex As Exception
                                End Try


                                Count2 = Count2 + 1

                            Next


                        Catch ex As Exception
                        End Try


                        ' Keeps Count equal to the current name's position even when that name
                        ' produced no row.
                        Count = Count + 1
                    Next
                Next


            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            ' An empty result stops here before any sheet is added, unlike the Mst_ path, which
            ' still creates one.
            If DGV_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub

            End If


            ' The new sheet is inserted after the active one and becomes active, so the
            ' ActiveSheet calls below target it.
            Dim sheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim fName As String = GlobalVariable1.GFName
            Try
                Dim RptNAme As String = GlobalVariable1.ListOfSheetNames(fName)
                ' Named straight from the lookup with no Mst_ prefix; a failed lookup or rejected
                ' name leaves Excel's default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = RptNAme
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            For counter As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, counter + 1) = DGV_Display.Columns.Item(counter).HeaderText.ToString()

            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                ' Get the clipboard content as a string
                Dim clipboardContent As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                Clipboard.SetText(clipboardContent, TextDataFormat.UnicodeText)

                ' Pastes into rows 2 through RowCount + 1, below the header row written above.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' The split falls just below row 1 because row 2 is selected first.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Columns that autofit beyond a width of 80 are capped at 80 and wrapped.
            For columncounter As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, columncounter + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, columncounter + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, columncounter + 1).select

            Next

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Range(("B2:G2")).Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                ' Comma style on the amount columns B to G, matching the other report path.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"


            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Try
                ' Runs after the header row was centered, so row 1 is left-aligned at the end.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Catch ex As Exception

            End Try


            GlobalVariable1.EndProgressBar()

            Try

                ' Removes the temporary file left by a failed in-memory parse.
                If File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If


            Catch ex As Exception
            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            '-----------------CATCH-------------------

            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try

    End Sub
End Class
