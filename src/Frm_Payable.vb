' Requests a payables summary export as XML, parses the reply into a DataSet, copies it row by row
' into the Dgv_Display grid, and pastes that grid into a new Excel worksheet, which is then
' formatted. Payable and Payable1 build the request envelope themselves and store it in gReSecFld.
' Payable1 also adds an April-to-March period taken from PayableStartYear. Rerun_Payable and
' Rerun_Payable1 send whatever gReSecFld holds, so a rerun repeats the earlier request exactly.
' All paths share module-level state (RequestXML, gReSecFld, GFName, pfFolderPath), and a
' completed run deletes the scratch file test_Db.XML and closes the form.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Hosts Dgv_Display, the staging grid each run appends to. The fill loops write cells 0 to 4 of
''' every new row, and Payable and Payable1 sort on a column named Col_Date, so the grid needs those
''' columns. Rows are only ever added in this class; nothing here clears the grid.
''' </summary>
Public Class Frm_Payable
    ''' <summary>
    ''' Starting year of the April-to-March period used by Payable1 and Rerun_Payable1. It must read
    ''' as a number, because both add 1 to it: "2023" yields the period 01-Apr-2023 to 31-Mar-2024.
    ''' </summary>
    Public PayableStartYear As String = Nothing
    ''' <summary>
    ''' Maps a two-digit month string to its three-letter name by exact string comparison. "03"
    ''' gives "Mar", while "3" or "13" matches no branch and comes back unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            End If
            If Num = "02" Then
                Return "Feb"
            End If
            If Num = "03" Then
                Return "Mar"
            End If
            If Num = "04" Then
                Return "Apr"
            End If
            If Num = "05" Then
                Return "May"
            End If
            If Num = "06" Then
                Return "Jun"
            End If
            If Num = "07" Then
                Return "Jul"
            End If
            If Num = "08" Then
                Return "Aug"
            End If
            If Num = "09" Then
                Return "Sep"
            End If
            If Num = "10" Then
                Return "Oct"
            End If
            If Num = "11" Then
                Return "Nov"
            End If
            If Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception
        End Try

        ' Reached only when no branch matched; the input is handed back as it came.
        Return Num
    End Function
    ''' <summary>
    ''' Fallback for a reply that XmlDocument refused to parse. It writes the reply to test_Db.XML
    ''' under pfFolderPath with every line that mentions a UDF: element tag removed, so the caller
    ''' can load that file instead.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' Any earlier copy is removed first; a failed delete is ignored. A failed write
                ' reaches the caller, so its Load never reads an older file.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' vbCrLf is listed first, so a CR/LF pair splits once rather than leaving an empty
            ' piece between the CR and the LF. StringSplitOptions.None keeps genuinely blank lines
            ' in place.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim MyArray As New List(Of String)(lines)
            ' Walking from the last index down means RemoveAt only shifts lines already visited,
            ' so no line is skipped. For the lines "<A>", "<UDF:X>1</UDF:X>", "</A>", the middle
            ' one is dropped and the file keeps "<A>" and "</A>".
            For RowIndex As Integer = MyArray.Count - 1 To 0 Step -1
                ' The match is per whole line, so any other markup or text sharing a line with a
                ' UDF: tag is dropped along with it.
                If (MyArray(RowIndex).Contains("<UDF:") = True) Or (MyArray(RowIndex).Contains("</UDF:") = True) Then
                    MyArray.RemoveAt(RowIndex)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", MyArray)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Releases the worksheet's COM wrapper and then forces a collection. GC.Collect sits in
    ''' Finally, so it runs even when ReleaseComObject throws, for example when the argument is not
    ''' a COM object.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub Frm_Payable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
    ''' <summary>
    ''' Full run that sets no report period in the request. It builds the request, fetches and
    ''' parses the reply, fills the grid, logs the run unless it is a rerun, and writes the
    ''' worksheet. A failed request shows a message, while a parse failure or an empty reply ends
    ''' the run silently.
    ''' </summary>
    Public Sub Payable()
        ' Screen updating stays off for the whole run; the completed path and the outer Catch turn
        ' it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim ledgerstrdata As String = Nothing
        Try
            Try
                RequestXML = Nothing
                ' The envelope names the report TNetSA Payables Summary, sets EXPLODEFLAG and asks
                ' for XML as the export format. It carries no date range, unlike the one built in
                ' Payable1.
                RequestXML = "<ENVELOPE>" &
                                "<HEADER> " &
                               "<VERSION>1</VERSION> " &
                                "<TALLYREQUEST>Export</TALLYREQUEST> " &
                                "<TYPE>DATA</TYPE> " &
                                "<ID>TNetSA Payables Summary</ID> " &
                            "</HEADER> " &
                           "<BODY> " &
                                "<DESC> " &
                                    "<STATICVARIABLES> " &
                                        "<EXPLODEFLAG>Yes</EXPLODEFLAG> " &
                                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT> " &
                                    "</STATICVARIABLES> " &
                                "</DESC> " &
                            "</BODY> " &
                        "</ENVELOPE>"
                ' The envelope is kept in gReSecFld so Rerun_Payable can send the identical
                ' request later. The same text is also copied into the activity-log fields below.
                gReSecFld = RequestXML
                ledgerstrdata = Nothing
                ' RequestXML is filled before this call, and the returned text is treated as the
                ' XML reply. A Nothing result makes the Replace below throw; that Replace's own
                ' Try swallows the error, leaving Nothing for the check further down.
                ledgerstrdata = Response_TallyRequest()
                Try
                    ' Every ? character is stripped, in markup and in field values alike.
                    ledgerstrdata = ledgerstrdata.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Only a failure of the request call itself reaches this Catch, because the
                ' Replace and HttpReplace calls each have their own Try.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB, a string compared with = Nothing is true for both Nothing and "", so an empty
            ' reply also ends the run here, without a message.
            If (ledgerstrdata = Nothing) Then
                EndProgressBar()
                Exit Sub
            End If
            Dim strXmlwithbreaks As String
            Try
                strXmlwithbreaks = ledgerstrdata
                ' Removes encoded CR/LF pairs, lone CRs or LFs, and &quot; entities outright.
                ' Quoted text loses its quotes, and multi-line values are joined without a space.
                Dim regexPattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String
                result = regexPattern.Replace(strXmlwithbreaks, "")
                ledgerstrdata = result
            Catch ex As Exception
            End Try
            Try
                ' Parsing from the string is tried first. Only if that throws is the UDF-filtered
                ' copy written to disk and loaded. If the filtered copy is still not valid XML,
                ' the second Load throws to the Catch further down, which ends the run.
                Dim Excelxmldoc As New XmlDocument
                Try
                    Excelxmldoc.Load(New StringReader(ledgerstrdata))
                Catch ex As Exception
                    GetNewXMLFile(ledgerstrdata)
                    Excelxmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim ledgerds As New DataSet
                ' ReadXml on a node reader infers tables from the document's element structure.
                ' The loop below assumes the inferred tables line up row by row by index.
                ledgerds.ReadXml(New XmlNodeReader(Excelxmldoc))

                Dim tableExcel As DataTable
                tableExcel = New DataTable()
                ' tableExcel only supplies the row count; the cell values are read from
                ' ledgerds.Tables directly.
                tableExcel = ledgerds.Tables(0)

                ' Grid row i takes the first column of row i from tables 0 to 4, in that order.
                ' For i = 2, cells 0 to 4 come from Tables(0..4).Rows(2).Item(0). The row count
                ' comes from table 0 alone, so a missing or shorter table simply leaves its cell
                ' empty, because each assignment swallows its own error.
                For rowindex As Integer = 0 To tableExcel.Rows.Count - 1
                    ' Set on every pass, but replaced by "Payables" after the loop; that later
                    ' value is the one the log and the sheet name use.
                    GFName = "Payable"
                    Dgv_Display.Rows().Add()
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ledgerds.Tables(0).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ledgerds.Tables(1).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Minus signs are removed, so "-1500.00" is shown as "1500.00". A DBNull
                        ' value has no Replace, so the late-bound call fails and the cell stays
                        ' empty.
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ledgerds.Tables(2).Rows(rowindex).Item(0).Replace("-", "")
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ledgerds.Tables(3).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ledgerds.Tables(4).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try

                Next
            Catch ex As Exception
                ' Reached when the XML cannot be loaded even from the filtered file, or when the
                ' DataSet has no tables. The run ends without a message and the form stays open.
                EndProgressBar()
                Exit Sub
            End Try

            GFName = "Payables"

            Try
                ' On a rerun the activity-log block is skipped. Otherwise the run is logged once
                ' through TCAAT_AddTo_Table(1), after the log fields are filled from the current
                ' request and the active workbook.
                If (TCAAT_Rerun_Status = "Yes") Then
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ALgReActualFuncName = GFName
                    ' gReFirstFld is not set anywhere in this class; whatever value it already
                    ' holds is copied as is.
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
                End If

            Catch ex As Exception

            End Try
            ' With no rows, the run still adds a sheet holding a bold "No Records Found" in A1 and
            ' stops before the grid copy. On this path the form stays open and the scratch file is
            ' kept.
            If (Dgv_Display.RowCount = 0) Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                Globals.ThisAddIn.Application.ActiveSheet.name = GFName
                Dim workbookname As String = GFName
                Try
                    Dim worksheetName As String = ListOfSheetNames(workbookname)
                    Globals.ThisAddIn.Application.ActiveSheet.name = worksheetName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Catch ex As Exception
                End Try
                Exit Sub
            End If
            ' Worksheets.Add makes the new sheet the active one, so every ActiveSheet call that
            ' follows targets it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
            ' The sheet is renamed twice: first to GFName, then to the result of
            ' ListOfSheetNames(GFName). If that call throws, the sheet keeps the name GFName.
            Globals.ThisAddIn.Application.ActiveSheet.name = GFName
            Dim WrkbName As String = GFName
            Try
                Dim WrksName As String = ListOfSheetNames(WrkbName)
                Globals.ThisAddIn.Application.ActiveSheet.name = WrksName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Grid header texts go into row 1, with grid column c going to sheet column c + 1.
            For c As Integer = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = Dgv_Display.Columns(c).HeaderText.ToString
            Next
            Dim ws As Object, ro As Object
            ws = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value, passed as the second Range argument, stands for an omitted parameter
            ' in the late-bound COM call.
            ro = Missing.Value
            With ws 'Copy Grid and Paste in excel within row and column format
                .Range("A1", ro).EntireRow.Font.Bold = True
                Dim oldClip As String
                ' The grid is sorted on Col_Date, descending, before the copy, so the sheet shows
                ' the sorted order. That column must exist; otherwise Sort receives Nothing and
                ' throws to the outer Catch.
                Call Dgv_Display.Sort(Dgv_Display.Columns("Col_Date"), System.ComponentModel.ListSortDirection.Descending)
                ' Without header text the copied block is data only, which fits a paste target
                ' that starts at A2, under the headers written above.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Call Dgv_Display.SelectAll()
                ' SelectAll followed by GetClipboardContent yields the rows as tab-separated
                ' Unicode text, which Excel splits into cells on paste.
                oldClip = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(oldClip, TextDataFormat.UnicodeText)
                ' The target runs from A2 to the last grid column on row RowCount + 1; with 10
                ' grid rows it ends on row 11. The + binds tighter than &, so the row number is
                ' computed before it is joined.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, ro).Select()
                ws.Paste()
                ' The clipboard is left empty after the paste.
                Clipboard.Clear()

                .Tab.ColorIndex = 33
                .columns.autofit()
                .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes the header row above it.
                .Rows(2).Select()
                .Application.ActiveWindow.FreezePanes = True
                .cells(1, 1).select()
                .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .cells(1, 1).EntireRow.font.bold = True
                .columns.autofit()
                ' Each used column still wider than 80 after AutoFit is cut to 80 and set to wrap
                ' text, so long text grows the row height instead of the width. Narrower columns
                ' keep their fitted width.
                For ColInd As Integer = 0 To .UsedRange.columns.count - 1
                    .cells(1, ColInd + 1).entirecolumn.select()
                    If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        .cells(1, ColInd + 1).entirecolumn.WrapText = True
                    End If
                    .cells(1, ColInd + 1).select()
                Next
            End With
            'release com Object
            releaseObject1(ws)
            ' From here on, the sheet is reached afresh through ActiveSheet rather than through
            ' the released wrapper.
            ws = Nothing
            Try
                ' Column C receives the third grid column, the one whose minus signs were
                ' stripped, and gets the built-in Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' A and B are left aligned and C to E right aligned over whole columns, header
                ' cells included.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 applies to the contiguous block around it, which gives the
                    ' header row its filter buttons.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    ' Both calls run after the data is on the sheet, and an exception in the first
                    ' one skips the second.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' If A2 to E2 are all empty after the paste, the whole sheet (A1:XFD1048576)
                    ' is cleared and only "No Records Found" remains in A1.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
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
            Try
                ' A second emptiness test: a first data row whose A2 equals 0, with C2 and D2
                ' empty, is treated as no data and cleared the same way.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' This runs last so that row 1 ends up centered, after the column-wide alignments
                ' above also touched the header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            EndProgressBar()
            ' DisplayAlerts and ScreenUpdating are turned back on before the run ends.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Try
                ' The scratch file written by GetNewXMLFile is removed only on this completed
                ' path. A run that exits earlier leaves it behind, and the next GetNewXMLFile call
                ' deletes it before writing.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' The form closes only on the completed path; the outer Catch leaves it open.
            Me.Close()
        Catch ex As Exception
            EndProgressBar()
            ' Any exception not handled closer, such as a failed sheet rename or a missing
            ' Col_Date column, lands here. ScreenUpdating is restored, but the form is not closed.
            MessageBox.Show("Outstanding: Net Pending Payables: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as Payable, but the request limits the report to the year from 1 April of
    ''' PayableStartYear to 31 March of the next year. Grid rows are tagged Payables_Custom while
    ''' filling, and any outer failure shows fixed text instead of the exception message.
    ''' </summary>
    Public Sub Payable1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim TDate As String = Nothing
        Dim ledgerstrdata As String = Nothing
        Try
            Try
                ' PayableStartYear + 1 is numeric addition, because VB converts the string to a
                ' number: "2023" gives 2024, stored back as "2024". Text that is not a number
                ' throws here, inside the inner Try, so it is reported as a connection error.
                TDate = PayableStartYear + 1
                ledgerstrdata = Nothing
                RequestXML = Nothing
                ' The TDL block modifies the report by setting SVFROMDATE and SVTODATE. With
                ' PayableStartYear "2023" they read 01-Apr-2023 and 31-Mar-2024.
                RequestXML = "<ENVELOPE>" &
                                "<HEADER> " &
                               "<VERSION>1</VERSION> " &
                                "<TALLYREQUEST>Export</TALLYREQUEST> " &
                                "<TYPE>DATA</TYPE> " &
                                "<ID>TNetSA Payables Summary</ID> " &
                            "</HEADER> " &
                           "<BODY> " &
                                "<DESC> " &
                                    "<STATICVARIABLES> " &
                                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT> " &
                                    "</STATICVARIABLES> " &
                                    "<TDL> " &
                                        "<TDLMESSAGE> " &
                                            "<REPORT NAME=""TNetSA Payables Summary"" ISMODIFY=""Yes""> " &
                                               "<ADD> SET: SVFROMDATE :""01-Apr-" & PayableStartYear & """</ADD> " &
                                                 "<ADD> SET: SVTODATE :""31-Mar-" & TDate & """</ADD> " &
                                            "</REPORT> " &
                                        "</TDLMESSAGE> " &
                                    "</TDL> " &
                                "</DESC> " &
                            "</BODY> " &
                        "</ENVELOPE>"
                ' The envelope is stored with its dates already written in, so Rerun_Payable1
                ' repeats this exact period whatever PayableStartYear holds at rerun time.
                gReSecFld = RequestXML
                ledgerstrdata = Nothing
                ledgerstrdata = Response_TallyRequest()
                Try
                    ledgerstrdata = ledgerstrdata.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' An empty or Nothing reply ends the run here without a message, as in Payable.
            If (ledgerstrdata = Nothing) Then
                EndProgressBar()
                Exit Sub
            End If
            Dim strXmlwithbreaks As String
            Try
                strXmlwithbreaks = ledgerstrdata
                Dim regexPattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String
                result = regexPattern.Replace(strXmlwithbreaks, "")
                ledgerstrdata = result
            Catch ex As Exception
            End Try
            Try
                Dim Excelxmldoc As New XmlDocument
                Try
                    Excelxmldoc.Load(New StringReader(ledgerstrdata))
                Catch ex As Exception
                    GetNewXMLFile(ledgerstrdata)
                    Excelxmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim ledgerds As New DataSet
                ledgerds.ReadXml(New XmlNodeReader(Excelxmldoc))

                Dim tableExcel As DataTable
                tableExcel = New DataTable()
                tableExcel = ledgerds.Tables(0)

                For rowindex As Integer = 0 To tableExcel.Rows.Count - 1
                    ' Overwritten by "Payables" after the loop, so the log entry and the sheet
                    ' name match Payable's.
                    GFName = "Payables_Custom"
                    Dgv_Display.Rows().Add()
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ledgerds.Tables(0).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ledgerds.Tables(1).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ledgerds.Tables(2).Rows(rowindex).Item(0).Replace("-", "")
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ledgerds.Tables(3).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ledgerds.Tables(4).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try

                Next
            Catch ex As Exception
                EndProgressBar()
                Exit Sub
            End Try
            GFName = "Payables"

            Try
                ' Logging works as in Payable; here gReSecFld includes the date range, and that
                ' text goes into ALgReSecFld.
                If (TCAAT_Rerun_Status = "Yes") Then
                Else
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
                End If

            Catch ex As Exception

            End Try
            ' With an empty grid, the same placeholder sheet as in Payable is added, named from
            ' "Payables".
            If (Dgv_Display.RowCount = 0) Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                Globals.ThisAddIn.Application.ActiveSheet.name = GFName
                Dim workbookname As String = GFName
                Try
                    Dim worksheetName As String = ListOfSheetNames(workbookname)
                    Globals.ThisAddIn.Application.ActiveSheet.name = worksheetName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Catch ex As Exception
                End Try
                Exit Sub
            End If
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
            Globals.ThisAddIn.Application.ActiveSheet.name = GFName
            Dim WrkbName As String = GFName
            Try
                Dim WrksName As String = ListOfSheetNames(WrkbName)
                Globals.ThisAddIn.Application.ActiveSheet.name = WrksName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            For c As Integer = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = Dgv_Display.Columns(c).HeaderText.ToString
            Next
            Dim ws As Object, ro As Object
            ws = Globals.ThisAddIn.Application.ActiveSheet
            ro = Missing.Value
            With ws 'Copy Grid and Paste in excel within row and column format
                .Range("A1", ro).EntireRow.Font.Bold = True
                Dim oldClip As String
                ' The sort is newest first on Col_Date, as in Payable; the rerun methods skip this
                ' sort and copy rows in reply order.
                Call Dgv_Display.Sort(Dgv_Display.Columns("Col_Date"), System.ComponentModel.ListSortDirection.Descending)

                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Call Dgv_Display.SelectAll()
                oldClip = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(oldClip, TextDataFormat.UnicodeText)
                ' The range ends on row RowCount + 1 because row 1 already holds the headers.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, ro).Select()
                ws.Paste()
                Clipboard.Clear()

                .Tab.ColorIndex = 33
                .columns.autofit()
                .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .Rows(2).Select()
                .Application.ActiveWindow.FreezePanes = True
                .cells(1, 1).select()
                .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .cells(1, 1).EntireRow.font.bold = True
                .columns.autofit()
                For ColInd As Integer = 0 To .UsedRange.columns.count - 1
                    .cells(1, ColInd + 1).entirecolumn.select()
                    If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        .cells(1, ColInd + 1).entirecolumn.WrapText = True
                    End If
                    .cells(1, ColInd + 1).select()
                Next
            End With
            'release com Object
            releaseObject1(ws)
            ws = Nothing
            Try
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
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' The same A2-to-E2 emptiness test as in Payable; a match clears the sheet down to
                ' a single "No Records Found".
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            Try
                ' A2 equal to 0 with C2 and D2 empty counts as no data here too.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = 0) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Row 1 is centered again after the column-wide left and right alignments above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Try
                ' The scratch file is removed only when the run gets this far.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Me.Close()
        Catch ex As Exception
            EndProgressBar()
            ' Every exception reaching this Catch shows the same fixed text; ex.Message is not
            ' used.
            MessageBox.Show("Outstanding: Net Pending Payables: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub
    ''' <summary>
    ''' Replays the envelope saved in gReSecFld by an earlier Payable run, fills the grid the same
    ''' way and writes a new sheet placed after the active one. It never writes the activity log and
    ''' shows a message when nothing parses or no rows arrive. It deletes the sheet named GFName
    ''' again if A1 of the active sheet is empty at the end.
    ''' </summary>
    Public Sub Rerun_Payable()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' STartProgressBar is called here, unlike in Payable and Payable1, and every exit path
            ' below calls EndProgressBar.
            STartProgressBar()
            Dim ledgerstrdata As String = Nothing
            RequestXML = Nothing
            Try
                ' gReSecFld must already hold a complete envelope from an earlier run; it is sent
                ' unchanged.
                RequestXML = gReSecFld
                ledgerstrdata = Nothing
                ledgerstrdata = Response_TallyRequest()
                Try
                    ledgerstrdata = ledgerstrdata.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Nothing and "" both end the run here without a message.
            If ledgerstrdata = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Dim strXmlwithbreaks As String
            Try
                strXmlwithbreaks = ledgerstrdata
                Dim regexPattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String
                result = regexPattern.Replace(strXmlwithbreaks, "")
                ledgerstrdata = result
            Catch ex As Exception
            End Try

            Try
                Dim Excelxmldoc As New XmlDocument
                Try
                    Excelxmldoc.Load(New StringReader(ledgerstrdata))
                Catch ex As Exception
                    GetNewXMLFile(ledgerstrdata)
                    Excelxmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim ledgerds As New DataSet
                ledgerds.ReadXml(New XmlNodeReader(Excelxmldoc))
                Dim tableExcel As DataTable
                tableExcel = New DataTable()
                tableExcel = ledgerds.Tables(0)
                For rowindex As Integer = 0 To tableExcel.Rows.Count - 1
                    ' GFName becomes "Payables" only if at least one row arrives; with none, the
                    ' method exits below before using it.
                    GFName = "Payables"
                    Dgv_Display.Rows().Add()
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ledgerds.Tables(0).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ledgerds.Tables(1).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ledgerds.Tables(2).Rows(rowindex).Item(0).Replace("-", "")
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ledgerds.Tables(3).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ledgerds.Tables(4).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try

                Next
            Catch ex As Exception
                ' Any parse or table failure is reported as no matching records.
                EndProgressBar()
                MessageBox.Show("Outstanding: Net Pending Payables: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' Unlike the first-run methods, an empty grid adds no placeholder sheet; only a
            ' message is shown.
            If (Dgv_Display.RowCount = 0) Then
                EndProgressBar()
                MessageBox.Show("Outstanding: Net Pending Payables: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The new sheet is inserted right after the sheet that was active and named only from
            ' ListOfSheetNames(GFName). If that call fails, the sheet keeps Excel's default name.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim WrkbName As String = GFName
            Try
                Dim WrksName As String = ListOfSheetNames(WrkbName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = WrksName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            For c As Integer = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = Dgv_Display.Columns(c).HeaderText.ToString
            Next
            Dim ws As Object, ro As Object
            ws = Globals.ThisAddIn.Application.ActiveSheet
            ro = Missing.Value
            ' There is no sort on this path, so rows reach the sheet in the order the reply listed
            ' them.
            With ws 'Copy Grid and Paste in excel within row and column format
                .Range("A1", ro).EntireRow.Font.Bold = True
                Dim oldClip As String
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Call Dgv_Display.SelectAll()
                oldClip = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(oldClip, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, ro).Select()
                ' Paste is called through the With block on ws, which is still live at this point.
                .Paste()
                Clipboard.Clear()
            End With
            'release com Object
            releaseObject1(ws)
            ' ws has been released, so the formatting from here on goes through ActiveSheet, which
            ' returns a fresh reference; ws itself is not touched again.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' ColInd is declared As Object, so ColInd + 1 is late-bound arithmetic; otherwise the
            ' loop caps wide columns at 80 just as in Payable.
            For ColInd As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColInd + 1).entirecolumn.select()
                If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColInd + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColInd + 1).select()
            Next
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' Column naming runs inside the alignment Try, so a failed alignment step skips
                ' the header and sheet-name harmonising as well.
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            EndProgressBar()
            ' With DisplayAlerts off, Worksheets(GFName).Delete runs without Excel's confirmation
            ' prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' vbEmpty is 0, so this matches an empty A1 and also an A1 holding 0. The sheet
                ' named GFName is then deleted and a message shown, and the form still closes
                ' further down.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty) Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    EndProgressBar()
                    MessageBox.Show("Outstanding: Net Pending Payables: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try
            ' Both flags are restored after the check, whichever branch ran.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Try
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Me.Close()
        Catch ex As Exception
            EndProgressBar()
            ' Shows the exception text; ScreenUpdating is restored, but the form stays open.
            MessageBox.Show("Outstanding: Net Pending Payables: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try

    End Sub
    ''' <summary>
    ''' Rerun counterpart of Payable1: it sends the saved envelope, whose date range was fixed when
    ''' that envelope was built, and fills the grid under the name Payables_Custom. It writes and
    ''' checks the sheet as Rerun_Payable does, with the alignment, Comma style and naming steps run
    ''' as separate Try blocks.
    ''' </summary>
    Public Sub Rerun_Payable1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            STartProgressBar()
            Dim TDate As String = Nothing
            ' This conversion runs outside the inner Try, so a PayableStartYear that is not
            ' numeric ends in the outer Catch with its fixed message.
            TDate = PayableStartYear + 1
            Dim ledgerstrdata As String = Nothing
            RequestXML = Nothing
            Try
                ' gReSecFld carries the dates chosen when Payable1 built it; changing
                ' PayableStartYear afterwards does not change what is sent.
                RequestXML = gReSecFld
                ledgerstrdata = Nothing
                ledgerstrdata = Response_TallyRequest()
                Try
                    ledgerstrdata = ledgerstrdata.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' An empty or Nothing reply ends the run here after stopping the progress bar, with no
            ' message.
            If ledgerstrdata = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Dim strXmlwithbreaks As String
            Try
                strXmlwithbreaks = ledgerstrdata
                Dim regexPattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String
                result = regexPattern.Replace(strXmlwithbreaks, "")
                ledgerstrdata = result
            Catch ex As Exception
            End Try

            Try
                Dim Excelxmldoc As New XmlDocument
                Try
                    Excelxmldoc.Load(New StringReader(ledgerstrdata))
                Catch ex As Exception
                    GetNewXMLFile(ledgerstrdata)
                    Excelxmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim ledgerds As New DataSet
                ledgerds.ReadXml(New XmlNodeReader(Excelxmldoc))
                Dim tableExcel As DataTable
                tableExcel = New DataTable()
                tableExcel = ledgerds.Tables(0)
                For rowindex As Integer = 0 To tableExcel.Rows.Count - 1
                    ' GFName becomes "Payables_Custom" and is not reset after the loop, so the
                    ' sheet name and the delete check below both use it.
                    GFName = "Payables_Custom"
                    Dgv_Display.Rows().Add()
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ledgerds.Tables(0).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ledgerds.Tables(1).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ledgerds.Tables(2).Rows(rowindex).Item(0).Replace("-", "")
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ledgerds.Tables(3).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ledgerds.Tables(4).Rows(rowindex).Item(0)
                    Catch ex As Exception

                    End Try

                Next
            Catch ex As Exception
                ' Parse or table failures are reported with the same text as an empty result.
                EndProgressBar()
                MessageBox.Show("Outstanding: Net Pending Payables: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            If (Dgv_Display.RowCount = 0) Then
                EndProgressBar()
                MessageBox.Show("Outstanding: Net Pending Payables: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The new sheet goes right after the active one, as in Rerun_Payable.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim WrkbName As String = GFName
            Try
                Dim WrksName As String = ListOfSheetNames(WrkbName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = WrksName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            For c As Integer = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = Dgv_Display.Columns(c).HeaderText.ToString
            Next

            Dim ws As Object, ro As Object
            ws = Globals.ThisAddIn.Application.ActiveSheet
            ro = Missing.Value
            With ws 'Copy Grid and Paste in excel within row and column format
                .Range("A1", ro).EntireRow.Font.Bold = True
                Dim oldClip As String
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Call Dgv_Display.SelectAll()
                oldClip = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(oldClip, TextDataFormat.UnicodeText)
                ' The paste range is sized from the grid: RowCount + 1 rows down, because the
                ' header occupies row 1.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, ro).Select()
                .Paste()
                Clipboard.Clear()
            End With
            'release com Object
            releaseObject1(ws)
            ' The released ws is not used again; all formatting goes through ActiveSheet.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Wide columns are capped at 80 and wrapped, as in the other methods; ColInd is
            ' late-bound here as well.
            For ColInd As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColInd + 1).entirecolumn.select()
                If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColInd + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColInd + 1).select()
            Next
            Try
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
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            ' Here harmonising has its own Try, so it still runs when the alignment block fails.
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' An empty A1, or one equal to 0, deletes the sheet named Payables_Custom and
                ' shows No Records Found. The rest of the method, including closing the form,
                ' still runs afterwards.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty) Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    EndProgressBar()
                    MessageBox.Show("Outstanding: Net Pending Payables: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try
            Try
                ' Row 1 is centered again after the column-wide alignments.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Try
                ' The scratch file is removed only when the run gets this far.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Me.Close()
        Catch ex As Exception
            EndProgressBar()
            ' All exceptions reaching here show the same fixed text; ex.Message is not used.
            MessageBox.Show("Outstanding: Net Pending Payables: No Records mee the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub
End Class
