' Asks Tally for its Overdue Payables report as XML, turns the bill fields of the reply into rows
' of the Dgv_Display grid, and copies that grid into a new Excel worksheet, which it then formats.
' Load only sets the date pickers to an April–March financial year. The two public procedures
' follow the same path: build RequestXML from gReintFld, call Response_TallyRequest, parse the
' reply, fill the grid, write the activity-log fields, add and name a sheet, paste, format, and
' replace the sheet body with "No Records Found" when nothing useful arrived. When the reply will
' not parse, GetNewXMLFile writes a cleaned copy to a fixed file under pfFolderPath, and the
' procedures then load that copy. The procedures share module-level state (RequestXML, gReSecFld,
' GFName, the active sheet) rather than passing values between calls.
#Region ".NET imports"
Imports System.Windows.Forms
Imports System.IO
Imports System.Object
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices
#End Region
Public Class Frm_Overdue_Payables

    ''' <summary>
    ''' Year text read only by the "Custom" request branches. It goes verbatim into SVFROMDATE and,
    ''' plus one, into SVTODATE, so it must hold a plain number for the addition to work.
    ''' </summary>
    Public FAStartYear As String = Nothing

    ''' <summary>
    ''' Sets the pickers to the financial year that contains today, running 1 April to 31 March. Any
    ''' failure is swallowed and the pickers keep their designer values.
    ''' </summary>
    Private Sub Frm_Overdue_Payables_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Dim EndYear As Integer

            ' January to June fall in a year that ends this March, so EndYear is the current year.
            ' For example, a day in May gives a range from 1 April last year to 31 March this
            ' year. From July on, EndYear moves to next year.
            If (DateTime.Today.Month < 7) Then
                EndYear = DateTime.Today.Year
            Else
                EndYear = DateTime.Today.Year + 1
            End If

            ' The start is always 1 April of the year before EndYear, so the range spans exactly
            ' one year with no gap.
            Dim _startDate As Date = New Date(EndYear - 1, 4, 1)

            Dim _endDate As New Date(EndYear, 3, 31)

            ' Both run procedures compare these pickers only to check that start is not after end.
            ' The request strings take their dates from FAStartYear, never from these values.
            Dtp_StartDate.Value = _startDate
            Dtp_EndDate.Value = _endDate

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maps a two-character month number such as "04" to its three-letter abbreviation. Only the
    ''' zero-padded forms match, so "4" or "13" fall through unchanged.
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
        ' Reached for any input not in "01" to "12", including Nothing, which is returned as
        ' given.
        Return Num
    End Function
    ''' <summary>
    ''' Writes a copy of the Tally reply with every line that holds a UDF open or close tag removed,
    ''' so that a reply the XML parser rejects can be loaded again from disk. Both run procedures
    ''' call it only after an in-memory parse has failed, and they then load the same fixed path.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)

        Try

            ' Separate invalid tags in XML response file

            Try
                ' Any earlier copy is removed first, so a stale file from a previous run is not
                ' picked up when the write below fails. Failure to delete is ignored.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try

            ' The separators are tried in array order, so a CR LF pair counts as one break instead
            ' of leaving an empty line between two lines.
            Dim line() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim list As List(Of String) = New List(Of String)(line)

            ' Walking backwards keeps the indexes of lines not yet checked valid after each
            ' RemoveAt. A forward loop would skip the line that slides into the removed slot.
            For i As Integer = list.Count - 1 To 0 Step -1

                ' A whole line is dropped when it holds either tag, together with any other markup
                ' on that same line. Or evaluates both Contains calls, which does not change the
                ' result.
                If list(i).Contains("<UDF:") Or list(i).Contains("</UDF:") Then
                    list.RemoveAt(i)
                End If
            Next
            ' This is the same fixed path that the fallback Load reads. If the write fails, the
            ' error goes on to the caller, which reports it.
            IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", list)

        Catch ex As Exception
            ' The exception is rethrown unchanged, so the caller's second Load never runs on a
            ' partly written file.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Releases the runtime-callable wrapper of a COM object such as an Excel worksheet, then
    ''' forces a collection so the wrapper can be freed.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so this clears only the local copy. The caller's variable still
            ' refers to the released wrapper.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether ReleaseComObject succeeded or threw, for example when obj is not a COM
            ' object.
            GC.Collect()
        End Try

    End Sub
    ''' <summary>
    ''' Builds the summary Overdue Payables request with opening bill amounts and fills seven grid
    ''' columns: date, reference, party, opening, closing, due and overdue. It then writes them to a
    ''' new sheet named from GFName.
    ''' </summary>
    Public Sub Overdue_Payables()

        ' Screen updates stay off for the whole run. The connection-error and outer handlers turn
        ' them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            ' Only the date parts are compared, so a time of day left on either picker has no
            ' effect.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try

            Dim SampleResponse As String = Nothing

            ' Cleared so that, when gReintFld is neither "Active" nor "Custom", no request from an
            ' earlier run is carried into gReSecFld.
            RequestXML = Nothing

            Try

                If gReintFld = "Active" Then
                    ' The "Active" request sets no date variables, so the period is left to Tally.
                    ' ShowOpBillAmt makes BILLOP values available for grid cell 3.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf gReintFld = "Custom" Then
                    Dim Year As String = Nothing
                    ' Late binding converts the text to a number before adding, so a FAStartYear
                    ' of N gives a period from 01-Apr-N to 31-Mar-(N+1).
                    Year = FAStartYear + 1
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & FAStartYear & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & Year & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If


                ' Kept so the request text can later be copied into ALgReSecFld for the activity
                ' log.
                gReSecFld = RequestXML
                SampleResponse = Nothing

                SampleResponse = Response_TallyRequest()

                Try
                    ' Every question mark is removed from the reply, including any inside field
                    ' values. When the reply is Nothing, Replace throws, the error is swallowed,
                    ' and the empty check below ends the run.
                    SampleResponse = SampleResponse.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' Errors from this call are swallowed, so they never reach the
                    ' connection-error handler below.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception

                ' Only the request stage reports as a connection error. Parse failures are
                ' reported further down under the report's own title.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic a string compared with Nothing also matches "", so an empty response
            ' exits here too.
            If SampleResponse = Nothing Then
                EndProgressBar()
                MessageBox.Show("Overdue Payables: No data was returned from Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try

                ' A new document per run, so nodes from an earlier reply can never mix with this
                ' one.
                Dim Xml As New XmlDocument

                ' The response is parsed in memory first; only when that fails is the UDF-stripped
                ' copy written to disk and loaded. If the second load also fails, the exception
                ' goes to the outer handler, which shows the message and leaves the procedure
                ' before any sheet is added.
                Try
                    Xml.Load(New StringReader(SampleResponse))

                Catch ex As Exception

                    GetNewXMLFile(SampleResponse)
                    Xml.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try

                ' The path is absolute, so only a root element named ENVELOPE matches and the loop
                ' runs at most once. Any other root leaves the grid empty, and the run takes the
                ' no-records branch.
                Dim nodes As XmlNodeList = Xml.DocumentElement.SelectNodes("/ENVELOPE")

                Dim BILLDATE As String = Nothing
                ' Each field goes into its own list in document order. Row n of the grid is built
                ' from item n of every list, so the lists must stay in step.
                Dim _BILLDATE As New ArrayList

                Dim BILLREF As String = Nothing
                Dim _BILLREF As New ArrayList

                Dim BILLPARTY As String = Nothing
                Dim _BILLPARTY As New ArrayList

                Dim BILLOP As String = Nothing
                Dim _BILLOP As New ArrayList

                Dim BILLCL As String = Nothing
                Dim _BILLCL As New ArrayList

                Dim BILLDUE As String = Nothing
                Dim _BILLDUE As New ArrayList

                Dim BILLOVERDUE As String = Nothing
                Dim _BILLOVERDUE As New ArrayList

                For Each node As XmlNode In nodes

                    ' BILLDATE and the two fields after it sit under BILLFIXED elements, while
                    ' BILLOP, BILLCL, BILLDUE and BILLOVERDUE are direct children of ENVELOPE.
                    Dim list_BILLFIXED_BILLDATE As XmlNodeList = node.SelectNodes("BILLFIXED/BILLDATE")

                    For Each Child_Childnode As XmlNode In list_BILLFIXED_BILLDATE
                        Try

                            BILLDATE = Child_Childnode.InnerText
                            _BILLDATE.Add(BILLDATE)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLFIXED_BILLREF As XmlNodeList = node.SelectNodes("BILLFIXED/BILLREF")

                    For Each Child_Childnode As XmlNode In list_BILLFIXED_BILLREF
                        Try

                            BILLREF = Child_Childnode.InnerText
                            _BILLREF.Add(BILLREF)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLFIXED_BILLPARTY As XmlNodeList = node.SelectNodes("BILLFIXED/BILLPARTY")

                    For Each Child_Childnode As XmlNode In list_BILLFIXED_BILLPARTY
                        Try

                            BILLPARTY = Child_Childnode.InnerText
                            _BILLPARTY.Add(BILLPARTY)

                        Catch ex As Exception

                        End Try
                    Next

                    ' Filled only when the reply carries BILLOP, which the ShowOpBillAmt setting
                    ' above asks for.
                    Dim list_BILLOP As XmlNodeList = node.SelectNodes("BILLOP")

                    For Each Child_Childnode As XmlNode In list_BILLOP
                        Try

                            BILLOP = Child_Childnode.InnerText
                            _BILLOP.Add(BILLOP)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLCL As XmlNodeList = node.SelectNodes("BILLCL")

                    For Each Child_Childnode As XmlNode In list_BILLCL
                        Try

                            BILLCL = Child_Childnode.InnerText
                            _BILLCL.Add(BILLCL)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLDUE As XmlNodeList = node.SelectNodes("BILLDUE")

                    For Each Child_Childnode As XmlNode In list_BILLDUE
                        Try

                            BILLDUE = Child_Childnode.InnerText
                            _BILLDUE.Add(BILLDUE)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLOVERDUE As XmlNodeList = node.SelectNodes("BILLOVERDUE")

                    For Each Child_Childnode As XmlNode In list_BILLOVERDUE
                        Try

                            BILLOVERDUE = Child_Childnode.InnerText
                            _BILLOVERDUE.Add(BILLOVERDUE)

                        Catch ex As Exception

                        End Try
                    Next

                    ' The number of BILLDATE elements sets the row count. For example, 3 dates and
                    ' 2 BILLREF values give 3 rows, and the third row's reference cell stays blank
                    ' because Item(2) throws and the error is swallowed.
                    For rcount As Integer = 0 To list_BILLFIXED_BILLDATE.Count - 1

                        Dgv_Display.Rows.Add()

                        Try
                            ' Cells 0 to 6 follow the grid column order: date, reference, party,
                            ' opening, closing, due, overdue. The sheet formatting below relies on
                            ' this order.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = _BILLDATE.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = _BILLREF.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = _BILLPARTY.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Opening amount. It fills only when the lists hold as many BILLOP
                            ' values as dates.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = _BILLOP.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = _BILLCL.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = _BILLDUE.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = _BILLOVERDUE.Item(rcount)
                        Catch ex As Exception

                        End Try
                    Next

                Next

            Catch ex As Exception

                ' Parse errors, including a failed reload from the cleaned file, end the run here
                ' before any sheet is added.
                EndProgressBar()

                MessageBox.Show("Overdue Payables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Exit Sub
            End Try

            ' GFName is both the key passed to ListOfSheetNames for the sheet's name and the name
            ' used later to delete an empty sheet. When gReintFld matches neither value, it keeps
            ' whatever an earlier run left.
            If gReintFld = "Active" Then
                GFName = "Overdue_Payables"
            ElseIf gReintFld = "Custom" Then
                GFName = "Overdue_Payables_Custom"
            End If

            Try

                ' A rerun jumps past all logging straight to the label at the end of this Try, so
                ' no second log entry is written.
                If TCAAT_Rerun_Status = "Yes" Then
                    GoTo ActivityLog_update
                End If

                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try

                ' The log fields are captured before the new sheet is added, so they describe the
                ' workbook and sheet that were active when the report was run.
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

                ' Each step above swallows its own error, so this call always runs with whatever
                ' values were gathered.
                TCAAT_AddTo_Table(1)
ActivityLog_update:
            Catch ex As Exception

            End Try


            ' With no rows, a sheet is still added, named, and given a bold "No Records Found" in
            ' A1, so every run leaves a visible result.
            If Dgv_Display.RowCount = 0 Then

                ' Adding no records found purpose

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim ActiveSheetName As String = GFName

                Try
                    ' When naming fails, the catch falls through to the shared formatting and
                    ' checks below instead of leaving here.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ActiveSheetName)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' On success the procedure ends here, skipping all later formatting and the
                    ' no-records checks.
                    Exit Sub
                Catch ex As Exception

                End Try

            Else

                Try
                    ' The new sheet goes right after the active sheet and becomes active, so every
                    ' later ActiveSheet call targets it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Catch ex As Exception
                    ' Fallback when the active sheet cannot be found by name; with no arguments
                    ' Excel inserts the sheet before the active one.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try

                Dim ActiveSheetName_1 As String = GFName

                Try
                    ' If this name cannot be set, the sheet keeps Excel's default name, and the
                    ' later delete by GFName will not find it.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ActiveSheetName_1)
                Catch ex As Exception

                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 gets the grid's header texts. Header text is then left out of the
                ' clipboard copy so it is not pasted twice.
                For i As Integer = 0 To Dgv_Display.Columns.Count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString

                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value

                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    ' The grid's Unicode text form separates cells with tabs and rows with line
                    ' breaks, which Excel splits back into cells on paste.
                    Dim Ws As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(Ws, TextDataFormat.UnicodeText)
                    ' The target starts at A2 below the headers and ends at row RowCount + 1. For
                    ' example, 10 grid rows fill sheet rows 2 to 11.
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()

                    ' The system clipboard is shared, so whatever the user had copied before the
                    ' run is gone after this.
                    Clipboard.Clear()
                End With
                ' Only this late-bound reference is released. The lines below fetch the active
                ' sheet again through Globals each time.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before freezing keeps header row 1 visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' After autofit, any column wider than 80 is capped at 80 and wrapped, so long
                ' party names grow taller instead of wider.
                For j = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
                Next

            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Column A (bill dates) is right-aligned, columns B and C (reference, party)
                ' left-aligned, and D to G (amounts and overdue values) right-aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight 'Right alignment of text
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' On a new sheet this turns the filter on for the header row; on a range that
                    ' already has a filter, Excel would turn it off instead.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try

                    ' A row 2 with no value in A to E counts as empty even when rows were pasted.
                    ' The whole sheet is then cleared and replaced with the no-records message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()

                        Globals.ThisAddIn.Application.Selection.ClearContents()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            ' Alerts are off so the sheet delete below runs without Excel's confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                ' An empty A1 compares equal to vbEmpty, which happens only when nothing, not even
                ' the message, was written.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    ' The sheet is looked up by GFName itself, not by the name ListOfSheetNames
                    ' returned.
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    EndProgressBar()

                    MessageBox.Show("Overdue Payables: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)

                    Globals.ThisAddIn.Application.ScreenUpdating = True

                End If

            Catch ex As Exception

            End Try

            Try

                ' Under late binding an empty A2 also compares equal to 0. Together with empty C2
                ' and D2, this counts as a row with no usable bill, and the sheet is cleared.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0 And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()

                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter 'Center alignment of text
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()
                ' D and E hold the opening and closing amounts in this layout.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()

        Catch ex As Exception
            ' Any error not handled by an inner block ends the run here, with screen updating
            ' restored.
            EndProgressBar()

            MessageBox.Show("Overdue Payables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub


    ''' <summary>
    ''' Same flow as Overdue_Payables, but the request omits ShowOpBillAmt and no BILLOP list is
    ''' built, so grid cell 3 stays empty. The sheet names use the Payables_Detailed keys, and only
    ''' column E gets Comma style.
    ''' </summary>
    Public Sub Overdue_Payables_Detailed()

        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try

            Dim SampleResponse As String = Nothing

            RequestXML = Nothing

            Try

                If gReintFld = "Active" Then

                    ' Without ShowOpBillAmt no BILLOP is read, and grid cell 3 (the opening
                    ' amount) stays empty.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf gReintFld = "Custom" Then
                    Dim Year As String = Nothing
                    Year = FAStartYear + 1
                    ' Same period rule as the summary: a FAStartYear of N gives 01-Apr-N to
                    ' 31-Mar-(N+1). The opening-amount setting is left out.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Overdue Payables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Payables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & FAStartYear & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & Year & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                gReSecFld = RequestXML
                SampleResponse = Nothing

                SampleResponse = Response_TallyRequest()

                Try
                    SampleResponse = SampleResponse.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception

                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            If SampleResponse = Nothing Then
                EndProgressBar()
                MessageBox.Show("Overdue Payables: No data was returned from Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try

                Dim Xml As New XmlDocument

                Try
                    Xml.Load(New StringReader(SampleResponse))

                Catch ex As Exception

                    GetNewXMLFile(SampleResponse)
                    Xml.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try

                ' As in the summary, only an ENVELOPE root yields rows.
                Dim nodes As XmlNodeList = Xml.DocumentElement.SelectNodes("/ENVELOPE")

                Dim BILLDATE As String = Nothing
                Dim _BILLDATE As New ArrayList

                Dim BILLREF As String = Nothing
                Dim _BILLREF As New ArrayList

                Dim BILLPARTY As String = Nothing
                Dim _BILLPARTY As New ArrayList

                Dim BILLCL As String = Nothing
                Dim _BILLCL As New ArrayList

                Dim BILLDUE As String = Nothing
                Dim _BILLDUE As New ArrayList

                Dim BILLOVERDUE As String = Nothing
                Dim _BILLOVERDUE As New ArrayList
                For Each node As XmlNode In nodes

                    Dim list_BILLFIXED_BILLDATE As XmlNodeList = node.SelectNodes("BILLFIXED/BILLDATE")

                    For Each Child_Childnode As XmlNode In list_BILLFIXED_BILLDATE
                        Try

                            BILLDATE = Child_Childnode.InnerText
                            _BILLDATE.Add(BILLDATE)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLFIXED_BILLREF As XmlNodeList = node.SelectNodes("BILLFIXED/BILLREF")

                    For Each Child_Childnode As XmlNode In list_BILLFIXED_BILLREF
                        Try

                            BILLREF = Child_Childnode.InnerText
                            _BILLREF.Add(BILLREF)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLFIXED_BILLPARTY As XmlNodeList = node.SelectNodes("BILLFIXED/BILLPARTY")


                    For Each Child_Childnode As XmlNode In list_BILLFIXED_BILLPARTY
                        Try

                            BILLPARTY = Child_Childnode.InnerText
                            _BILLPARTY.Add(BILLPARTY)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLCL As XmlNodeList = node.SelectNodes("BILLCL")


                    For Each Child_Childnode As XmlNode In list_BILLCL
                        Try

                            BILLCL = Child_Childnode.InnerText
                            _BILLCL.Add(BILLCL)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLDUE As XmlNodeList = node.SelectNodes("BILLDUE")


                    For Each Child_Childnode As XmlNode In list_BILLDUE
                        Try

                            BILLDUE = Child_Childnode.InnerText
                            _BILLDUE.Add(BILLDUE)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim list_BILLOVERDUE As XmlNodeList = node.SelectNodes("BILLOVERDUE")


                    For Each Child_Childnode As XmlNode In list_BILLOVERDUE
                        Try

                            BILLOVERDUE = Child_Childnode.InnerText
                            _BILLOVERDUE.Add(BILLOVERDUE)

                        Catch ex As Exception

                        End Try
                    Next

                    ' Cell 3 is skipped because this request returns no opening amounts. The
                    ' remaining cells keep the same positions as the summary so the shared column
                    ' formatting still fits.
                    For rcount As Integer = 0 To list_BILLFIXED_BILLDATE.Count - 1

                        Dgv_Display.Rows.Add()

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = _BILLDATE.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = _BILLREF.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = _BILLPARTY.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Closing amount in cell 4, the column later given Comma style.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = _BILLCL.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = _BILLDUE.Item(rcount)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = _BILLOVERDUE.Item(rcount)
                        Catch ex As Exception

                        End Try

                    Next

                Next

            Catch ex As Exception

                EndProgressBar()

                MessageBox.Show("Overdue Payables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                ' Unlike the summary's parse handler, this one turns screen updates back on before
                ' leaving.
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try

            If gReintFld = "Active" Then
                ' The key differs from the summary's, so both reports can be run into one
                ' workbook, each on its own named sheet.
                GFName = "Payables_Detailed"
            ElseIf gReintFld = "Custom" Then
                GFName = "Payables_Detailed_Custom"
            End If

            Try

                If TCAAT_Rerun_Status = "Yes" Then
                    GoTo ActivityLog_update
                End If

                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try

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

                TCAAT_AddTo_Table(1)
ActivityLog_update:
            Catch ex As Exception

            End Try

            ' With no rows a new sheet is added and named, and the steps below write the
            ' no-records message on it.
            If Dgv_Display.RowCount = 0 Then

                ' There is no Exit Sub here, unlike the summary. The empty-row-2 check further
                ' down clears this sheet and writes the message.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(GFName)
                Catch ex As Exception

                End Try

            Else

                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()

                End Try


                Dim ActiveSheetName As String = GFName

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ActiveSheetName)

                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                For i As Integer = 0 To Dgv_Display.Columns.Count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString

                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value

                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    Dim Ws As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(Ws, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()

                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                For j = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
                Next

            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight 'Right alignment of text
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try

                    ' In this procedure the check also serves the empty-grid branch, where A2 to
                    ' E2 are always blank.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()

                        Globals.ThisAddIn.Application.Selection.ClearContents()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    ' Deletes by GFName; alerts are already off, so there is no prompt.
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    EndProgressBar()
                    MessageBox.Show("Overdue Payables: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter 'Center alignment of text
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' Only E, which holds BILLCL in this layout, gets Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                ' Runs after the Comma style is applied, so a cleared sheet keeps column E's style
                ' but holds only the message.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0 And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()

                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Overdue Payables: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form without running either report.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

    End Sub
End Class
