' Fetches attendance data for a date range from an external server as XML, shows it in
' Dgv_Display, then copies it into a new Excel worksheet and formats that sheet. Work flows in one
' order through cmdOK_Click: build RequestXML, call Response_TallyRequest, clean the text, parse
' it, fill the grid, then paste into Excel. If the XML won't parse, GetNewXMLFile writes a version
' without UDF lines to a temporary file under pfFolderPath, and the parser reads that file
' instead. The temporary file is deleted again at the end of a successful run.
Imports System.Xml
Imports System.Text.RegularExpressions
Public Class Frm_AttendenceSheet
    ''' <summary>
    ''' Presets the two date pickers to a full April-to-March year; any error is swallowed, so the
    ''' pickers then keep their designer values.
    ''' </summary>
    Private Sub Frm_AttendenceSheet_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Dim EndFinancialYear As Integer
            Dim StartFinancialYear As Integer

            ' The end year rolls forward from month 7 on. In month 5 of year Y the end year is Y.
            ' In month 8 of year Y it is Y+1.
            If Date.Today.Month < 7 Then
                EndFinancialYear = Date.Today.Year
            Else
                EndFinancialYear = Date.Today.Year + 1
            End If
            StartFinancialYear = EndFinancialYear - 1


            ' Despite the variable names, these are the first and last days of that year. In month
            ' 5 of year Y the range runs from 1 April Y-1 to 31 March Y.
            Dim today As Date = New Date(StartFinancialYear, 4, 1)
            Dim firstDayMonth As Date = New Date(EndFinancialYear, 3, 31)


            Dtp_StartDate.Value = today
            Dtp_EndDate.Value = firstDayMonth
        Catch ex As Exception


        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Maps a two-digit month string such as "03" to "Mar". Any other input, including "3" without
    ''' the leading zero, falls through and comes back unchanged.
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
        ' Reached when no branch matched, so an unknown value comes back as given.
        Return Num
    End Function
    ''' <summary>
    ''' Fallback used by cmdOK_Click when the response text won't load as XML. It drops every line
    ''' that holds a UDF tag and writes the rest to the fixed temporary path that cmdOK_Click then
    ''' loads. All errors are swallowed here, so any failure shows up only when that load fails.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)


        Try

            'Delete Existing File
            Try
                ' The old file is removed first, so a stale copy from an earlier run is never read
                ' if the write below fails.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Dim arrLineToExclude As String()
            ' vbCrLf comes first in the separator list, so a CR-LF pair counts as one break rather
            ' than leaving an empty line between CR and LF.
            arrLineToExclude = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim lstToWrite As New List(Of String)(arrLineToExclude)

            ' Walking from the end keeps RemoveAt from shifting the indices that are still to be
            ' checked. A whole line is dropped, including any other markup that shares the line
            ' with the UDF tag.
            For i As Integer = lstToWrite.Count - 1 To 0 Step -1
                If lstToWrite(i).Contains("<UDF:") Or lstToWrite(i).Contains("</UDF:") Then
                    lstToWrite.RemoveAt(i)
                End If
            Next i

            ' WriteAllLines rejoins the kept lines with the platform newline.
            IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", lstToWrite)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Releases the COM reference that cmdOK_Click holds to the worksheet. The Finally block runs
    ''' whether or not the release throws.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try

            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing

        Catch ex As Exception


            obj = Nothing


        Finally
            ' Forces a collection so released COM wrappers are finalised promptly.
            GC.Collect()

        End Try
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' Both are turned back on at every exit.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim ErrorString As String


        Try
            ' Only the date parts are compared, so equal days with different times still pass. A
            ' start after the end stops the run before any request is sent.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Return
            End If
        Catch ex As Exception

        End Try


        Try

            ' From here on, every exit path calls EndProgressBar before returning.
            STartProgressBar()

            Dim AllListOfData As String

            ErrorString = Nothing
            ' RequestXML is cleared and then rebuilt before Response_TallyRequest is called, and
            ' that call takes no argument.
            RequestXML = Nothing


            Try

                ' Dates go in as day/month/year without zero padding, so 1 April of year Y is sent
                ' as "1/4/Y".
                RequestXML = "<ENVELOPE>" & _
                                "<HEADER>" & _
                                 "<VERSION>1</VERSION>" & _
                                 "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                 "<TYPE>Data</TYPE>" & _
                                 "<ID>Attendance Sheet</ID>" & _
                                  "</HEADER>" & _
                              "<BODY>" & _
                              "<DESC>" & _
                               "<STATICVARIABLES>" & _
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                               "</STATICVARIABLES>" & _
                               "<TDL>" & _
                              "<TDLMESSAGE>" & _
                                "<REPORT NAME=""Attendance Sheet"" ISMODIFY=""Yes"">" & _
                                "<ADD> SET: SVFROMDATE :" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</ADD>" & _
                                "<ADD> SET: SVTODATE :" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</ADD>" & _
                                "</REPORT>" & _
                              "</TDLMESSAGE>" & _
                            "</TDL>" & _
                           "</DESC>" & _
                          "</BODY>" & _
                         "</ENVELOPE>"

                AllListOfData = Nothing
                AllListOfData = Response_TallyRequest()
                Try
                    ' Removes every question mark from the response. If the response is Nothing,
                    ' the exception is swallowed and the Nothing check below handles it.
                    AllListOfData = (AllListOfData.Replace("?", ""))
                Catch ex As Exception

                End Try
            Catch ex As Exception

                ' Any failure while building the request or calling the server ends the run with
                ' this message.
                EndProgressBar()

                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Return
            End Try

            ' In VB a string compared to Nothing is also equal when it is empty, so an empty
            ' response ends the run here too, without any message.
            If AllListOfData = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

                Exit Sub
            End If


            Try
                Dim input As String
                input = AllListOfData
                ' Encoded CR/LF pairs, single CR or LF, and &quot; entities are stripped before
                ' parsing; e.g. "A&#13;&#10;B" becomes "AB". Quote characters inside values are
                ' lost.
                Dim pattern2 As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement2 As String = ""
                Dim regex2 As Regex = New Regex(pattern2, RegexOptions.Compiled)
                Dim result2 As String = regex2.Replace(input, replacement2)
                AllListOfData = result2

            Catch ex As Exception

            End Try

            ''CREATE XML FILE FROM STRING

            Try

                Dim Xml As New XmlDocument


                ''LOAD FIRST XML STRING IN XML DOCUMENT
                Try
                    ' The first attempt parses the cleaned string straight from memory. Only when
                    ' that throws is the UDF-stripped file written and loaded; if that second load
                    ' throws, the outer Catch reports it.
                    Xml.Load(New System.IO.StringReader(AllListOfData))
                Catch ex As Exception

                    ''REMOVE UDFs and then try to recreate xml and save in xml
                    GetNewXMLFile(AllListOfData)
                    ''AGAIn TRY AND LOAD FILE
                    Xml.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try
                ' The absolute path matches only the root element, so this loop runs at most once.
                Dim Environment As XmlNodeList = Xml.DocumentElement.SelectNodes("/ENVELOPE")

                For Each ENVELOPE As XmlNode In Environment

                    Dim NAMEFIELD As XmlNodeList
                    ' Only direct NAMEFIELD children of the root are read. Each one becomes one
                    ' grid row.
                    NAMEFIELD = ENVELOPE.SelectNodes("NAMEFIELD")


                    Dim txtName As String = Nothing
                    Dim ListOfName As New ArrayList
                    For Each SINGLECOMPANY As XmlNode In NAMEFIELD
                        Try
                            txtName = SINGLECOMPANY.InnerText
                            ListOfName.Add(txtName)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPATTDMONTHLIST1 As XmlNodeList
                    ' Values are later matched to names by position. The i-th DSPATTDCOLUMNVALUES
                    ' node goes into the same row as the i-th NAMEFIELD.
                    DSPATTDMONTHLIST1 = ENVELOPE.SelectNodes("DSPATTDVALUE/DSPATTDCOLUMNVALUES")


                    Dim txtDSPATTDMONTHLIST1 As String = Nothing
                    Dim ListOfDSPATTDMONTHLIST1 As New ArrayList

                    For Each SINGLEDSPATTDMONTHLIST1 As XmlNode In DSPATTDMONTHLIST1
                        Try
                            txtDSPATTDMONTHLIST1 = SINGLEDSPATTDMONTHLIST1.InnerText
                            ListOfDSPATTDMONTHLIST1.Add(txtDSPATTDMONTHLIST1)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPATTDMONTHLIST2 As XmlNodeList
                    DSPATTDMONTHLIST2 = ENVELOPE.SelectNodes("DSPATTDVALUE/DSPATTDCOLUMNVALUES")


                    Dim txtDSPATTDMONTHLIST2 As String = Nothing
                    Dim ListOfDSPATTDMONTHLIST2 As New ArrayList

                    For Each SINGLEDSPATTDMONTHLIST2 As XmlNode In DSPATTDMONTHLIST2
                        Try
                            txtDSPATTDMONTHLIST2 = SINGLEDSPATTDMONTHLIST2.InnerText
                            ListOfDSPATTDMONTHLIST2.Add(txtDSPATTDMONTHLIST2)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DSPATTDMONTHLIST3 As XmlNodeList
                    DSPATTDMONTHLIST3 = ENVELOPE.SelectNodes("DSPATTDVALUE/DSPATTDCOLUMNVALUES")


                    Dim txtDSPATTDMONTHLIST3 As String = Nothing
                    Dim ListOfDSPATTDMONTHLIST3 As New ArrayList

                    For Each SINGLEDSPATTDMONTHLIST3 As XmlNode In DSPATTDMONTHLIST3
                        Try
                            txtDSPATTDMONTHLIST3 = SINGLEDSPATTDMONTHLIST3.InnerText
                            ListOfDSPATTDMONTHLIST3.Add(txtDSPATTDMONTHLIST3)
                        Catch ex As Exception

                        End Try
                    Next

                    ' The row count follows NAMEFIELD alone. Rows are appended to whatever the
                    ' grid already holds.
                    For i As Integer = 0 To NAMEFIELD.Count - 1

                        Dgv_Display.Rows.Add()
                        ' Each cell has its own guard, so when a value list is shorter than the
                        ' name list, only that cell stays empty and the row is still kept.
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ListOfName(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ListOfDSPATTDMONTHLIST1(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ListOfDSPATTDMONTHLIST2(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ListOfDSPATTDMONTHLIST3(i)
                        Catch ex As Exception

                        End Try

                    Next
                Next
                ' GFName is the key passed to ListOfSheetNames below when the new sheet is named.
                GFName = "Attendence_Sheet"


            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Return
            End Try
            ' Reached when parsing succeeded but produced no rows. Excel is not touched in that
            ' case.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            ''SHIFT FROM GRID TO EXCEL

            Dim objWS As Object
            ' Passing only the second argument adds the new sheet after the current active sheet,
            ' and Excel makes the new sheet active. Every ActiveSheet call below then works on it.
            objWS = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim RepName1 As String = GFName

            Try

                ' If ListOfSheetNames or the rename fails, the sheet keeps the default name Excel
                ' gave it.
                Dim VarSheet = ListOfSheetNames(RepName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = VarSheet

            Catch ex As Exception

            End Try


            For i As Integer = 0 To Dgv_Display.Columns.Count - 1
                ' Grid column headers become row 1, column by column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            objWS = xlWorkSheet

            With objWS.Range("A1", misValue)
                .EntireRow.Font.Bold = True
            End With

            'Shifting Grid Data into the Excel Sheet 
            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            ' The grid's content goes into Excel through the clipboard in one paste, not cell by
            ' cell, because headers are excluded and everything is selected first.
            Dgv_Display.SelectAll()

            ' Puts the grid text on the system clipboard as Unicode text. The Clear call after the
            ' paste wipes whatever the user had on the clipboard before.
            Dim clipText As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(clipText, TextDataFormat.UnicodeText)

            With objWS
                ' The paste starts at row 2 because row 1 holds the headers, so the last row is
                ' RowCount + 1. Ten grid rows fill rows 2 to 11.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                .Paste()
            End With

            'REMOVE COPIED DATA FROM CLIPBOARD
            Clipboard.Clear()
            objWS = Nothing
            ' Only the local reference is released here. The formatting below reaches the sheet
            ' again through ActiveSheet.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 first makes the freeze fall below the header row, so row 1 stays
            ' visible when scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
            ' long values grow taller instead of wider.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            'In Range A2:B2 Change Horizontal Alignment to Left
            'In Range C2:E2 Change Horizontal Alignment to Right
            Try
                ' Each delete shifts the columns to its right one place left. The second E:E
                ' delete removes what was column F, and the later F:F delete removes what was
                ' column H.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
            Catch ex As Exception

            End Try
            Try
                ' Widening each selection to whole columns sets alignment for the full columns A:B
                ' and C:E. The header row is set back to centred just after.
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


            EndProgressBar()

            Try

                ' Removes the temporary file that GetNewXMLFile may have written, so it never
                ' outlives a successful run.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' The form is closed before the two Excel settings are restored; both assignments
            ' still run because they don't depend on the form.
            Me.Close()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            ' Any error in the grid-to-Excel part lands here. Excel settings are restored before
            ' the message is shown, and a partly formatted sheet may remain in the workbook.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()

        End Try

    End Sub
End Class
