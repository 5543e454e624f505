' Asks GlobalVariable1.Response_TallyRequest for a receivables summary as XML, stages the records
' in the Dgv_Display grid and writes them to a new, formatted Excel worksheet. Receivable sends a
' fixed request. Receivable1 adds a 1 April to 31 March period built from RecYearStartYear. Both
' store their request in GlobalVariable1.gReSecFld, and Rerun_Receivable and Rerun_Receivable1
' send that stored request again, so one of the first two has to run before a rerun. Every public
' method follows the same path: fetch the response, strip "?" and encoded line breaks, parse it
' (falling back to a UDF-free copy written by GetNewXMLFile), copy five tables into five grid
' columns, paste the grid into the sheet through the clipboard, format it, delete the fallback
' file and close the form. Most Excel and helper calls sit in their own try blocks that ignore
' failures, so a run carries on past a failed step.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The grid Dgv_Display only carries data from the parsed XML to the worksheet. On its normal path,
''' each public method ends by closing this form after the sheet is written.
''' </summary>
Public Class Frm_Receivable
    ''' <summary>
    ''' Start year of the period, held as text. Receivable1 and Rerun_Receivable1 add 1 to it, so it
    ''' must hold a numeric year before either runs. For "2023", Receivable1 requests 01-Apr-2023 to
    ''' 31-Mar-2024. Text that is not a number makes the addition throw, and the method's outer
    ''' catch reports it in a message box.
    ''' </summary>
    Public RecYearStartYear As String = Nothing
    Private Sub Frm_Receivable_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
    Private Sub btn_cancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Maps the two-digit month texts "01" to "12" to three-letter English abbreviations. Any other
    ''' input comes back unchanged: "1" without its leading zero returns "1", and "13" returns "13".
    ''' Nothing matches no branch, because VB compares it as an empty string, so it also comes back
    ''' as is.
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
    ''' Writes the response to test_Db.XML under pfFolderPath without UDF lines, so XML that failed
    ''' to parse can be loaded from that file. A failed write is passed on to the caller.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' The earlier copy is deleted first, and a failed delete is ignored here. If the
                ' file is still locked, the write below throws and the exception reaches the
                ' caller through the rethrow.
                If (System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True) Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Dim TextArr() As String
            ' vbCrLf comes before vbLf and vbCr in the separator list, so a CR LF pair splits as
            ' one break and does not leave an empty line between its two halves.
            ' StringSplitOptions.None keeps blank lines that were already in the text.
            TextArr = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim TextList As New List(Of String)(TextArr)
            ' Walks backward so that RemoveAt never shifts an index still to be visited. A line
            ' containing an opening or closing UDF tag is dropped whole, along with anything else
            ' on that line. For the lines "<A>", "<UDF:X>1</UDF:X>", "</A>", only the middle one
            ' goes.
            For i As Integer = TextList.Count - 1 To 0 Step -1
                If ((TextList(i).Contains("<UDF:")) Or (TextList(i).Contains("</UDF:"))) Then
                    TextList.RemoveAt(i)
                End If
            Next
            ' WriteAllLines replaces any existing file and ends each kept line with a line break.
            ' The callers load this file with XmlDocument.Load right after this method returns.
            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", TextList)
        Catch ex As Exception
            ' Rethrown so the caller never tries to load a file that was not written. The
            ' exception then goes to the caller's enclosing catch around the parse.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Releases the COM wrapper for the worksheet after the paste, then forces a garbage collection
    ''' in Finally whether or not the release failed. obj is passed ByVal, so setting it to Nothing
    ''' clears only this method's copy. The callers reach the sheet afterwards through
    ''' Globals.ThisAddIn.Application.ActiveSheet, not through their ws variable.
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
    ''' <summary>
    ''' Builds the default receivables sheet. It sends a fixed request with no period and fills the
    ''' grid. It writes the activity log unless GlobalVariable1.TCAAT_Rerun_Status is "Yes". It then
    ''' adds, fills and formats a sheet named by passing "Receivables" to ListOfSheetNames, and an
    ''' empty result produces a "No Records Found" sheet. Screen updating is switched off for the
    ''' run; the no-records path and the outer catch turn it back on.
    ''' </summary>
    Public Sub Receivable()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim TResp As String = Nothing
            Dim temp1 As String
            Dim RegX As Regex
            Dim NS As String
            GlobalVariable1.RequestXML = Nothing

            Try
                ' Asks for XML output with EXPLODEFLAG set to Yes. No from or to date is set in
                ' this request, unlike the one Receivable1 builds.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA Receivables Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></DESC></BODY></ENVELOPE>"
                ' Stored in gReSecFld because both rerun methods send whatever this field holds.
                ' The activity log below also copies it into ALgReSecFld.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML


                TResp = Nothing
                ' The call takes no argument, and RequestXML is filled just before it, so keep
                ' these two steps in this order.
                TResp = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every "?" character from the response text before parsing. If the
                    ' call returned Nothing, Replace throws, the catch keeps Nothing, and the
                    ' empty check further down ends the method.
                    TResp = TResp.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failure while fetching the response ends the run here with a message, before
                ' any worksheet is created or any log entry is written.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB string comparison Nothing equals an empty string. A missing response and an
            ' empty one both stop the method here, with no sheet and no message.
            If TResp = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                temp1 = TResp
                ' Encoded line breaks and &quot; entities are removed before parsing, so values
                ' split across lines are joined and quote entities do not reach the grid.
                RegX = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                NS = RegX.Replace(temp1, "")
                TResp = NS
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc = New XmlDocument()
                Try
                    ' The response is parsed from memory first. When that fails, GetNewXMLFile
                    ' writes a copy without UDF lines and this file is loaded instead. If the
                    ' second load or the write fails, control goes to the catch at the end of this
                    ' block. The grid then stays empty, and the method later takes the "No Records
                    ' Found" path.
                    xmlDoc.Load(New IO.StringReader(TResp))
                Catch ex As Exception
                    GetNewXMLFile(TResp)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try


                Dim dsData As New DataSet()
                ' DataSet.ReadXml infers its tables from the element structure of the document.
                ' The loop below relies on row n of tables 0 to 4 belonging to the same record.
                dsData.ReadXml(New XmlNodeReader(xmlDoc))

                Dim selectedTable As New DataTable
                ' Table 0 sets how many grid rows are added. If the DataSet has no tables at all,
                ' Tables(0) throws and the catch below leaves the grid empty.
                selectedTable = dsData.Tables(0)

                For selectedRowIndex As Integer = 0 To selectedTable.Rows.Count - 1
                    GlobalVariable1.GFName = "Receivable"

                    ' Each of the five cells comes from a different table at the same row index,
                    ' each in its own try. A table that is missing or shorter than table 0 leaves
                    ' only that cell empty. If table 0 has three rows and table 3 has two, the
                    ' third grid row has an empty fourth column and its other cells are filled.
                    Dgv_Display.Rows.Add()

                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dsData.Tables(0).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = dsData.Tables(1).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Minus signs are stripped from the third table's value, so "-1,250.00"
                        ' lands in column C as "1,250.00"; column C is later given the Comma
                        ' style. A value with no Replace member, such as DBNull, makes the
                        ' late-bound call throw and leaves the cell empty.
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = dsData.Tables(2).Rows(selectedRowIndex)(0).Replace("-", "")
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = dsData.Tables(3).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = dsData.Tables(4).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
                ' A parse failure only ends the progress bar here. The method still writes the log
                ' and then takes the empty-grid branch when no row was added.
                GlobalVariable1.EndProgressBar()
            End Try

            ' Set again after the loop because the loop assigns it only when table 0 had rows. The
            ' log entry and the sheet name below both read it.
            GlobalVariable1.GFName = "Receivable"
            Try
                ' The activity log is written only when TCAAT_Rerun_Status is not "Yes". Each
                ' workbook detail is read in its own try, so a missing active workbook skips that
                ' one field and logging still goes ahead.
                If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception

                    End Try
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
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
                    ' Runs after every ALgRe and ActivityLog field above is assigned, so it stays
                    ' last in this block.
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try

            ' A worksheet is added in both branches, so even an empty result produces a sheet.
            ' Worksheets.Add puts the new sheet after the active one and activates it, which is
            ' why every later step goes through ActiveSheet.
            If (Dgv_Display.RowCount = 0) Then
                Dim sh = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim tempname As String = GlobalVariable1.GFName & "s"
                ' All of this path shares one try. If the rename or any later step fails, Me.Close
                ' and Exit Sub are skipped, and the method continues into the formatting and
                ' cleanup steps below the If, on a sheet that may hold only A1.
                Try
                    Dim answer = GlobalVariable1.ListOfSheetNames(tempname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = answer
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Leaving here skips the closing steps at the end of the method, so on this
                    ' path they are done here first.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' File.Delete does not throw when the file is absent, so this works whether or
                    ' not the fallback file was written. It does throw when the folder itself is
                    ' missing, which sends control to the catch.
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    Me.Close()
                    Exit Sub
                Catch ex As Exception
                End Try

            Else
                Dim sh = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tempname As String = GlobalVariable1.GFName & "s"
                Try
                    ' ListOfSheetNames receives "Receivables" here. If the call or the rename
                    ' fails, the sheet keeps the default name Excel gave it.
                    Dim answer = GlobalVariable1.ListOfSheetNames(tempname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = answer

                Catch ex As Exception
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 receives the grid's column header texts, one per column from column A. The
                ' paste below starts at row 2, so the headers are kept.
                For y As Integer = 0 To Dgv_Display.Columns.Count() - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, y + 1) = Dgv_Display.Columns(y).HeaderText.ToString()
                Next


                Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missing As Object = System.Reflection.Missing.Value
                With ws
                    .Range("A1", missing).EntireRow.Font.Bold = True
                    ' Header text is left out of the copy because row 1 already holds it.
                    ' SelectAll and GetClipboardContent give the rows as tab-separated Unicode
                    ' text. That text replaces whatever was on the system clipboard, is pasted
                    ' into the selected range, and the clipboard is then emptied.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    Dim oText As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    System.Windows.Forms.Clipboard.SetText(oText, System.Windows.Forms.TextDataFormat.UnicodeText)
                    ' The target runs from A2 to the column ConvertToLetter returns for
                    ' ColumnCount, on row RowCount + 1, one past the grid row count because of the
                    ' header row. With 12 grid rows the end row is 13.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, missing).Select()

                    .Paste()
                    System.Windows.Forms.Clipboard.Clear()
                End With

                releaseObject1(ws)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Row 2 is selected before FreezePanes, so the split falls just above it and the
                ' header row stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()


                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Every used column wider than 80 after autofit is cut to 80 and set to wrap. A
                ' column that autofit to 120 ends at 80 with its text wrapped onto more lines, and
                ' narrower columns keep their autofit width.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

                Next
            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                ' Column C holds the third table's values with their minus signs removed, and the
                ' built-in Comma style is applied to the whole column.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' Selecting a range on row 2 and then its EntireColumn picks whole columns. A and
                ' B are aligned left, and C to E are aligned right.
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
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()
            Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on the single cell A1 applies to the current region around it, which
                ' covers the header row and the pasted block.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' Both run after the data and formatting are on the sheet and before the empty
                ' checks below. They share one try, so a failure in the first skips the second.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try

                ' When A2 to E2 are all empty, the sheet's whole grid, A1:XFD1048576, is cleared
                ' and A1 is set to "No Records Found". Under late binding an empty cell compares
                ' equal to Nothing, and And evaluates all five cells without short-circuiting.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            Try
                ' A second test counts A2 equal to 0 with C2 and D2 empty as no data. An empty A2
                ' also compares equal to 0, so a first row with blank A, C and D clears the sheet
                ' too. Text in A2 that is not numeric makes the comparison with 0 throw, and the
                ' catch leaves the sheet as it is.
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

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' Removes the fallback file from GetNewXMLFile at the end of the run. A failed
                ' delete is ignored, and the form still closes.
                If (System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True) Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Me.Close()
        Catch ex As Exception
            ' Catches any failure not handled by an inner try. The message shows the report title
            ' with the exception text, and screen updating is turned back on.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Outstanding: Net Pending Receivables: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Receivable, but the request is limited to the period from 1 April of
    ''' RecYearStartYear to 31 March of the following year. GFName is "Receivable_Custom", so the
    ''' name passed to ListOfSheetNames is "Receivable_Customs".
    ''' </summary>
    Public Sub Receivable1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim TResp As String = Nothing
            Dim temp1 As String
            Dim RegX As Regex
            Dim NS As String
            GlobalVariable1.RequestXML = Nothing
            Dim ToYear As String = Nothing
            ' RecYearStartYear is text, so VB converts it to a number for the + 1 and turns the
            ' sum back into text: "2023" gives "2024". A non-numeric value throws here, and the
            ' outer catch shows the message.
            ToYear = RecYearStartYear + 1

            Try
                ' The REPORT block with ISMODIFY adds SET lines for SVFROMDATE and SVTODATE, with
                ' the quotes doubled for VB. With "2023" the request carries SVFROMDATE
                ' :"01-Apr-2023" and SVTODATE :"31-Mar-2024". EXPLODEFLAG is not sent here, unlike
                ' in Receivable.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA Receivables Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA Receivables Summary"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & RecYearStartYear & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & ToYear & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ' Saved so that Rerun_Receivable1 can send this exact dated request again.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML


                TResp = Nothing
                TResp = GlobalVariable1.Response_TallyRequest()
                Try
                    TResp = TResp.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' As in Receivable, a response that is Nothing or empty ends the run here without a
            ' sheet or a message.
            If TResp = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                temp1 = TResp
                ' The same four encodings are stripped as in Receivable, so both methods hand the
                ' parser text prepared the same way.
                RegX = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                NS = RegX.Replace(temp1, "")
                TResp = NS
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc = New XmlDocument()
                Try
                    ' The same two-step load as in Receivable: first from memory, then from the
                    ' UDF-free file when the first attempt fails.
                    xmlDoc.Load(New IO.StringReader(TResp))
                Catch ex As Exception
                    GetNewXMLFile(TResp)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try


                Dim dsData As New DataSet()
                dsData.ReadXml(New XmlNodeReader(xmlDoc))

                Dim selectedTable As New DataTable
                selectedTable = dsData.Tables(0)

                For selectedRowIndex As Integer = 0 To selectedTable.Rows.Count - 1
                    ' Only the name differs from Receivable's loop. The five-table column mapping
                    ' is the same in all four public methods, so a change to one needs the same
                    ' change in the other three.
                    GlobalVariable1.GFName = "Receivable_Custom"

                    Dgv_Display.Rows.Add()

                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dsData.Tables(0).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = dsData.Tables(1).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Column C again receives the third table's value with every "-" removed.
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = dsData.Tables(2).Rows(selectedRowIndex)(0).Replace("-", "")
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = dsData.Tables(3).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = dsData.Tables(4).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
            End Try

            GlobalVariable1.GFName = "Receivable_Custom"
            Try
                If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception

                    End Try
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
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
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try

            ' This empty-result branch matches Receivable's, with "Receivable_Customs" as the name
            ' passed for the sheet.
            If (Dgv_Display.RowCount = 0) Then
                Dim sh = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim tempname As String = GlobalVariable1.GFName & "s"
                Try
                    Dim answer = GlobalVariable1.ListOfSheetNames(tempname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = answer
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' This path leaves before the closing steps at the end, so they are done
                    ' here first.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    Me.Close()
                    Exit Sub
                Catch ex As Exception
                End Try

            Else
                Dim sh = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tempname As String = GlobalVariable1.GFName & "s"
                Try
                    Dim answer = GlobalVariable1.ListOfSheetNames(tempname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = answer

                Catch ex As Exception
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                For y As Integer = 0 To Dgv_Display.Columns.Count() - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, y + 1) = Dgv_Display.Columns(y).HeaderText.ToString()
                Next


                Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missing As Object = System.Reflection.Missing.Value
                With ws
                    .Range("A1", missing).EntireRow.Font.Bold = True
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    Dim oText As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    System.Windows.Forms.Clipboard.SetText(oText, System.Windows.Forms.TextDataFormat.UnicodeText)
                    ' The paste target is built from the grid's column count and row count, the
                    ' same way as in Receivable.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, missing).Select()

                    .Paste()
                    System.Windows.Forms.Clipboard.Clear()
                End With

                releaseObject1(ws)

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

                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    ' The same 80-width cap with wrapping as in Receivable, applied to each used
                    ' column.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

                Next
            End If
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

                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try

                ' The same two empty-sheet tests as in Receivable, applied to the dated result.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            Try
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

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()

            Try
                ' Removes the fallback XML file. A failed delete is ignored and the form closes.
                If (System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True) Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Me.Close()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Outstanding: Net Pending Receivables: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Sends the request stored in GlobalVariable1.gReSecFld unchanged, so it depends on that field
    ''' holding a request such as the one Receivable saves. Unlike Receivable, it starts the
    ''' progress bar itself and writes no activity log. It passes GFName to ListOfSheetNames without
    ''' an added "s", and it reports an empty result in a message box instead of building a "No
    ''' Records Found" sheet.
    ''' </summary>
    Public Sub Rerun_Receivable()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            GlobalVariable1.STartProgressBar()
            Dim TResp As String = Nothing
            Dim temp1 As String
            Dim RegX As Regex
            Dim NS As String
            GlobalVariable1.RequestXML = Nothing


            Try
                ' The saved request is sent exactly as stored; nothing here rebuilds or dates it.
                GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                TResp = Nothing
                TResp = GlobalVariable1.Response_TallyRequest()
                Try
                    TResp = TResp.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            If TResp = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                temp1 = TResp
                RegX = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                NS = RegX.Replace(temp1, "")
                TResp = NS
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc = New XmlDocument()
                Try
                    xmlDoc.Load(New IO.StringReader(TResp))
                Catch ex As Exception
                    GetNewXMLFile(TResp)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim dsData As New DataSet()
                dsData.ReadXml(New XmlNodeReader(xmlDoc))

                Dim selectedTable As New DataTable
                selectedTable = dsData.Tables(0)

                For selectedRowIndex As Integer = 0 To selectedTable.Rows.Count - 1
                    GlobalVariable1.GFName = "Receivable"

                    Dgv_Display.Rows.Add()

                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dsData.Tables(0).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = dsData.Tables(1).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = dsData.Tables(2).Rows(selectedRowIndex)(0).Replace("-", "")
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = dsData.Tables(3).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = dsData.Tables(4).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
                ' Here a parse failure is reported as no matching records, and the method ends
                ' before any worksheet is added.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Outstanding: Net Pending Receivables: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' An empty grid also ends the run with a message, so this path never adds a "No
            ' Records Found" sheet.
            If (Dgv_Display.RowCount = 0) Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Outstanding: Net Pending Receivables: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Dim sh = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' After the loop GFName is "Receivable". No "s" is appended here, so the name passed
            ' differs from the one Receivable passes.
            Dim tempname As String = GlobalVariable1.GFName
            Try
                Dim answer = GlobalVariable1.ListOfSheetNames(tempname)
                Globals.ThisAddIn.Application.ActiveSheet.Name = answer

            Catch ex As Exception
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            For y As Integer = 0 To Dgv_Display.Columns.Count() - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, y + 1) = Dgv_Display.Columns(y).HeaderText.ToString()
            Next

            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            With ws
                .Range("A1", missing).EntireRow.Font.Bold = True


                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim oText As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(oText, System.Windows.Forms.TextDataFormat.UnicodeText)

                ' The paste range is built as in Receivable: from A2 to the grid's last column, on
                ' row RowCount + 1.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, missing).Select()
                .Paste()
                System.Windows.Forms.Clipboard.Clear()
            End With

            releaseObject1(ws)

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

            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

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
            GlobalVariable1.EndProgressBar()

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Alerts are switched off so the worksheet deletion below goes ahead without Excel's
            ' confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' vbEmpty is 0, and an empty cell compares equal to it under late binding. So if
                ' A1 is blank after the two calls above, the sheet named GFName is deleted and "No
                ' Records Found" is shown. If no sheet has exactly that name, Worksheets(...)
                ' throws and the catch skips the message.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete()
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Outstanding: Net Pending Receivables: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try
            Try
                If (System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True) Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Me.Close()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Outstanding: Net Pending Receivables: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub
    ''' <summary>
    ''' Rerun counterpart of Receivable1. It resends gReSecFld as stored, so the period comes from
    ''' the request saved earlier, not from the current RecYearStartYear. An empty result is
    ''' reported in a message box.
    ''' </summary>
    Public Sub Rerun_Receivable1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            GlobalVariable1.STartProgressBar()
            Dim TResp As String = Nothing
            Dim temp1 As String
            Dim RegX As Regex
            Dim NS As String
            GlobalVariable1.RequestXML = Nothing
            Dim ToYear As String = Nothing
            ' RecYearStartYear still goes through the + 1 conversion here. Non-numeric text throws
            ' and ends the run in the outer catch before any request is sent.
            ToYear = RecYearStartYear + 1
            Try
                GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                TResp = Nothing
                TResp = GlobalVariable1.Response_TallyRequest()
                Try
                    TResp = TResp.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            If TResp = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                temp1 = TResp
                RegX = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                NS = RegX.Replace(temp1, "")
                TResp = NS
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc = New XmlDocument()
                Try
                    xmlDoc.Load(New IO.StringReader(TResp))
                Catch ex As Exception
                    GetNewXMLFile(TResp)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim dsData As New DataSet()
                dsData.ReadXml(New XmlNodeReader(xmlDoc))

                Dim selectedTable As New DataTable
                selectedTable = dsData.Tables(0)

                For selectedRowIndex As Integer = 0 To selectedTable.Rows.Count - 1
                    ' Rows are tagged "Receivable_Custom", and that name also becomes the sheet
                    ' name passed to ListOfSheetNames below.
                    GlobalVariable1.GFName = "Receivable_Custom"

                    Dgv_Display.Rows.Add()

                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dsData.Tables(0).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = dsData.Tables(1).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = dsData.Tables(2).Rows(selectedRowIndex)(0).Replace("-", "")
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = dsData.Tables(3).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                    Try
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = dsData.Tables(4).Rows(selectedRowIndex)(0)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
                ' A parse failure ends the run with a message before any sheet is added, as in
                ' Rerun_Receivable.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Outstanding: Net Pending Receivables: No Recoeds meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            If (Dgv_Display.RowCount = 0) Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Outstanding: Net Pending Receivables: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Dim sh = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim tempname As String = GlobalVariable1.GFName
            Try
                Dim answer = GlobalVariable1.ListOfSheetNames(tempname)
                Globals.ThisAddIn.Application.ActiveSheet.Name = answer

            Catch ex As Exception
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            For y As Integer = 0 To Dgv_Display.Columns.Count() - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, y + 1) = Dgv_Display.Columns(y).HeaderText.ToString()
            Next

            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            With ws
                .Range("A1", missing).EntireRow.Font.Bold = True


                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim oText As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(oText, System.Windows.Forms.TextDataFormat.UnicodeText)

                ' The paste target is built from the grid's column and row counts, with row
                ' RowCount + 1 as the last row.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, missing).Select()
                .Paste()
                System.Windows.Forms.Clipboard.Clear()
            End With

            releaseObject1(ws)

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

            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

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
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' The same blank-A1 test as in Rerun_Receivable: the sheet named GFName, here
                ' "Receivable_Custom", is deleted and a message shown. A missing sheet of that
                ' name makes the call throw, and the catch skips the message.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete()
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Outstanding: Net Pending Receivables: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()
            Try
                If (System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True) Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Me.Close()
        Catch ex As Exception
            ' Catches failures not handled by an inner try. The message shows the exception text,
            ' and screen updating is turned back on.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Outstanding: Net Pending Receivables: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub
End Class
