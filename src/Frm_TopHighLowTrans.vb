' Builds an Excel report of highest and lowest value transactions from an XML reply to an export
' request. Each run method stores its request text in gReSecFld and sends it through
' Response_TallyRequest. It loads the reply into an XmlDocument, falling back to a copy with the
' UDF lines removed that GetNewXMLFile writes, then fills Dgv_Display with one inferred DataSet
' table per column. The grid is pasted through the clipboard into a new worksheet added after the
' active one, named from GFName and formatted. The Rerun methods resend the saved gReSecFld text,
' and the methods ending in 1 work with a period built from HighLowStartYear.
Imports System.IO
Imports System.Xml
Imports XlHAlign = Microsoft.Office.Interop.Excel.XlHAlign
Imports XlVAlign = Microsoft.Office.Interop.Excel.XlVAlign

Public Class Frm_TopHighLowTrans
    ''' <summary>
    ''' Start year of the custom April to March period used by TopHighTrans1. No code in this class
    ''' assigns it, so it must be set before TopHighTrans1 or Rerun_TopHighTrans1 runs. For example,
    ''' "2023" leads to 01-Apr-2023 through 31-Mar-2024.
    ''' </summary>
    Public HighLowStartYear As String = Nothing
    ''' <summary>
    ''' Presets both date pickers to an April 1 to March 31 span. Any failure is swallowed and the
    ''' pickers keep their designer values.
    ''' </summary>
    Private Sub Frm_TopHighLowTrans_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim FiYear As Integer
            ' Months January to June give FiYear equal to the current year, and July to December
            ' give the next year. Today in May 2024 gives FiYear 2024 and a range of 2023-04-01 to
            ' 2024-03-31. Today in August 2024 gives 2025 and a range of 2024-04-01 to 2025-03-31.
            If Date.Today.Month < 7 Then
                FiYear = Date.Today.Year
            Else
                FiYear = Date.Today.Year + 1
            End If

            Dim StartDate As Date = New Date(FiYear - 1, 4, 1)
            Dim EndDate As Date = New Date(FiYear, 3, 31)

            Dtp_StartDate.Value = StartDate
            Dtp_EndDate.Value = EndDate
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Standard run under the GFName "HighestLowestTrans". It validates the pickers, sends a fixed
    ''' export request, fills the grid and writes either a formatted report sheet or a "No Records
    ''' Found" sheet. It also logs the run unless TCAAT_Rerun_Status is "Yes".
    ''' </summary>
    Public Sub TopHighTrans()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim STartDate As Date
            STartDate = Dtp_StartDate.Value.Date
            Dim ENDDate As Date
            ENDDate = Dtp_EndDate.Value.Date
            ' Only the order of the two picker dates is checked here. The request built below
            ' carries no date range of its own.
            If STartDate > ENDDate Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            Dim httpsResponse As String = Nothing
            RequestXML = Nothing
            Try
                ' The envelope asks for the report with ID "TNetSA TopHighLowTransactions" in XML
                ' format, with EXPLODEFLAG on and no static date variables.
                RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA TopHighLowTransactions</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></DESC></BODY></ENVELOPE>"
                ' gReSecFld keeps the exact request text. The Rerun methods send it again, and the
                ' activity log copies it into ALgReSecFld.
                gReSecFld = RequestXML
                httpsResponse = Nothing
                httpsResponse = Response_TallyRequest()
                Try
                    ' Every "?" character is removed from the reply before parsing. If the reply
                    ' is Nothing, the exception is swallowed here and the Nothing check below ends
                    ' the run.
                    httpsResponse = httpsResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only a failure of the request itself reaches this handler, because the Replace
                ' and HttpReplace failures are caught by their own inner blocks.
                Call EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, comparing a String with Nothing is also true for "", so an empty
            ' reply ends the run here as well.
            If httpsResponse = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            Try
                Dim xmlFile As XmlReader
                Dim doc As XmlDocument = New XmlDocument()
                ' On failure, the lines with UDF tags are stripped into test_Db.XML and that file
                ' is loaded instead. The DataSet below is read from whichever document loaded.
                Try
                    doc.Load(New StringReader(httpsResponse))
                Catch ex As Exception
                    ' If GetNewXMLFile throws, the exception skips the second Load and the outer
                    ' handler swallows it. The grid then stays empty, and the run goes on to write
                    ' the "No Records Found" sheet.
                    Call GetNewXMLFile(httpsResponse)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim ds As DataSet = New DataSet()
                Dim dt As DataTable = New DataTable()
                ' ReadXml infers tables from the element structure of the reply. Each repeated
                ' element type becomes its own table, and the code treats the first five tables as
                ' the five grid columns.
                ds.ReadXml(New XmlNodeReader(doc))
                dt = ds.Tables(0)
                ' ds.Tables(0) sets the row count. Row i of grid column k comes from
                ' Tables(k).Rows(i).Item(0). If Tables(0) has 3 rows and Tables(2) has only 2, the
                ' third grid row gets an empty cell 2, because that IndexOutOfRange error is
                ' swallowed.
                For i = 0 To dt.Rows.Count - 1
                    GFName = "HighestLowestTrans"
                    ' Rows.Add appends one row, so RowCount - 1 in the lines below is the index of
                    ' the row just added.
                    Dgv_Display.Rows.Add()
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ds.Tables(2).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ds.Tables(3).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ds.Tables(4).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
            GFName = "HighestLowestTrans"
            Try
                ' A rerun flag of "Yes" skips the activity log entry. Any other value, including
                ' Nothing, records the run.
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        Call GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ' These log fields are captured before the report sheet is added. The workbook
                    ' and sheet names are therefore those that were active when the run started.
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
                    Call TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try


            ' An empty grid still gets its own sheet, holding only a bold "No Records Found" in
            ' A1.
            If Dgv_Display.RowCount = 0 Then
                ' The first argument of Worksheets.Add (Before) is omitted, so the new sheet goes
                ' after the active sheet and becomes the active sheet that every later ActiveSheet
                ' call targets.
                Dim j As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Sheetnames As String = GFName
                Dim SheetStatus As String
                Try
                    SheetStatus = ListOfSheetNames(Sheetnames)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetStatus
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' This return skips the formatting below and the closing EndProgressBar call.
                    ' If anything in this block throws, control instead falls through to the
                    ' formatting steps that follow.
                    Exit Sub
                Catch ex As Exception

                End Try
            Else
                Dim j As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Sheetnames As String = GFName
                Dim SheetStatus As String
                Try
                    SheetStatus = ListOfSheetNames(Sheetnames)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetStatus
                Catch ex As Exception

                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 takes the grid column headers, and the data starts at row 2.
                For i = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
                Next

                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' With headers excluded, the clipboard text holds only data rows as
                    ' tab-separated Unicode text. One paste then fills every cell instead of one
                    ' COM call per cell.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Call Dgv_Display.SelectAll()
                    Dim s As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Call Clipboard.SetText(s, TextDataFormat.UnicodeText)
                    ' The paste target runs from A2 to the column that ConvertToLetter gives for
                    ' ColumnCount, ending at row RowCount + 1. For example, 5 columns and 10 grid
                    ' rows give a target ending at row 11.
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    ' Whatever the user had on the clipboard before the run is replaced by the
                    ' grid text and is not put back after this clear.
                    Clipboard.Clear()
                End With
                ' Releases the COM reference held in xlSheet. The formatting below reaches the
                ' sheet again through ActiveSheet.
                releaseObject1(xlSheet)
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Tab.ColorIndex = 33
                    .columns.autofit
                    .UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes everything above it, so
                    ' the header row stays in view while scrolling.
                    .Rows(2).Select()
                    .Application.ActiveWindow.FreezePanes = True
                    .cells(1, 1).select
                    With .Cells(1, 1)
                        .Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                        .EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                        .EntireRow.font.bold = True
                    End With
                    .columns.autofit
                    ' After autofit, any column wider than 80 is capped at 80 and set to wrap
                    ' text. Long text then grows in height instead of width.
                    For i = 0 To .UsedRange.columns.count - 1
                        .cells(1, i + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            .cells(1, i + 1).entirecolumn.WrapText = True
                        End If
                        .cells(1, i + 1).select
                    Next i
                End With
            End If
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Column A is left-aligned, and columns B to E are right-aligned as whole
                    ' columns, header row included until row 1 is re-centred near the end.
                    .Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Range("B2:E2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    .cells(1, 1).select
                End With
            Catch ex As Exception

            End Try

            Try
                ' Only columns B to D get the built-in "Comma" number style. Column E keeps its
                ' pasted format.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies filter buttons to the contiguous block around A1, which
                ' is the header row and the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            ' Verifying that result have no records, if so "No Records" message to be displayed on the sheet.
            Try
                ' Visual Basic's And does not short-circuit, so all five cells are read. A grid
                ' whose rows came back with all five cells empty, such as when every item was
                ' missing, ends up as a sheet showing only "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    With Globals.ThisAddIn.Application.ActiveSheet
                        ' This range covers the full 16384-column by 1048576-row grid, so headers,
                        ' data and filter contents are all cleared.
                        .Range("A1:XFD1048576").select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        .cells(1, 1).Value = "No Records Found"
                        .Columns.Autofit
                    End With
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .cells(1, 1).select
                End With
            Catch ex As Exception

            End Try
            ' Both settings are left off when this method returns normally.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Call EndProgressBar()
        Catch ex As Exception
            ' Any uncaught failure in the run ends here. The progress bar is closed, the message
            ' is shown and screen updating is turned back on.
            Call EndProgressBar()
            MessageBox.Show("Hightest & Lowest Value Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Call EndProgressBar()
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Custom-period variant under the GFName "TopHighLowTrans_Custom". It is the same pipeline as
    ''' TopHighTrans, but the request changes the report's from and to dates to the April to March
    ''' year starting at HighLowStartYear.
    ''' </summary>
    Public Sub TopHighTrans1()
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim EndYear As String = Nothing
        ' String plus Integer converts the string to a number. "2023" gives an EndYear of "2024".
        ' A non-numeric HighLowStartYear throws here, before any Try, so the exception goes to the
        ' caller.
        EndYear = HighLowStartYear + 1

        Try
            Dim STartDate As Date
            STartDate = Dtp_StartDate.Value.Date
            Dim ENDDate As Date
            ENDDate = Dtp_EndDate.Value.Date
            ' The pickers are validated, but the period actually requested comes from
            ' HighLowStartYear and EndYear, not from the picker values.
            If STartDate > ENDDate Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            Dim httpsResponse As String = Nothing
            RequestXML = Nothing
            Try
                ' The TDL block modifies the report so that SVFROMDATE and SVTODATE are set.
                ' Chr(34) supplies the double quotes. With HighLowStartYear "2023", the values are
                ' "01-Apr-2023" and "31-Mar-2024".
                RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA TopHighLowTransactions</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "TNetSA TopHighLowTransactions" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD>" & " SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & HighLowStartYear & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & EndYear & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                gReSecFld = RequestXML
                httpsResponse = Nothing
                httpsResponse = Response_TallyRequest()
                Try
                    httpsResponse = httpsResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            If httpsResponse = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            Try
                Dim xmlFile As XmlReader
                Dim doc As XmlDocument = New XmlDocument()
                Try
                    doc.Load(New StringReader(httpsResponse))
                Catch ex As Exception
                    Call GetNewXMLFile(httpsResponse)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim ds As DataSet = New DataSet()
                Dim dt As DataTable = New DataTable()
                ds.ReadXml(New XmlNodeReader(doc))
                dt = ds.Tables(0)
                For i = 0 To dt.Rows.Count - 1
                    ' This sheet and log name differs from TopHighTrans, so custom runs are logged
                    ' and named separately.
                    GFName = "TopHighLowTrans_Custom"
                    Dgv_Display.Rows.Add()
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ds.Tables(2).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ds.Tables(3).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ds.Tables(4).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
            GFName = "TopHighLowTrans_Custom"
            Try
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        Call GetCompanyName()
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
                    Call TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try
            If Dgv_Display.RowCount = 0 Then
                Dim j As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Sheetnames As String = GFName
                Dim SheetStatus As String
                Try
                    SheetStatus = ListOfSheetNames(Sheetnames)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetStatus
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub
                Catch ex As Exception

                End Try
            Else
                Dim j As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Sheetnames As String = GFName
                Dim SheetStatus As String
                Try
                    SheetStatus = ListOfSheetNames(Sheetnames)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetStatus
                Catch ex As Exception

                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try
                For i = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
                Next

                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Call Dgv_Display.SelectAll()
                    Dim s As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Call Clipboard.SetText(s, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlSheet)
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Tab.ColorIndex = 33
                    .columns.autofit
                    .UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Rows(2).Select()
                    .Application.ActiveWindow.FreezePanes = True
                    .cells(1, 1).select
                    With .Cells(1, 1)
                        .Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                        .EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                        .EntireRow.font.bold = True
                    End With
                    .columns.autofit
                    For i = 0 To .UsedRange.columns.count - 1
                        .cells(1, i + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            .cells(1, i + 1).entirecolumn.WrapText = True
                        End If
                        .cells(1, i + 1).select
                    Next i
                End With
            End If
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Range("B2:E2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    .cells(1, 1).select
                End With
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            ' Verifying that result have no records, if so "No Records" message to be displayed on the sheet.
            Try
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing _
                    And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range("A1:XFD1048576").select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        .cells(1, 1).Value = "No Records Found"
                        .Columns.Autofit
                    End With
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' In this variant, the alerts and screen-updating switches are set before the final
            ' header-row centring rather than after it.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .cells(1, 1).select
                End With
            Catch ex As Exception

            End Try

            Call EndProgressBar()
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show("Hightest & Lowest Value Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Call EndProgressBar()
            Exit Sub
        End Try
    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

    End Sub

    ''' <summary>
    ''' Maps two-digit month strings "01" to "12" to three-letter names. Any other input, such as
    ''' "7" or "13", is returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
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
    ''' Writes a copy of the reply, minus the lines holding UDF tags, to test_Db.XML under
    ''' pfFolderPath, replacing any earlier copy. A failed write is passed on to the caller, so it
    ''' never loads a missing or earlier copy.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        ' A failed delete is ignored. WriteAllLines below overwrites an existing file anyway, so
        ' any remaining failure surfaces there.
        Try
            Try
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' vbCrLf is listed first so that a CR LF pair splits as one break instead of leaving
            ' an empty line between CR and LF.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim linesList = New List(Of String)(lines)
            For idx = linesList.Count - 1 To 0 Step -1
                ' Any line containing an opening or closing UDF tag is dropped as a whole,
                ' including other markup on that line. Content between a multi-line UDF element's
                ' tag lines is kept.
                If linesList.Item(idx).Contains("<UDF:") Or linesList.Item(idx).Contains("</UDF:") Then
                    linesList.RemoveAt(idx)
                End If
            Next

            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", linesList)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Releases a COM wrapper and then forces a garbage collection. Assigning Nothing clears only
    ''' this ByVal copy, and the caller's variable keeps its reference.
    ''' </summary>
    Private Sub releaseObject1(obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release succeeded, so the collection happens even when obj
            ' was not a COM object.
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Replays the request saved in gReSecFld by an earlier run, under the GFName
    ''' "TopHighLowTrans". It adds no activity log entry and no AutoFilter, and it ends with a
    ''' message box instead of a "No Records Found" sheet when nothing is returned.
    ''' </summary>
    Public Sub Rerun_TopHighTrans()
        Try
            Call STartProgressBar()
            Dim httpsResponse As String = Nothing
            RequestXML = Nothing
            Try
                ' No request is built here. The rerun sends exactly what the last run stored,
                ' including any date TDL it carried.
                RequestXML = gReSecFld
                httpsResponse = Nothing
                httpsResponse = Response_TallyRequest()
                Try
                    httpsResponse = httpsResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            If httpsResponse = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If
            Try
                Dim xmlFile As XmlReader
                Dim doc As XmlDocument = New XmlDocument()
                Try
                    doc.Load(New StringReader(httpsResponse))
                Catch ex As Exception
                    Call GetNewXMLFile(httpsResponse)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim ds As DataSet = New DataSet()
                Dim dt As DataTable = New DataTable()
                ds.ReadXml(New XmlNodeReader(doc))
                dt = ds.Tables(0)
                For i = 0 To dt.Rows.Count - 1
                    GFName = "TopHighLowTrans"
                    Dgv_Display.Rows.Add()
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ds.Tables(2).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ds.Tables(3).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ds.Tables(4).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
                ' Unlike the first-run methods, a parse or read failure here stops the run with a
                ' message and creates no sheet.
                Call EndProgressBar()
                MessageBox.Show("Hightest & Lowest Value Transactions: No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' An empty grid also ends the run before any worksheet is added.
            If Dgv_Display.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show("Hightest & Lowest Value Transactions: No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Dim j As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Sheetnames As String = GFName
            Dim SheetStatus As String
            Try
                SheetStatus = ListOfSheetNames(Sheetnames)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetStatus
            Catch ex As Exception

            End Try
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            For i = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Call Dgv_Display.SelectAll()
                Dim s As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Call Clipboard.SetText(s, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)

            With Globals.ThisAddIn.Application.ActiveSheet
                .Tab.ColorIndex = 33
                .columns.autofit
                .UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                .Rows(2).Select()
                .Application.ActiveWindow.FreezePanes = True
                .cells(1, 1).select
                With .Cells(1, 1)
                    .Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    .EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .EntireRow.font.bold = True
                End With
                .columns.autofit
                For i = 0 To .UsedRange.columns.count - 1
                    .cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        .cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    .cells(1, i + 1).select
                Next i
            End With
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Range("B2:E2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    .cells(1, 1).select
                End With
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            With Globals.ThisAddIn.Application.ActiveSheet
                .cells(1, 1).select
            End With

            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .cells(1, 1).select
                End With
            Catch ex As Exception

            End Try

            ' DisplayAlerts is off before the Delete below, so Excel's delete confirmation prompt
            ' does not appear.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' A1 holds the first grid header written earlier, so this branch runs only when
                ' that cell has become empty by this point.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    ' The sheet is looked up by GFName, not by the name returned from
                    ' ListOfSheetNames that was actually assigned above.
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    Call EndProgressBar()
                    MessageBox.Show("Hightest & Lowest Value Transactions: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception

            End Try

            Call EndProgressBar()
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show("Hightest & Lowest Value Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Call EndProgressBar()
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Rerun counterpart of TopHighTrans1. It replays gReSecFld and names the result
    ''' "TopHighLowTrans_Custom". The dates come from the saved request text, not from
    ''' HighLowStartYear.
    ''' </summary>
    Public Sub Rerun_TopHighTrans1()
        Dim EndYear As String = Nothing
        EndYear = HighLowStartYear + 1
        Try
            Call STartProgressBar()
            Dim httpsResponse As String = Nothing
            RequestXML = Nothing
            Try
                RequestXML = gReSecFld
                httpsResponse = Nothing
                httpsResponse = Response_TallyRequest()
                Try
                    httpsResponse = httpsResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            If httpsResponse = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If
            Try
                Dim xmlFile As XmlReader
                Dim doc As XmlDocument = New XmlDocument()
                Try
                    doc.Load(New StringReader(httpsResponse))
                Catch ex As Exception
                    Call GetNewXMLFile(httpsResponse)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim ds As DataSet = New DataSet()
                Dim dt As DataTable = New DataTable()
                ds.ReadXml(New XmlNodeReader(doc))
                dt = ds.Tables(0)
                For i = 0 To dt.Rows.Count - 1
                    GFName = "TopHighLowTrans_Custom"
                    Dgv_Display.Rows.Add()
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ds.Tables(0).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ds.Tables(1).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ds.Tables(2).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ds.Tables(3).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ds.Tables(4).Rows(i).Item(0)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show("Hightest & Lowest Value Transactions: No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            If Dgv_Display.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show("Hightest & Lowest Value Transactions: No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Dim j As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Sheetnames As String = GFName
            Dim SheetStatus As String
            Try
                SheetStatus = ListOfSheetNames(Sheetnames)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetStatus
            Catch ex As Exception

            End Try
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            For i = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Call Dgv_Display.SelectAll()
                Dim s As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Call Clipboard.SetText(s, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)

            With Globals.ThisAddIn.Application.ActiveSheet
                .Tab.ColorIndex = 33
                .columns.autofit
                .UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                .Rows(2).Select()
                .Application.ActiveWindow.FreezePanes = True
                .cells(1, 1).select
                With .Cells(1, 1)
                    .Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    .EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .EntireRow.font.bold = True
                End With
                .columns.autofit
                For i = 0 To .UsedRange.columns.count - 1
                    .cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        .cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    .cells(1, i + 1).select
                Next i
            End With
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Range("B2:E2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    .cells(1, 1).select
                End With
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            With Globals.ThisAddIn.Application.ActiveSheet
                .cells(1, 1).select
            End With

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' Same empty-A1 check and delete as Rerun_TopHighTrans, with alerts already off so
                ' the delete is not prompted.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    Call EndProgressBar()
                    MessageBox.Show("Hightest & Lowest Value Transactions: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception

            End Try

            ' This centring runs after the possible delete. If the report sheet was removed, it
            ' applies to whichever sheet Excel activated in its place.
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .cells(1, 1).select
                End With
            Catch ex As Exception

            End Try

            Call EndProgressBar()
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show("Hightest & Lowest Value Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Call EndProgressBar()
            Exit Sub
        End Try
    End Sub

End Class
