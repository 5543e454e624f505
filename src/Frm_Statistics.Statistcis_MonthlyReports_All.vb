' Fetches Tally's Statistics report one month at a time into a month-wise DataGridView, then
' copies that grid into a new Excel worksheet. Statistcis_MonthlyReports_All builds an XML export
' request for the Month_StartDate to Month_EndDate window, cleans the response text until
' XmlDocument can parse it, and pairs each statistic name with its value by position. It relies on
' state shared across calls: MonthName picks the grid column, MonthlyCount_All decides whether
' rows are created or reused, and row order must match for every month.
' StatisticsMonthly_AllExcelSheet reads only the grid and writes whatever it holds when called.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Frm_Statistics
    Inherits System.Windows.Forms.Form

    ' ---------Month Wise -----------------

    '' ----- //Monthly Reports All///-----
    Public Sub Statistcis_MonthlyReports_All()
        Try
            ' MonthCount counts matched name/value pairs in this response and so gives the 1-based
            ' grid row each pair lands in; it restarts at zero on each call, so every month writes
            ' into the same rows by position.
            Dim MonthCount As Integer = 0
            STartProgressBar()
            Dim tallyresponse, modified As String
            tallyresponse = Nothing
            RequestXML = Nothing
            Try

                ' The request asks Tally for its Statistics report as XML, limited by SVFROMDATE
                ' and SVTODATE to the current month window; it is stored in the RequestXML field
                ' before Response_TallyRequest is called.
                RequestXML = "<ENVELOPE>" &
                 "<HEADER>" &
                 "<VERSION>1</VERSION>" &
                 "<TALLYREQUEST>Export</TALLYREQUEST>" &
                 "<TYPE>Data</TYPE>" &
                 "<ID>Statistics</ID>" &
                 "</HEADER>" &
                 "<BODY>" &
                 "<DESC>" &
                 "<STATICVARIABLES>" &
                 "<SVEXPORTFORMAT>" & "$$SysName:XML" & "</SVEXPORTFORMAT>" &
                 "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Month_StartDate & "</SVFROMDATE>" &
                 "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Month_EndDate & "</SVTODATE>" &
                 "</STATICVARIABLES>" &
                 "<TDL>" &
                 "<TDLMESSAGE>" &
                 "<REPORT NAME=" & Chr(34) & "Statistics" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                 "</REPORT>" &
                 "</TDLMESSAGE>" &
                 "</TDL>" &
                 "</DESC>" &
                 "</BODY>" &
             "</ENVELOPE>"

                tallyresponse = Nothing
                tallyresponse = Response_TallyRequest()
                Try
                    ' The empty catch keeps a Nothing response from aborting here, so it reaches
                    ' the Nothing check further down.
                    tallyresponse = tallyresponse.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any failure while requesting the data ends the whole pass: the progress bar
                ' stops, screen updating is restored and the message is shown as a connection
                ' error.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Try
                Dim modifyxmlstring As String = tallyresponse

                ' Tally returns STATNAME and STATVALUE as flat siblings under ENVELOPE; wrapping
                ' each STATNAME in a STAT element gives one STAT node per statistic, so names can
                ' be selected and counted in order below. Opening and closing tags are patched in
                ' two separate passes.
                Dim statRegex = New Regex("<STATNAME>", RegexOptions.Compiled)
                modified = statRegex.Replace(modifyxmlstring, "<STAT><STATNAME>")
                tallyresponse = modified
            Catch ex As Exception
            End Try
            Try
                Dim modifyxmlstring As String = tallyresponse
                Dim statRegex = New Regex("</STATNAME>", RegexOptions.Compiled)
                modified = statRegex.Replace(modifyxmlstring, "</STATNAME></STAT>")
                tallyresponse = modified
            Catch ex As Exception
            End Try
            ' In VB a string compared with = Nothing is also true for an empty string, so both a
            ' missing and an empty response end the pass quietly, with no message.
            If tallyresponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim modifyxmlstring As String = tallyresponse
                ' Encoded line breaks and &quot; entities are removed outright rather than
                ' replaced, and Chr(5) characters become spaces next, so the text can be parsed as
                ' XML.
                Dim tabs = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                modified = tabs.Replace(modifyxmlstring, "")
                tallyresponse = modified
            Catch ex As Exception
            End Try
            Try
                tallyresponse = tallyresponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xmldoc As New XmlDocument()
                Try
                    ' If the cleaned string still fails to parse, GetNewXMLFile is handed the
                    ' response and the document is loaded instead from test_Db.XML under
                    ' pfFolderPath\WINCER\T_CAAT.
                    xmldoc.Load(New StringReader(tallyresponse))
                Catch ex As Exception
                    GetNewXMLFile(tallyresponse)
                    xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try

                Dim envelopeNodes As XmlNodeList
                envelopeNodes = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim statnamex As String = ""
                For Each xmlProperty As XmlNode In envelopeNodes
                    Dim rowIndex As Integer = 0
                    ' rowIndex is the position of the current STAT among its siblings, starting at
                    ' 0, and is advanced after each STAT whether or not a value was found.
                    Dim statnode As XmlNodeList = xmlProperty.SelectNodes("STAT")
                    For Each stat As XmlNode In statnode
                        Try
                            statnamex = stat.SelectSingleNode("STATNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim valcount As Integer = 0
                        Dim statval As XmlNodeList
                        Try
                            ' Values are matched to names by position: the loop skips STATVALUE
                            ' nodes until valcount equals rowIndex, so the third STAT (rowIndex 2)
                            ' skips values 0 and 1 and uses value 2; later values are skipped
                            ' because valcount has passed rowIndex. A STAT with no value at its
                            ' position adds no grid row.
                            statval = xmlProperty.SelectNodes("STATVALUE")
                            For Each correctstat As XmlNode In statval
                                If rowIndex <> valcount Then
                                    valcount = valcount + 1
                                    Continue For
                                End If
                                Dim inflowvar As String = Nothing
                                Try
                                    ' If the value has no STATDIRECT child, inflowvar stays
                                    ' Nothing and the cell is written empty.
                                    inflowvar = correctstat.SelectSingleNode("STATDIRECT").InnerText

                                Catch ex As Exception
                                End Try
                                Try
                                    MonthCount = MonthCount + 1
                                    ' Rows and names are only created while MonthlyCount_All is 0;
                                    ' on other passes row MonthCount-1 is reused, so each month's
                                    ' values go to the row at the same position, whatever name it
                                    ' holds.
                                    If MonthlyCount_All = 0 Then
                                        DGV_Display2MW.Rows.Add()
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(0).Value = statnamex
                                    End If
                                    ' Columns run in financial-year order, April in column 1
                                    ' through March in column 12, with column 0 holding the name;
                                    ' an unmatched MonthName writes nothing but still advances
                                    ' MonthCount.
                                    If MonthName = "AllVch_April" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(1).Value = inflowvar
                                    ElseIf MonthName = "AllVch_May" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(2).Value = inflowvar
                                    ElseIf MonthName = "AllVch_June" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(3).Value = inflowvar
                                    ElseIf MonthName = "AllVch_July" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(4).Value = inflowvar
                                    ElseIf MonthName = "AllVch_August" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(5).Value = inflowvar
                                    ElseIf MonthName = "AllVch_September" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(6).Value = inflowvar
                                    ElseIf MonthName = "AllVch_October" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(7).Value = inflowvar
                                    ElseIf MonthName = "AllVch_November" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(8).Value = inflowvar
                                    ElseIf MonthName = "AllVch_December" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(9).Value = inflowvar
                                    ElseIf MonthName = "AllVch_January" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(10).Value = inflowvar
                                    ElseIf MonthName = "AllVch_February" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(11).Value = inflowvar
                                    ElseIf MonthName = "AllVch_March" Then
                                        DGV_Display2MW.Rows(MonthCount - 1).Cells(12).Value = inflowvar
                                    End If
                                Catch ex As Exception
                                End Try
                                valcount = valcount + 1
                            Next
                        Catch ex As Exception
                        End Try
                        rowIndex = rowIndex + 1
                    Next

                Next
            Catch ex As Exception
                ' A parse or grid-filling failure is reported with the exception text; the outer
                ' catch below also restores DisplayAlerts.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the month-wise grid to a new sheet after the active one (MonthlyAll_FileName),
    ''' with a last column TotalNos summing the months, then removes the months no pass filled.
    ''' </summary>
    Private Sub StatisticsMonthly_AllExcelSheet()
        ' Worksheets.Add's second argument is After, so the new sheet is inserted right after the
        ' active one and becomes the active sheet that every following line writes to.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Name = "AllVchStatistics"
        Catch ex As Exception
            ' If the name is taken or rejected, the current second (0 to 59) is appended, as in
            ' AllVchStatistics_37; MonthlyAll_FileName records whichever name stuck.
            Globals.ThisAddIn.Application.ActiveSheet.Name = "AllVchStatistics" & "_" & DateAndTime.Now.Second
        End Try
        MonthlyAll_FileName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim ColCount As Integer = DGV_Display2MW.Columns.Count
        For c As Integer = 0 To ColCount - 1
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c + 1).Value = DGV_Display2MW.Columns(c).HeaderText
        Next
        ' TotalNos occupies the column just past the grid's last one, for example column 14 when
        ' the grid has 13 columns.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColCount + 1).Value = "TotalNos"
        For r As Integer = 0 To DGV_Display2MW.Rows.Count - 1
            ' The grid's placeholder new row is not exported; grid row r goes to sheet row r+2
            ' because Excel is 1-based and row 1 holds the headers.
            If DGV_Display2MW.Rows(r).IsNewRow Then Continue For
            Dim TotalNos As Double = 0
            For c As Integer = 0 To ColCount - 1
                Dim CellValue As Object = DGV_Display2MW.Rows(r).Cells(c).Value
                Globals.ThisAddIn.Application.ActiveSheet.Cells(r + 2, c + 1).Value = CellValue
                ' Column 0 holds the statistic name and is left out of the sum; month cells that
                ' IsNumeric rejects, such as empty ones, add nothing, so "12", "3" and an empty
                ' cell total 15.
                If c > 0 AndAlso IsNumeric(CellValue) Then TotalNos = TotalNos + CDbl(CellValue)
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Cells(r + 2, ColCount + 1).Value = TotalNos
        Next
        Globals.ThisAddIn.Application.ActiveSheet.Rows(1).Font.Bold = True
        ' Blank columns are removed only after the totals are written, and TotalNos was computed
        ' from the grid, not from the sheet.
        RemoveBlankColumns()
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
    End Sub
End Class
