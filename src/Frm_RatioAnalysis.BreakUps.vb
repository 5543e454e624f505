' Builds a period-by-period ratio analysis worksheet in the active Excel workbook from an XML
' export. BreakUps turns the start year and the chosen breakup into an export request, with one
' date range per period, and stores it in gReSecFld. It then fetches the response through
' Response_TallyRequest, strips entity references and control characters, and loads the result as
' XML. The flat run of RATIONAME and RATIOVALUE children is split into names and formatted values,
' and the number of values per name picks the sheet layout. Values are written in rows under
' period-end column headers. Excel alerts and screen updating are turned off only after the
' response is parsed, and they are restored on both the normal and the error path.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO
Imports Microsoft.Office.Interop


Partial Public Class Frm_RatioAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects Txt_StartYear to hold a numeric year and Cbo_Breakup to have one of three labels
    ''' selected. Any failure before the XML load is swallowed, and the method returns with nothing
    ''' written; later failures reach the outer Catch and are shown in a message box.
    ''' </summary>
    Private Sub BreakUps()
        Try
            ' Each way out below ends this progress bar: the early return after an empty response,
            ' the normal finish and the outer Catch.
            STartProgressBar()
            Dim GstrResult As String = Nothing
            ' Reset here so that a selection matching none of the three labels leaves RequestXML
            ' as Nothing instead of the request built on an earlier run.
            RequestXML = Nothing

            Try
                Dim StartYear As String = Nothing
                Dim EndYear As String = Nothing
                StartYear = Txt_StartYear.Text
                ' The year text is added to 1 as a number, so a start year Y gives Y+1 as text.
                ' Text that is not numeric throws here; the inner Catch swallows it, and the
                ' method returns at the empty-result check.
                EndYear = StartYear + 1

                ' Labels must match exactly, case included. A combo box with nothing selected
                ' throws on SelectedItem and lands in the same silent inner Catch.
                If Cbo_Breakup.SelectedItem.ToString() = "Half Yearly" Then

                    ' Two ranges for an April-to-March year, with Y as the start year: 1-Apr-Y to
                    ' 30-Sep-Y, then 1-Oct-Y to 31-Mar-(Y+1).
                    RequestXML = "<ENVELOPE>" & _
 "<HEADER>" & _
   "<VERSION>1</VERSION>" & _
  "<TALLYREQUEST>Export</TALLYREQUEST>" & _
   "<TYPE>Data</TYPE>" & _
   "<ID>Ratio Analysis</ID>" & _
 "</HEADER>" & _
 "<BODY>" & _
  "<DESC>" & _
  "<STATICVARIABLES>" & _
 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
 "</STATICVARIABLES>" & _
 "<REPEATVARIABLES>" & _
 "<REPEATSET><SVFROMDATE>1-Apr-" & StartYear & "</SVFROMDATE><SVTODATE>30-Sep-" & StartYear & "</SVTODATE></REPEATSET>" & _
 "<REPEATSET><SVFROMDATE>1-Oct-" & StartYear & "</SVFROMDATE><SVTODATE>31-Mar-" & EndYear & "</SVTODATE></REPEATSET>" & _
 "</REPEATVARIABLES>" & _
    "<TDL>" & _
     "<TDLMESSAGE>" & _
      "<REPORT NAME=""Ratio Analysis"" ISMODIFY=""Yes"">" & _
      "</REPORT>" & _
     "</TDLMESSAGE>" & _
    "</TDL>" & _
      "</DESC>" & _
 "</BODY>" & _
"</ENVELOPE>"
                ElseIf Cbo_Breakup.SelectedItem.ToString() = "Quarterly" Then

                    ' Four quarter ranges. The first three lie in year Y and end on 30-Jun, 30-Sep
                    ' and 31-Dec; the last runs from 1-Jan to 31-Mar of Y+1.
                    RequestXML = "<ENVELOPE>" & _
 "<HEADER>" & _
   "<VERSION>1</VERSION>" & _
  "<TALLYREQUEST>Export</TALLYREQUEST>" & _
   "<TYPE>Data</TYPE>" & _
   "<ID>Ratio Analysis</ID>" & _
 "</HEADER>" & _
 "<BODY>" & _
  "<DESC>" & _
  "<STATICVARIABLES>" & _
 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
 "</STATICVARIABLES>" & _
 "<REPEATVARIABLES>" & _
 "<REPEATSET><SVFROMDATE>1-Apr-" & StartYear & "</SVFROMDATE><SVTODATE>30-Jun-" & StartYear & "</SVTODATE></REPEATSET>" & _
 "<REPEATSET><SVFROMDATE>1-Jul-" & StartYear & "</SVFROMDATE><SVTODATE>30-Sep-" & StartYear & "</SVTODATE></REPEATSET>" & _
 "<REPEATSET><SVFROMDATE>1-Oct-" & StartYear & "</SVFROMDATE><SVTODATE>31-Dec-" & StartYear & "</SVTODATE></REPEATSET>" & _
 "<REPEATSET><SVFROMDATE>1-Jan-" & EndYear & "</SVFROMDATE><SVTODATE>31-Mar-" & EndYear & "</SVTODATE></REPEATSET>" & _
 "</REPEATVARIABLES>" & _
    "<TDL>" & _
     "<TDLMESSAGE>" & _
      "<REPORT NAME=""Ratio Analysis"" ISMODIFY=""Yes"">" & _
      "</REPORT>" & _
     "</TDLMESSAGE>" & _
    "</TDL>" & _
      "</DESC>" & _
 "</BODY>" & _
"</ENVELOPE>"
                ElseIf Cbo_Breakup.SelectedItem.ToString() = "Monthly" Then

                    ' Twelve month ranges from April of Y to March of Y+1. The February end day
                    ' comes from Date.DaysInMonth on the end year, so it is 29 in a leap year and
                    ' 28 otherwise.
                    RequestXML = "<ENVELOPE>" & _
"<HEADER>" & _
  "<VERSION>1</VERSION>" & _
 "<TALLYREQUEST>Export</TALLYREQUEST>" & _
  "<TYPE>Data</TYPE>" & _
  "<ID>Ratio Analysis</ID>" & _
"</HEADER>" & _
"<BODY>" & _
 "<DESC>" & _
 "<STATICVARIABLES>" & _
"<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
"</STATICVARIABLES>" & _
"<REPEATVARIABLES>" & _
  "<REPEATSET><SVFROMDATE>1-APR-" & StartYear & "</SVFROMDATE><SVTODATE>30-APR-" & StartYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-MAY-" & StartYear & "</SVFROMDATE><SVTODATE>31-MAY-" & StartYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-JUN-" & StartYear & "</SVFROMDATE><SVTODATE>30-JUN-" & StartYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-JUL-" & StartYear & "</SVFROMDATE><SVTODATE>31-JUL-" & StartYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-AUG-" & StartYear & "</SVFROMDATE><SVTODATE>31-AUG-" & StartYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-SEP-" & StartYear & "</SVFROMDATE><SVTODATE>30-Sep-" & StartYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-OCT-" & StartYear & "</SVFROMDATE><SVTODATE>31-OCT-" & StartYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-NOV-" & StartYear & "</SVFROMDATE><SVTODATE>30-NOV-" & StartYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-DEC-" & StartYear & "</SVFROMDATE><SVTODATE>31-DEC-" & StartYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-JAN-" & EndYear & "</SVFROMDATE><SVTODATE>31-JAN-" & EndYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-FEB-" & EndYear & "</SVFROMDATE><SVTODATE>" & Date.DaysInMonth(CInt(EndYear), 2) & "-FEB-" & EndYear & "</SVTODATE></REPEATSET>" & _
  "<REPEATSET><SVFROMDATE>1-MAR-" & EndYear & "</SVFROMDATE><SVTODATE>31-MAR-" & EndYear & "</SVTODATE></REPEATSET>" & _
"</REPEATVARIABLES>" & _
   "<TDL>" & _
    "<TDLMESSAGE>" & _
     "<REPORT NAME=""Ratio Analysis"" ISMODIFY=""Yes"">" & _
     "</REPORT>" & _
    "</TDLMESSAGE>" & _
   "</TDL>" & _
     "</DESC>" & _
"</BODY>" & _
"</ENVELOPE>"

                End If
                Try
                    ' Response_TallyRequest takes no argument, so the request is not handed to it
                    ' directly; it is copied into this form-level field first.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                ' The request is made twice, and only the second response is kept. Removing the
                ' first call changes how many requests go out.
                GstrResult = Nothing
                GstrResult = Response_TallyRequest()
                GstrResult = Nothing
                GstrResult = Response_TallyRequest()
                Try
                    ' Removes every question mark from the response. When the response is Nothing,
                    ' the swallowed exception leaves GstrResult as Nothing.
                    GstrResult = GstrResult.Replace("?", "")
                Catch ex As Exception
                End Try
                Try

                    ' HttpReplace runs here and again after this block, so it is still called when
                    ' a step above threw. Its errors are ignored both times.
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception

            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' For a String, comparing with Nothing is true for both Nothing and an empty string,
            ' so either ends the run here. Excel settings have not been changed yet, so only the
            ' progress bar needs ending.
            If GstrResult = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim strxml As String
                strxml = GstrResult
                ' Removes the encoded CR+LF pair, a lone LF, a lone CR, and the &quot; entity. The
                ' pair comes first in the alternation, so it is removed as one match.
                Dim regex1 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim Value1 As String = regex1.Replace(strxml, "")
                GstrResult = Value1
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is not allowed in XML 1.0 and would make Load fail, so it becomes a
                ' space.
                GstrResult = GstrResult.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Dim doc As XmlDocument
            doc = New XmlDocument()

            ' If parsing the string fails, GetNewXMLFile is given the response and a fixed file
            ' under pfFolderPath is loaded instead. If that load also fails, the outer Catch
            ' reports the error.
            Try
                doc.Load(New StringReader(GstrResult))
            Catch ex As Exception

                GetNewXMLFile(GstrResult)
                doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End Try

            Dim root As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim RatioName As New List(Of String)
            Dim RatioValue As New List(Of String)
            Dim HeaderName As New List(Of String)
            Dim FinalArr As New List(Of String)
            Dim Actual_Breakup As String = Nothing

            RatioName.Clear()
            RatioValue.Clear()
            ' Only direct children of the root are read, in document order. Children with other
            ' names are skipped. HeaderName records the tag sequence, which the loop below uses to
            ' count values per name.
            For Each ItemNode As XmlNode In doc.DocumentElement.ChildNodes

                Select Case ItemNode.Name
                    Case Is = "RATIONAME"
                        HeaderName.Add("RATIONAME")
                        RatioName.Add(ItemNode.InnerText)
                    ' Each branch below adds exactly one entry to RatioValue for each RATIOVALUE
                    ' element. This keeps the value list in step with HeaderName and with the row
                    ' and column layout.
                    Case Is = "RATIOVALUE"
                        HeaderName.Add("RATIOVALUE")
                        ' With the Dr/Cr option on, the text is passed through
                        ' REMOVENUMERIC_Retain, and the sign is set from the radio buttons.
                        If Chk_DrCr_Opt_Symbol.Checked = True Then
                            Dim StrValue As String = ItemNode.InnerText

                            ' Dr is tested before Cr, so text containing both takes the Dr path.
                            ' The minus sign is added only when the radio button for that side is
                            ' checked; the other button leaves the value unsigned. Contains is
                            ' case-sensitive, so "DR" does not match.
                            If StrValue.Contains("Dr") Then
                                StrValue = REMOVENUMERIC_Retain(StrValue)
                                If Rb_minusdebit.Checked = True Then
                                    StrValue = "-" & StrValue
                                ElseIf Rb_minuscredit.Checked = True Then
                                    StrValue = StrValue
                                End If
                            ElseIf StrValue.Contains("Cr") Then
                                StrValue = REMOVENUMERIC_Retain(StrValue)
                                If Rb_minuscredit.Checked = True Then
                                    StrValue = "-" & StrValue
                                ElseIf Rb_minusdebit.Checked = True Then
                                    StrValue = StrValue
                                End If
                            ElseIf StrValue = Nothing Then
                                StrValue = ""
                            Else
                                StrValue = REMOVENUMERIC_Retain(StrValue)
                            End If

                            ' A ratio shaped "x:y" keeps only the part before the colon, written
                            ' with two decimals, drops its dot and one leading zero, and gets a
                            ' percent sign. For example, "0.45:1" becomes "045", then "45%",
                            ' "0.5:1" becomes "50%" and "1.25:1" becomes "125%". The
                            ' first character is compared with 0 as a number, so it must be a
                            ' digit; otherwise the exception ends the whole run through the outer
                            ' Catch.
                            If StrValue.Contains(":") Then
                                Dim bb() As String
                                bb = StrValue.Split(":")

                                Dim A As String
                                Dim C As String


                                A = bb(0).ToString()
                                A = A.Replace(A.Trim, Val(A).ToString("0.00", Globalization.CultureInfo.InvariantCulture)).Replace(".", "")
                                C = A.Substring(0, 1)
                                If C = 0 Then
                                    A = A.Remove(0, 1)
                                End If

                                RatioValue.Add(A & "%")

                            Else

                                RatioValue.Add(StrValue)
                            End If


                        Else
                            ' Without the Dr/Cr option, the raw inner text is used, and only the
                            ' colon ratio conversion applies.
                            Dim StrValue1 As String = ItemNode.InnerText

                            ' Same conversion as the branch above. For example, "2.5:1" gives
                            ' "2.50", then "250"; the first character is not 0, so the result is
                            ' "250%". The part after the colon is ignored.
                            If StrValue1.Contains(":") Then
                                Dim bb() As String
                                bb = StrValue1.Split(":")

                                Dim A1 As String
                                Dim C1 As String


                                A1 = bb(0).ToString()
                                A1 = A1.Replace(A1.Trim, Val(A1).ToString("0.00", Globalization.CultureInfo.InvariantCulture)).Replace(".", "")
                                C1 = A1.Substring(0, 1)


                                If C1 = 0 Then
                                    A1 = A1.Remove(0, 1)
                                End If


                                RatioValue.Add(A1 & "%")

                            Else

                                RatioValue.Add(ItemNode.InnerText)
                            End If

                        End If

                End Select


            Next

            ' Counts how many RATIOVALUE tags follow the first name before the next RATIONAME,
            ' which assumes HeaderName(0) is a name. For example, NAME, VALUE, VALUE, NAME gives a
            ' count of 2. With fewer than two tags the loop does not run, and the count is 0.
            For i = 1 To HeaderName.Count - 1
                If HeaderName(i) = "RATIONAME" Then
                    Exit For
                Else
                    FinalArr.Add("RATIOVALUE")

                End If

            Next

            ' The layout is chosen from the response's shape, not from the combo box. Any count
            ' other than 2, 4 or 12 leaves Actual_Breakup as Nothing, and none of the
            ' column-writing branches below run.
            If FinalArr.Count = 2 Then
                Actual_Breakup = "RA_HalfYearly"
            ElseIf FinalArr.Count = 4 Then
                Actual_Breakup = "RA_Quarterly"
            ElseIf FinalArr.Count = 12 Then
                Actual_Breakup = "RA_Monthly"
            End If

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Adds a sheet after the currently active one. Excel makes the new sheet active, so
            ' later ActiveSheet calls refer to it.
            Dim oWSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                ' Sheet names must be unique within a workbook. If the name already exists, this
                ' rename throws, and the Catch retries with a suffix.
                Globals.ThisAddIn.Application.ActiveSheet.Name = Actual_Breakup
            Catch ex As Exception
                ' Appends the current clock second, 0 to 59; for example, a run at second 37 gives
                ' "RA_Quarterly_37". Later writes look the sheet up by this name, so it must match
                ' the name actually set.
                Actual_Breakup = Actual_Breakup & "_" & Now.Second

                Globals.ThisAddIn.Application.ActiveSheet.Name = Actual_Breakup

            End Try
            ' Names go down column A from row 2. The A1 heading is written only on the first pass,
            ' so with no names A1 stays empty.
            For A = 0 To RatioName.Count - 1
                If A = 0 Then
                    Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 1).Value = "Principal Ratios/Group"
                End If

                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(A + 2, 1).Value = RatioName(A).ToString()
            Next
            Dim Z As Integer
            Z = 1
            If FinalArr.Count = 2 Then

                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 2).Value = "DrCr_30Sep"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 3).Value = "DrCr_31Mar"


                ' Chunk T is written to row T+2 from column B, next to RatioName(T). Names and
                ' values line up only if the values arrive grouped per ratio, in the same order as
                ' the names.
                Dim SplitRatioValueList As List(Of List(Of String)) = SplitIntoChunks(RatioValue, 2)
                For T As Integer = 0 To SplitRatioValueList.Count - 1


                    For G As Integer = 0 To SplitRatioValueList(T).Count - 1
                        If T = 0 Then
                        End If

                        Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(T + 2, G + 2).Value = SplitRatioValueList(T)(G).ToString()

                    Next

                Next
                ' The selection works because the new sheet is still active. Whole columns B to C
                ' are right-aligned to match the two periods.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B:C").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            ElseIf FinalArr.Count = 4 Then
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 2).Value = "DrCr_30Jun"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 3).Value = "DrCr_30Sep"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 4).Value = "DrCr_31Dec"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 5).Value = "DrCr_31Mar"

                ' Same row-per-chunk layout as the half-yearly branch, with four period columns, B
                ' to E.
                Dim SplitRatioValueList As List(Of List(Of String)) = SplitIntoChunks(RatioValue, 4)
                For T As Integer = 0 To SplitRatioValueList.Count - 1


                    For G As Integer = 0 To SplitRatioValueList(T).Count - 1
                        If T = 0 Then
                        End If

                        Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(T + 2, G + 2).Value = SplitRatioValueList(T)(G).ToString()

                    Next

                Next

                Globals.ThisAddIn.Application.ActiveSheet.Range("B:E").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            ElseIf FinalArr.Count = 12 Then
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 2).Value = "DrCr_30Apr"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 3).Value = "DrCr_31May"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 4).Value = "DrCr_30Jun"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 5).Value = "DrCr_31Jul"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 6).Value = "DrCr_31Aug"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 7).Value = "DrCr_30Sep"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 8).Value = "DrCr_31Oct"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 9).Value = "DrCr_30Nov"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 10).Value = "DrCr_31Dec"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 11).Value = "DrCr_31Jan"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 12).Value = "DrCr_28Feb"
                Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(1, 13).Value = "DrCr_31Mar"
                ' Same row-per-chunk layout with twelve period columns, B to M.
                Dim SplitRatioValueList As List(Of List(Of String)) = SplitIntoChunks(RatioValue, 12)
                For T As Integer = 0 To SplitRatioValueList.Count - 1


                    For G As Integer = 0 To SplitRatioValueList(T).Count - 1
                        If T = 0 Then
                        End If

                        Globals.ThisAddIn.Application.Worksheets(Actual_Breakup).Cells(T + 2, G + 2).Value = SplitRatioValueList(T)(G).ToString()

                    Next

                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("B:M").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            End If

            Globals.ThisAddIn.Application.ActiveSheet.Select()
            Try
                ' Tab colour and header-row alignment are cosmetic, so their failures are ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' Autofit runs after all text is written, so the widths fit the final contents.
            Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit
            Try
                If Actual_Breakup = "RA_HalfYearly" Then
                    Try
                        If Chk_DrCr_Opt_Symbol.Checked = True Then
                            ' The built-in Comma style covers rows 2 to 13 only, that is, twelve
                            ' ratio rows, whatever number of names was written. Selecting A2
                            ' afterwards clears the range selection.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C13").Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf Actual_Breakup = "RA_Quarterly" Then
                    Try
                        If Chk_DrCr_Opt_Symbol.Checked = True Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E13").Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf Actual_Breakup = "RA_Monthly" Then
                    Try
                        If Chk_DrCr_Opt_Symbol.Checked = True Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:M13").Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        End If
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception

            End Try
            FreezeHeaderRow()


            ' AutoFilter on A1 applies to the contiguous block around it, which is the header row
            ' and the rows written above. A failure here is ignored.
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            EndProgressBar()
            ' The form closes before the Excel settings are restored. The lines after Close still
            ' run.
            Me.Close()

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' Restores the alerts and screen updating that may have been turned off above, so a
            ' failure does not leave Excel with updates off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
