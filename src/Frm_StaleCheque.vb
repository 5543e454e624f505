' Pulls the stale-cheque export from the server behind GlobalVariable1.Response_TallyRequest,
' shows it in the form's grid and copies it onto a new Excel worksheet. All four entry points
' follow the same pipeline: build or replay a request XML, fetch the response, scrub it and parse
' it into a DataSet, fill Dgv_Display row by row, then paste the grid into a newly added sheet and
' format it. StaleCheque sends a request with no period. StaleCheque1 adds an April-to-March
' period built from StaleStartYear. Both store the request in gReSecFld and write an activity-log
' entry unless a rerun is in progress. Rerun_StaleCheque and Rerun_StaleCheque1 resend whatever
' gReSecFld already holds, so they depend on it having been filled earlier.
Imports Microsoft.Office.Interop
Public Class Frm_StaleCheque

    ''' <summary>
    ''' Start year of the custom period, held as text. Only StaleCheque1 and Rerun_StaleCheque1 read
    ''' it, adding 1 to get the end year. Nothing in this class assigns it, so callers must set it
    ''' before either of those runs. VB converts the text numerically for that addition, so a value
    ''' that is not a number raises an error there.
    ''' </summary>
    Public StaleStartYear As String = Nothing

    ''' <summary>
    ''' Maps a two-digit month string to its three-letter English abbreviation, so "03" gives "Mar".
    ''' Matching is on exact text, so "3", " 03" or "13" fall through every branch and come back
    ''' unchanged through the final Return.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                getMonthName = "Jan"
                Exit Function
            ElseIf Num = "02" Then
                getMonthName = "Feb"
                Exit Function
            ElseIf Num = "03" Then
                getMonthName = "Mar"
                Exit Function
            ElseIf Num = "04" Then
                getMonthName = "Apr"
                Exit Function
            ElseIf Num = "05" Then
                getMonthName = "May"
                Exit Function
            ElseIf Num = "06" Then
                getMonthName = "Jun"
                Exit Function
            ElseIf Num = "07" Then
                getMonthName = "Jul"
                Exit Function
            ElseIf Num = "08" Then
                getMonthName = "Aug"
                Exit Function
            ElseIf Num = "09" Then
                getMonthName = "Sep"
                Exit Function
            ElseIf Num = "10" Then
                getMonthName = "Oct"
                Exit Function
            ElseIf Num = "11" Then
                getMonthName = "Nov"
                Exit Function
            ElseIf Num = "12" Then
                getMonthName = "Dec"
                Exit Function
            End If

        Catch ex As Exception

        End Try
        Return Num
    End Function

    ''' <summary>
    ''' Fallback for a response that XmlDocument could not parse. It writes the text to test_Db.XML
    ''' under pfFolderPath, with every line holding a "&lt;UDF:" or "&lt;/UDF:" tag removed, and the
    ''' caller then loads from that same path. Every failure here is swallowed, so the caller only
    ''' finds out when its own load of the file fails.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            ' Any old copy is deleted first. If that delete fails, the error is ignored and
            ' WriteAllLines below still overwrites the file.
            Try
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' CR-LF is listed first so each Windows line break counts as one split, rather than
            ' leaving an empty line between the CR and the LF.
            Dim temps() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim temps2 As New List(Of String)(temps)
            ' Walking from the last index down keeps RemoveAt from shifting lines not yet visited.
            ' Removal is by whole line, so any other markup sharing a line with a UDF tag goes
            ' too. An opening tag and its closing tag on separate lines are both dropped, while
            ' the lines between them stay.
            For i = temps2.Count - 1 To 0 Step -1
                If temps2.Item(i).Contains("<UDF:") Or temps2.Item(i).Contains("</UDF:") Then
                    temps2.RemoveAt(i)
                End If
            Next
            ' The kept lines are joined again with the system line break, so the file's line
            ' endings need not match those of the response.
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML", temps2)


        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Releases the COM reference an interop call handed out, then forces a garbage collection in
    ''' Finally, which runs whether or not the release throws. It is called once per run, on the
    ''' worksheet wrapper, after the paste.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' ReleaseComObject lowers the runtime wrapper's count of COM references. An error
            ' here, such as being passed an object that is not a COM wrapper, is caught so the
            ' collection in Finally still runs.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Presets the two period pickers to one April-to-March year. StaleCheque and StaleCheque1 only
    ''' compare the pickers against each other.
    ''' </summary>
    Private Sub Frm_StaleCheque_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim ThisYear As Integer
            ' Months 1 to 6 pick the year ending in March of the current calendar year, and months
            ' 7 to 12 pick the next one. In month 5 of year Y the pickers show 1 April of Y-1 to
            ' 31 March of Y. In month 9 of year Y they show 1 April of Y to 31 March of Y+1.
            If System.DateTime.Today.Month < 7 Then
                ThisYear = System.DateTime.Today.Year
            Else
                ThisYear = System.DateTime.Today.Year + 1
            End If


            ' The end is the 31 March that closes the year starting on the start date, so on load
            ' the pickers always span exactly one April-to-March year and pass the
            ' start-before-end check.
            Dim startLastYear As New DateTime(ThisYear - 1, 4, 1)
            Dim endLastYear As New DateTime(ThisYear, 3, 31)

            Me.Dtp_StartDate.Value = startLastYear
            Me.Dtp_EndDate.Value = endLastYear

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the report without a period. It validates the pickers, requests the export, fills the
    ''' grid, logs the run unless TCAAT_Rerun_Status is "Yes", then builds and formats a new sheet.
    ''' Each stage that fails ends the run with a message and closes the progress bar. Most
    ''' formatting steps have their own empty Catch, so one Excel error does not stop the steps
    ''' after it.
    ''' </summary>
    Sub StaleCheque()
        ' Excel redraw and prompts stay off for the run. Every early exit below turns
        ' ScreenUpdating back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The pickers feed only this check. The request below carries no dates, so a start
            ' after the end just stops the run before anything is sent.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            ' From here on, every path out of this Try, including its Catch, calls EndProgressBar.
            GlobalVariable1.STartProgressBar()


            Dim StaleCheque_ActiveRes As String = Nothing

            'Stale Cheque/Instruments: Transactions dated earlier than the financial year and not appearing in categories of ageing.
            GlobalVariable1.RequestXML = Nothing
            Try
                ' Export request for the report with ID "TNetSA StaleMissingCheques", in XML
                ' format and with no period variables. StaleCheque1 sends the same request plus a
                ' TDL block that sets the period.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> " & _
                            "<VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA StaleMissingCheques</ID></HEADER>" & _
                            "<BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                            "</STATICVARIABLES>" & _
                            "</DESC>" & _
                            "</BODY></ENVELOPE>"
                ' The request text is kept in gReSecFld. The log step copies it into ALgReSecFld,
                ' and the Rerun methods send it again as RequestXML.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                StaleCheque_ActiveRes = Nothing

                ' Response_TallyRequest takes no argument, so the request reaches it only through
                ' shared state such as RequestXML, which must be set just above. A connection
                ' failure lands in the Catch below, which reports it and ends the run.
                StaleCheque_ActiveRes = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" is stripped from the whole response, data values included. If the
                    ' response is Nothing this Replace throws, the error is swallowed, and the
                    ' Nothing check further down ends the run.
                    StaleCheque_ActiveRes = StaleCheque_ActiveRes.Replace("?", "") 'New line added 
                Catch ex1 As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex1 As Exception
                End Try
            Catch excep As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & excep.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' HttpReplace runs again outside the request Try. As inside, any error it raises
                ' is ignored.
                GlobalVariable1.HttpReplace()
            Catch ex1 As Exception
            End Try

            ' For a String, = Nothing is also true for "", so an empty response ends the run
            ' quietly with no message, just as a missing one does.
            If StaleCheque_ActiveRes = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim originalText As String = StaleCheque_ActiveRes
                ' Encoded carriage returns, line feeds and &quot; entities are dropped before
                ' parsing. Values that spanned lines arrive joined, and quotation marks are lost.
                ' The CR-LF pair is listed first so it goes as one match.
                Dim deleteRegex = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim modifiedText As String = deleteRegex.Replace(originalText, "")
                StaleCheque_ActiveRes = modifiedText
            Catch ex1 As Exception

            End Try
            Dim doc As System.Xml.XmlDocument
            Try
                Dim ds As DataSet
                Dim dt As DataTable

                doc = New System.Xml.XmlDocument
                Try
                    ' This Load parses the text. If it fails, the UDF tag lines
                    ' are stripped into test_Db.XML and that file is parsed instead. A second
                    ' failure falls to the outer Catch, which shows a warning and ends the run.
                    ' The DataSet below is read from whichever document loaded.
                    doc.Load(New System.IO.StringReader(StaleCheque_ActiveRes))
                Catch ex8 As Exception
                    GetNewXMLFile(StaleCheque_ActiveRes)
                    doc.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")  '<-- reloaded document properly
                End Try
                ds = New DataSet
                ' ReadXml infers its tables from the element structure of the loaded document, so
                ' which data lands in which table depends on the shape of the response.
                ds.ReadXml(New System.Xml.XmlNodeReader(doc))
                dt = New DataTable
                ' The first inferred table sets the row count. If the DataSet has no tables, this
                ' indexing throws and the Catch below shows GFName with the error. At that point
                ' GFName still holds whatever an earlier run left there, because it is only
                ' assigned on the next line.
                dt = ds.Tables(0)

                GlobalVariable1.GFName = "StaleCheque_Active"
                ' Row i of each of the first three tables is treated as one record, and the first
                ' column of each fills grid cells 0, 1 and 2. This relies on the tables listing
                ' records in the same order. With 5 rows in table 0 but 4 in table 2, grid row 5
                ' gets no third value, because that cell's Try swallows the error. Rows are
                ' appended to whatever the grid already holds.
                For i = 0 To dt.Rows.Count - 1
                    ' GFName is also set before the loop, so the log entry below records this
                    ' function even when no rows come back.
                    GlobalVariable1.GFName = "StaleCheque_Active"
                    Me.Dgv_Display.Rows.Add()

                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i)(0)
                    Catch
                    End Try

                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i)(0)
                    Catch
                    End Try


                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ds.Tables(2).Rows(i)(0)
                    Catch
                    End Try
                Next
            Catch ex1 As Exception
                GlobalVariable1.EndProgressBar()
                ' Failures here are a second load failure after the file fallback, or a DataSet
                ' with no tables. Both end the run with a warning.
                MessageBox.Show(GlobalVariable1.GFName & ex1.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try
                ' A rerun leaves the log untouched. Otherwise the log fields are filled from
                ' GFName, gReFirstFld, gReSecFld and the active workbook and sheet, and
                ' TCAAT_AddTo_Table(1) writes the entry. This happens before the new sheet is
                ' added, so the sheet name logged is the one active when the run started.
                If (GlobalVariable1.TCAAT_Rerun_Status = "Yes") Then

                Else
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex5 As Exception

                    End Try
                    ' GFName was set during the fill, so the logged function name here is
                    ' StaleCheque_Active.
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld 'this is the request XMl code to tally
                    Try
                        ' Each workbook detail is read in its own Try, so if no workbook is open
                        ' the remaining details and the log call still go ahead.
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex1 As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex1 As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex1 As Exception
                    End Try
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                    '>=>=>=>=>= First step of adding to TCATT log table complete



                End If
            Catch ex4 As Exception

            End Try

            ' RowCount counts every grid row, including any left from an earlier fill. Zero here
            ' means this response added no rows and the grid was empty before the run.
            If Me.Dgv_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(GlobalVariable1.GFName & ": No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else
                ' -------------------------------------
                ' Create New Sheet
                ' -------------------------------------

                Dim xlWBook As Object
                ' Worksheets.Add with only the After argument inserts the new sheet right after
                ' the active one. Excel then makes it the active sheet, which every ActiveSheet
                ' call below targets.
                xlWBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), , )
                Dim newShtName As String = GlobalVariable1.GFName  ' display name 
                Try
                    Dim WrkShtName As String
                    ' ListOfSheetNames maps the display name in GFName to a sheet name. If the
                    ' lookup or the rename fails, the sheet keeps Excel's default name.
                    WrkShtName = GlobalVariable1.ListOfSheetNames(newShtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = WrkShtName  'New Sheet renaming as per function it denotes
                Catch
                End Try

                Try
                    ' Delimiters is called before the header and paste steps, and any error from
                    ' it is ignored.
                    GlobalVariable1.Delimiters()
                Catch ex4 As Exception

                End Try

                Dim i As Integer = 0

                ' Row 1 gets the grid's column header texts, one cell per grid column, in column
                ' order.
                For i = 0 To Me.Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()
                Next

                Dim xlWSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                ' Missing.Value fills the omitted second argument of Range, so only A1 is
                ' addressed and its whole row is bolded.
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWSheet
                    .Range("A1", misValue).EntireRow().Font.Bold = True

                    ' The grid is copied without headers because row 1 already holds them. Its
                    ' tab-separated Unicode text goes onto the system clipboard, replacing what
                    ' the user had there, and is cleared after the paste.
                    Me.Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Me.Dgv_Display.SelectAll()
                    ' SelectAll must run first, because GetClipboardContent returns only the
                    ' selected cells.
                    Dim Tabb As String = TryCast(Me.Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(Tabb, TextDataFormat.UnicodeText)

                    ' The target starts at A2 and spans ColumnCount columns by RowCount rows. In
                    ' VB, + binds tighter than &, so RowCount + 1 is computed before joining. With
                    ' 3 columns and 10 rows, the range runs from A2 to the third column's letter
                    ' in row 11.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(Me.Dgv_Display.ColumnCount) & Me.Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()

                    Clipboard.Clear()
                End With
                ' The wrapper is released after its last use through xlWSheet. Later steps reach
                ' the same sheet again through ActiveSheet.
                releaseObject1(xlWSheet)
                '---------------------------------------------------

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                ' Set the startup default of the report at the top i.e. A1 - March 2013
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                ' Selecting row 2 before FreezePanes freezes everything above it, so the header
                ' row stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'Cursor from Home position
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Columns are autofit again after the header row turns bold and centered, so the
                ' header text is measured with that formatting.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim i1 As Object
                ' Autofit can leave very wide columns. Any column wider than 80 is capped at 80
                ' and set to wrap, so long text grows in height instead. The loop starts at column
                ' A and covers as many columns as UsedRange reports.
                For i1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).select()
                Next
            End If

            ' Column A is left-aligned and B to E right-aligned. Each formatting block below has
            ' its own Catch, so a failed step does not stop the ones after it.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Widening B2:E2 to entire columns right-aligns columns B to E in one step, header
                ' cells included. The row-1 centering further down then overrides the headers.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex1 As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                ' Column B takes the built-in "Comma" number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex1 As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex1 As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex5 As Exception
            End Try
            'Check for No Data
            Try
                ' The sheet counts as empty when row 2, columns A to E, all compare equal to
                ' Nothing. And does not short-circuit, so all five cells are read. VB compares
                ' Nothing as a default value, so a cell holding 0 or "" also counts as empty.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 is the full extent of a modern worksheet, so every cell's
                    ' contents are cleared.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' ClearContents keeps cell formats, so the earlier formatting stays around
                    ' this single message.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex1 As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Alerts and redraw are switched off and then straight back on, which leaves both on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception

            GlobalVariable1.EndProgressBar()
            ' Errors from sheet-building steps without their own Catch, such as the paste or
            ' Worksheets.Add, end up here.
            MessageBox.Show(GlobalVariable1.GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try


    End Sub

    ''' <summary>
    ''' Same pipeline as StaleCheque, but the request carries a period built from StaleStartYear,
    ''' and the display name is StaleCheque_Custom. The pickers are still checked against each
    ''' other, but the period actually sent comes from StaleStartYear, not from them.
    ''' </summary>
    Sub StaleCheque1()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim EndYear As String = Nothing
        ' EndYear is StaleStartYear plus one, converted to a number and back to text, so a start
        ' year Y gives Y+1. This line sits outside every Try, so a non-numeric StaleStartYear
        ' raises to the caller before the progress bar opens.
        EndYear = StaleStartYear + 1

        Try
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            GlobalVariable1.STartProgressBar()

            Dim StaleCheque1_ActiveRes As String = Nothing

            'Stale Cheque/Instruments: Transactions dated earlier than the financial year and not appearing in categories of ageing.
            GlobalVariable1.RequestXML = Nothing
            Try
                ' The TDL part modifies the report to set SVFROMDATE and SVTODATE. A start year Y
                ' gives the period 01-Apr-Y to 31-Mar-(Y+1).
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> " & _
                            "<VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA StaleMissingCheques</ID></HEADER>" & _
                            "<BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                            "</STATICVARIABLES>" & _
                            "<TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "TNetSA StaleMissingCheques" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                              "<ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & StaleStartYear & Chr(34) & "</ADD>" & _
                              "<ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & EndYear & Chr(34) & "</ADD>" & _
                              "</REPORT></TDLMESSAGE></TDL></DESC>" & _
                            "</BODY></ENVELOPE>"
                ' The full request, period included, is what gReSecFld keeps. A rerun therefore
                ' replays this same period even if StaleStartYear changes later.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                StaleCheque1_ActiveRes = Nothing

                StaleCheque1_ActiveRes = GlobalVariable1.Response_TallyRequest()
                Try
                    StaleCheque1_ActiveRes = StaleCheque1_ActiveRes.Replace("?", "") 'New line added 
                Catch ex1 As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex1 As Exception
                End Try
            Catch excep As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & excep.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex1 As Exception
            End Try

            If StaleCheque1_ActiveRes = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim originalText As String = StaleCheque1_ActiveRes
                Dim deleteRegex = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim modifiedText As String = deleteRegex.Replace(originalText, "")
                StaleCheque1_ActiveRes = modifiedText
            Catch ex1 As Exception

            End Try
            Dim doc As System.Xml.XmlDocument
            Try
                Dim ds As DataSet
                Dim dt As DataTable

                doc = New System.Xml.XmlDocument
                Try
                    ' Parsing falls back to the stripped test_Db.XML file as in StaleCheque. That
                    ' one file is shared by every method here, so each fallback overwrites the
                    ' last.
                    doc.Load(New System.IO.StringReader(StaleCheque1_ActiveRes))
                Catch ex8 As Exception
                    GetNewXMLFile(StaleCheque1_ActiveRes)
                    doc.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")  '<-- reloaded document properly
                End Try
                ds = New DataSet
                ds.ReadXml(New System.Xml.XmlNodeReader(doc))
                dt = New DataTable
                dt = ds.Tables(0)

                ' This name chooses the sheet name through ListOfSheetNames and prefixes the later
                ' messages.
                GlobalVariable1.GFName = "StaleCheque_Custom"
                For i = 0 To dt.Rows.Count - 1
                    GlobalVariable1.GFName = "StaleCheque_Custom"
                    Me.Dgv_Display.Rows.Add()

                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i)(0)
                        ' A record whose first field is empty shows a message for that row, but
                        ' the row stays in the grid and the loop goes on. A response with one such
                        ' row gives one message and one blank first cell, which still passes the
                        ' RowCount check. A sheet is built anyway, and if the other cells are
                        ' empty too, the row-2 check later writes "No Records Found" there.
                        If Convert.ToString(Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value) = "" Then
                            MessageBox.Show(GlobalVariable1.GFName & ": No Records Exists", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                        End If


                    Catch
                    End Try

                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i)(0)
                    Catch
                    End Try


                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ds.Tables(2).Rows(i)(0)
                    Catch
                    End Try
                Next
            Catch ex1 As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(GlobalVariable1.GFName & ex1.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try
                If (GlobalVariable1.TCAAT_Rerun_Status = "Yes") Then

                Else
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex5 As Exception

                    End Try
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld 'this is the request XMl code to tally
                    Try
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex1 As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex1 As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex1 As Exception
                    End Try
                    ' The log entry for this run carries the request with its period, taken from
                    ' gReSecFld.
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                    '>=>=>=>=>= First step of adding to TCATT log table complete


                End If
            Catch ex4 As Exception

            End Try

            If Me.Dgv_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else

                ' -------------------------------------
                ' Create New Sheet
                ' -------------------------------------

                Dim xlWBook As Object
                xlWBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), , )
                Dim newShtName As String = GlobalVariable1.GFName  ' display name 
                Try
                    Dim WrkShtName As String
                    WrkShtName = GlobalVariable1.ListOfSheetNames(newShtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = WrkShtName  'New Sheet renaming as per function it denotes
                Catch
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex4 As Exception

                End Try

                Dim i As Integer = 0

                For i = 0 To Me.Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()
                Next

                Dim xlWSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWSheet
                    .Range("A1", misValue).EntireRow().Font.Bold = True

                    Me.Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Me.Dgv_Display.SelectAll()
                    Dim Tabb As String = TryCast(Me.Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(Tabb, TextDataFormat.UnicodeText)

                    ' Data starts at row 2, so the paste range ends at row RowCount + 1.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(Me.Dgv_Display.ColumnCount) & Me.Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()

                    Clipboard.Clear()
                End With
                releaseObject1(xlWSheet)
                '---------------------------------------------------

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                ' Set the startup default of the report at the top i.e. A1 - March 2013
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'Cursor from Home position
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim i1 As Object
                For i1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).select()
                Next
            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex1 As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex1 As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex5 As Exception
            End Try
            'Check for No Data
            Try
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex1 As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Here redraw and alerts come back on before the final header alignment below.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            ' In this method the header row is centered after the empty-sheet check. In
            ' StaleCheque the same step runs before harmonising.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex1 As Exception

            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(GlobalVariable1.GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()

        End Try
    End Sub
    ''' <summary>
    ''' Replays the request saved in gReSecFld without checking the pickers or writing a log entry,
    ''' then fills the grid and builds the sheet as StaleCheque does. When A1 is empty at the end,
    ''' it tries to delete the sheet instead of writing "No Records Found".
    ''' </summary>
    Sub Rerun_StaleCheque()
        Try
            GlobalVariable1.STartProgressBar()

            Dim StaleCheque_ActiveRes As String = Nothing
            Dim i As Integer = 0
            GlobalVariable1.RequestXML = Nothing
            Try
                ' The saved request is sent as is. Nothing here rebuilds it, so StaleStartYear and
                ' the pickers have no effect on a rerun.
                GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                StaleCheque_ActiveRes = Nothing

                ' If gReSecFld is Nothing, RequestXML is Nothing too. Any exception
                ' Response_TallyRequest throws for such a request ends the run with the connection
                ' message.
                StaleCheque_ActiveRes = GlobalVariable1.Response_TallyRequest()
                Try
                    StaleCheque_ActiveRes = StaleCheque_ActiveRes.Replace("?", "") 'New line added 
                Catch ex1 As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex1 As Exception
                End Try
            Catch excep As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & excep.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex1 As Exception
            End Try

            ' This exit leaves redraw and alerts alone, since this method never turned them off
            ' before this point.
            If StaleCheque_ActiveRes = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim originalText As String = StaleCheque_ActiveRes
                Dim deleteRegex = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim modifiedText As String = deleteRegex.Replace(originalText, "")
                StaleCheque_ActiveRes = modifiedText
            Catch ex1 As Exception

            End Try
            Dim doc As System.Xml.XmlDocument
            Try
                Dim ds As DataSet
                Dim dt As DataTable

                doc = New System.Xml.XmlDocument
                Try
                    doc.Load(New System.IO.StringReader(StaleCheque_ActiveRes))
                Catch ex8 As Exception
                    GetNewXMLFile(StaleCheque_ActiveRes)
                    doc.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")  '<-- reloaded document properly
                End Try
                ds = New DataSet
                ds.ReadXml(New System.Xml.XmlNodeReader(doc))
                dt = New DataTable
                dt = ds.Tables(0)

                For i = 0 To dt.Rows.Count - 1
                    ' GFName is set only inside the loop here. With zero rows, the "No records"
                    ' message below carries whatever name an earlier run left in GFName.
                    GlobalVariable1.GFName = "StaleCheque_Active"
                    Me.Dgv_Display.Rows.Add()

                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i)(0)
                    Catch
                    End Try

                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i)(0)
                    Catch
                    End Try


                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ds.Tables(2).Rows(i)(0)
                    Catch
                    End Try
                Next
            Catch ex1 As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(GlobalVariable1.GFName & ex1.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            If Me.Dgv_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(GlobalVariable1.GFName & ": No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else

            End If


            ' -------------------------------------
            ' Create New Sheet
            ' -------------------------------------

            Dim xlWBook As Object
            ' There is no log step in this method, so the sheet is added straight after the row
            ' check.
            xlWBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), , )
            Dim newShtName As String = GlobalVariable1.GFName  ' display name 
            Try
                Dim WrkShtName As String
                WrkShtName = GlobalVariable1.ListOfSheetNames(newShtName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = WrkShtName  'New Sheet renaming as per function it denotes
            Catch
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex4 As Exception

            End Try

            i = 0

            For i = 0 To Me.Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()
            Next

            Dim xlWSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWSheet
                .Range("A1", misValue).EntireRow().Font.Bold = True

                Me.Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.Dgv_Display.SelectAll()
                Dim Tabb As String = TryCast(Me.Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Tabb, TextDataFormat.UnicodeText)

                .Range("A2:" & GlobalVariable1.ConvertToLetter(Me.Dgv_Display.ColumnCount) & Me.Dgv_Display.RowCount + 1, misValue).Select()
                .Paste()

                Clipboard.Clear()
            End With
            releaseObject1(xlWSheet)
            '---------------------------------------------------

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            ' Set the startup default of the report at the top i.e. A1 - March 2013
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'Cursor from Home position
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim i1 As Object
            For i1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).select()
            Next

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex1 As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex1 As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex1 As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex5 As Exception
            End Try
            'Check for No Data
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Alerts go off before the emptiness check so that Excel's delete confirmation does
            ' not appear if the sheet is removed.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False


            Try

                ' An empty A1 compares equal to vbEmpty. With text in A1 the comparison is false
                ' or throws, and the Catch swallows the throw, so the sheet is kept. The sheet is
                ' looked up by GFName; if no sheet has that exact name the lookup throws and the
                ' sheet stays.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete()
                    GlobalVariable1.EndProgressBar()
                    ' The message appears only after the delete succeeds, because a failed lookup
                    ' jumps straight to the Catch.
                    MessageBox.Show(GlobalVariable1.GFName & ": No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch
            End Try
            ' Alerts and redraw are restored whether or not the sheet was deleted.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(GlobalVariable1.GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()

        End Try

    End Sub

    ''' <summary>
    ''' Rerun for the custom period. It resends gReSecFld, which still holds the period from when it
    ''' was saved, builds the sheet as StaleCheque1 does, and uses the empty-A1 deletion from
    ''' Rerun_StaleCheque.
    ''' </summary>
    Sub Rerun_StaleCheque1()
        Dim EndYear As String = Nothing
        EndYear = StaleStartYear + 1
        Try
            GlobalVariable1.STartProgressBar()

            Dim StaleCheque_CustomRes As String = Nothing
            Dim i As Integer = 0
            GlobalVariable1.RequestXML = Nothing
            Try
                GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                StaleCheque_CustomRes = Nothing

                StaleCheque_CustomRes = GlobalVariable1.Response_TallyRequest()
                Try
                    StaleCheque_CustomRes = StaleCheque_CustomRes.Replace("?", "") 'New line added 
                Catch ex1 As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex1 As Exception
                End Try
            Catch excep As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & excep.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex1 As Exception
            End Try

            ' An empty or missing response ends the rerun with only the progress bar closed and no
            ' message.
            If StaleCheque_CustomRes = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim originalText As String = StaleCheque_CustomRes
                Dim deleteRegex = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim modifiedText As String = deleteRegex.Replace(originalText, "")
                StaleCheque_CustomRes = modifiedText
            Catch ex1 As Exception

            End Try
            Dim doc As System.Xml.XmlDocument
            Try
                Dim ds As DataSet
                Dim dt As DataTable

                doc = New System.Xml.XmlDocument
                Try
                    doc.Load(New System.IO.StringReader(StaleCheque_CustomRes))
                Catch ex8 As Exception
                    GetNewXMLFile(StaleCheque_CustomRes)
                    doc.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")  '<-- reloaded document properly
                End Try
                ds = New DataSet
                ds.ReadXml(New System.Xml.XmlNodeReader(doc))
                dt = New DataTable
                dt = ds.Tables(0)

                For i = 0 To dt.Rows.Count - 1
                    GlobalVariable1.GFName = "StaleCheque_Custom"
                    Me.Dgv_Display.Rows.Add()

                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i)(0)
                        ' As in StaleCheque1, an empty first field shows a message for that row
                        ' but keeps the row.
                        If Convert.ToString(Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value) = "" Then
                            MessageBox.Show(GlobalVariable1.GFName & ": No Records Exists", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                        End If


                    Catch
                    End Try

                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i)(0)
                    Catch
                    End Try


                    Try
                        Me.Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ds.Tables(2).Rows(i)(0)
                    Catch
                    End Try
                Next
            Catch ex1 As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(GlobalVariable1.GFName & ex1.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            If Me.Dgv_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(GlobalVariable1.GFName & ": No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else

            End If


            ' -------------------------------------
            ' Create New Sheet
            ' -------------------------------------

            Dim xlWBook As Object
            xlWBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), , )
            Dim newShtName As String = GlobalVariable1.GFName  ' display name 
            Try
                Dim WrkShtName As String
                WrkShtName = GlobalVariable1.ListOfSheetNames(newShtName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = WrkShtName  'New Sheet renaming as per function it denotes
            Catch
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex4 As Exception

            End Try

            i = 0

            For i = 0 To Me.Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()
            Next

            Dim xlWSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWSheet
                .Range("A1", misValue).EntireRow().Font.Bold = True

                Me.Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.Dgv_Display.SelectAll()
                Dim Tabb As String = TryCast(Me.Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Tabb, TextDataFormat.UnicodeText)

                ' Data starts at row 2, so the paste range ends at row RowCount + 1.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(Me.Dgv_Display.ColumnCount) & Me.Dgv_Display.RowCount + 1, misValue).Select()
                .Paste()

                Clipboard.Clear()
            End With
            releaseObject1(xlWSheet)
            '---------------------------------------------------

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            ' Set the startup default of the report at the top i.e. A1 - March 2013
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'Cursor from Home position
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim i1 As Object
            For i1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).select()
            Next

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex1 As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex1 As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex5 As Exception
            End Try
            'Check for No Data
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Try

                ' No DisplayAlerts change comes before this delete in this method, so whether
                ' Excel asks for confirmation depends on the setting left by earlier code.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete()
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(GlobalVariable1.GFName & ": No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex1 As Exception

            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(GlobalVariable1.GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()

        End Try

    End Sub
End Class
