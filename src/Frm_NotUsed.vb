' Builds an accounts-not-used report in Excel from ledger data that Tally returns as XML. NotUsed
' and NotUsed1 compose a Trial Balance export request, with NotUsed1 adding a date range built
' from NotusedStartYear. Each stores the request in GlobalVariable1.gReSecFld, sets RequestXML and
' calls Response_TallyRequest; Rerun_NotUsed and Rerun_NotUsed1 resend the stored gReSecFld
' instead of building a request. All four pair the nth DSPACCNAME with the nth DSPACCINFO under
' ENVELOPE and fill Dgv_Display with one row per pair, keeping a ledger's name only when its four
' amount cells are empty. The grid then reaches a new worksheet through the clipboard, where
' surplus columns and rows with a blank name cell are deleted and the sheet is formatted;
' GlobalVariable1 carries the request text, GFName, the rerun flag and the progress bar between
' these calls.
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The form's grid Dgv_Display is the staging area for every report variant: rows are built in it
''' and then copied to Excel through the clipboard. The methods take no parameters. The dated
''' variants read their year from NotusedStartYear, and everything else comes from GlobalVariable1
''' and the active Excel application.
''' </summary>
Public Class Frm_NotUsed
    ''' <summary>
    ''' The start year as text, public and Nothing until assigned. NotUsed1 puts it into the 01-Apr
    ''' from-date and adds 1 for the 31-Mar to-date, so "2023" gives 01-Apr-2023 to 31-Mar-2024.
    ''' Text that is not numeric makes that addition throw.
    ''' </summary>
    Public NotusedStartYear As String = Nothing
    ''' <summary>
    ''' Maps a two-digit month string to its three-letter English abbreviation, "01" to "Jan"
    ''' through "12" to "Dec". The match is on exact text, so "1", " 01" or "13" fall through every
    ''' branch and come back unchanged, and Nothing comes back as Nothing.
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
        ' Reached only when no branch matched: the input is its own fallback result, so callers
        ' get the original text back rather than an error.
        Return Num
    End Function
    ''' <summary>
    ''' Rewrites test_Db.XML under pfFolderPath\WINCER\T_CAAT from XmlStr, dropping every line that
    ''' contains "&lt;UDF:" or "&lt;/UDF:". The filter works on whole lines, so a UDF tag that
    ''' shares a line with other elements removes those elements too. Any failure in deleting,
    ''' splitting or writing is swallowed, and the caller gets no sign of it.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try

            Try
                ' The old file is deleted inside its own Try, so a failed delete does not skip the
                ' split and the write below.
                If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' vbCrLf is listed first so a CR LF pair splits as one break rather than two with an
            ' empty entry between them; lone LF and CR endings split too. StringSplitOptions.None
            ' keeps blank lines that were already in the text.
            Dim s As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim aList As List(Of String) = New List(Of String)(s)
            ' Walks from the end so RemoveAt does not shift indices still to be visited. For the
            ' lines "<A>", "<UDF:X>1</UDF:X>", "<B>", i starts at 2 and keeps "<B>", removes index
            ' 1, and then checks index 0, which is still "<A>".
            For i As Integer = aList.Count - 1 To 0 Step -1
                If aList.Item(i).Contains("<UDF:") Or aList.Item(i).Contains("</UDF:") Then aList.RemoveAt(i)
            Next
            ' WriteAllLines ends each kept line with the platform line break, so the file's line
            ' endings no longer depend on which endings XmlStr used.
            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML", aList)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Releases the COM wrapper passed in and then forces a garbage collection. ReleaseComObject
    ''' lowers the wrapper's reference count, and GC.Collect sits in Finally, so it runs whether or
    ''' not the release threw. Because obj is ByVal, setting it to Nothing clears only the parameter
    ''' and leaves the caller's variable as it was.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally

            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Runs the undated report. It builds the Trial Balance export request, fetches the reply and
    ''' parses it into Dgv_Display, logs the run unless it is a rerun, and writes a result sheet
    ''' named through GFName "Acc_NotUsed". A connection failure, an empty reply and a parse error
    ''' each end in a message box. Screen updating is switched off first so the many Select calls
    ''' below do not redraw Excel.
    ''' </summary>
    Sub NotUsed()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Clears rows left by an earlier run so the grid holds only this reply's ledgers; every
        ' row below is appended with Rows.Add.
        Dgv_Display.Rows.Clear()
        Dim ResponseXML As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        Try
            ' Tally XML export envelope for the Trial Balance report, with the opening, closing,
            ' all-accounts and transactions switches set to Yes. The inline TDL block modifies the
            ' TrialBalance report, setting ExplodeFlag to No and IsLedgerWise to Yes for this
            ' request.
            GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export" _
                 & "</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER>" _
                 & "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                & "<DSPShowOpening>Yes</DSPShowOpening><DSPShowClosing>Yes</DSPShowClosing>" _
                & "<DSPShowAllAccounts>Yes</DSPShowAllAccounts><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE>" _
                 & "<REPORT NAME=""TrialBalance"" ISMODIFY=""Yes"">" _
                 & "<ADD> SET: ExplodeFlag :""No""</ADD>" _
                 & "<ADD>  SET: IsLedgerWise :""Yes""</ADD>" _
                 & "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ' The request is stored in gReSecFld so Rerun_NotUsed can resend the same text
            ' unchanged; it is also copied into ALgReSecFld for the activity log further down.
            GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
            ResponseXML = Nothing
            ' Response_TallyRequest takes no argument and is called only after RequestXML has been
            ' set. An exception from it lands in the Catch below, which shows the connection error
            ' and leaves the method.
            ResponseXML = GlobalVariable1.Response_TallyRequest()

            Try
                ' Removes every question mark in the reply, including any inside ledger names. If
                ' ResponseXML is Nothing, Replace throws, the empty Catch swallows the error, and
                ' the value stays Nothing for the empty-reply check below.
                ResponseXML = ResponseXML.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                ' Errors from HttpReplace are swallowed here so they are not reported to the user
                ' as a Tally connection failure.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Closes the progress bar and restores screen updating before the message box, because
            ' the Exit Sub below skips all later cleanup.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            ' The Catch above exits the method, so this second HttpReplace call runs only when the
            ' request block finished without an exception.
            GlobalVariable1.HttpReplace()
        Catch ex As Exception

        End Try
        ' For a String, = Nothing is also true for "". An empty response therefore ends the run
        ' with the progress bar closed, screen updating on and a message, without a new sheet.
        If ResponseXML = Nothing Or ResponseXML = Nothing Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs Not Used: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            Try
                ' Parsing, grid building and sheet output all run inside this Try; an error that
                ' escapes the inner Try blocks ends in the message at the bottom.
                Dim xmldoc As New Xml.XmlDocument
                Dim xmlnode As Xml.XmlNodeList

                ' Load throws on malformed XML, and the outer Catch then shows the message and
                ' turns screen updating back on.
                xmldoc.Load(New StringReader(ResponseXML))
                ' The absolute path "/ENVELOPE" matches only a root element with that name, so the
                ' outer loop runs once or not at all. Any other root name leaves the grid empty
                ' and leads to the "No Records Found" sheet.
                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedgerName As String = ""
                Dim NAME As String = ""
                Dim PARENT As String = ""
                For Each xmlnode1 As Xml.XmlNode In xmlnode
                    ' AccName is the position of the current DSPACCNAME among its siblings. It
                    ' restarts at 0 for each envelope and goes up by one after each name.
                    Dim AccName As Integer = 0
                    ' DSPACCNAME and DSPACCINFO are read as direct children of ENVELOPE and
                    ' matched by position, not by nesting: the nth name belongs to the nth info
                    ' block.
                    For Each xmlnode2 As Xml.XmlNode In xmlnode1.SelectNodes("DSPACCNAME")
                        LedgerName = ""
                        Try
                            ' A DSPACCNAME without a DSPDISPNAME child makes SelectSingleNode
                            ' return Nothing and InnerText throw. The empty Catch then leaves
                            ' LedgerName as "" for that row.
                            LedgerName = xmlnode2.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        ' i counts DSPACCINFO blocks during the scan and starts again at 0 for
                        ' each name.
                        Dim i As Integer = 0
                        Try
                            ' Rescans every DSPACCINFO for each name and acts only where i equals
                            ' AccName. With names N0, N1, N2 and blocks I0, I1, I2, name N1 skips
                            ' I0, processes I1 and skips I2. A name with no block at its position
                            ' adds no row.
                            For Each xmlnode3 As Xml.XmlNode In xmlnode1.SelectNodes("DSPACCINFO")
                                ' The empty Then branch skips blocks that do not match; i still
                                ' advances at the bottom of the loop.
                                If AccName <> i Then
                                Else
                                    Dim DSPCLOSEBAL As String = Nothing
                                    Dim DSPTRDR As String = Nothing
                                    Dim DSPTRCR As String = Nothing
                                    Dim DSPOPBAL As String = Nothing
                                    Try
                                        ' Each amount is read in its own Try, so a missing element
                                        ' leaves only that variable as Nothing. Whatever the local
                                        ' names say, cell 1 receives the DSPOPAMT text, cell 2
                                        ' DSPDRAMT, cell 3 DSPCRAMT and cell 4 DSPCLAMT.
                                        DSPCLOSEBAL = xmlnode3.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPTRDR = xmlnode3.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPOPBAL = xmlnode3.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPTRCR = xmlnode3.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception
                                    End Try

                                    ' The row is added before it is filled, so RowCount - 1
                                    ' addresses it on each line below. If a Replace below throws
                                    ' because its field was missing, the Catch around the scan
                                    ' ends this name's pass; the row is already added and its name
                                    ' cell is set.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                    ' Minus signs are stripped from cells 1, 2 and 4, so
                                    ' "-1500.00" becomes "1500.00"; cell 3 is stored as read. Only
                                    ' whether each cell is empty matters to the test that follows.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = DSPCLOSEBAL.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = DSPTRDR.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DSPOPBAL
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = DSPTRCR.Replace("-", "")
                                    ' A ledger whose four amount cells are all empty counts as not
                                    ' used and keeps its name; a ledger with any amount has its
                                    ' whole row blanked. Blanked rows stay in the grid and are
                                    ' removed later on the sheet by deleting rows whose column A
                                    ' is blank. Amounts "", "", "", "" keep the name, while "",
                                    ' "250.00", "", "" blank it.
                                    If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "" Then
                                        ' Rewriting all five cells turns any Nothing left from a
                                        ' missing element into "", so the pasted text carries
                                        ' empty strings.
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If
                                    ' Rows whose name contains "Profit & Loss A/c" are blanked
                                    ' whatever their amounts, so that ledger never reaches the
                                    ' report. The Contains check is case-sensitive.
                                    If LedgerName.Contains("Profit & Loss A/c") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If
                                End If
                                ' i counts every DSPACCINFO, matched or not, so it always holds
                                ' the block's position.
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                        ' AccName goes up even when the scan above ended in an exception, so later
                        ' names still pair with their own info blocks.
                        AccName = AccName + 1
                    Next

                Next
                ' Right-aligns every grid column except column 0, which holds the ledger names.
                For i = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                ' GFName is passed to ListOfSheetNames for the sheet name and copied into the
                ' activity log. NotUsed1 uses "Acc_NotUsed_Custom" instead.
                GlobalVariable1.GFName = "Acc_NotUsed"
                Try
                    ' When TCAAT_Rerun_Status is "Yes", logging is skipped. Otherwise the log
                    ' fields are filled and TCAAT_AddTo_Table(1) is called. The workbook and sheet
                    ' names are read before the result sheet is added, so they name the sheet that
                    ' was active when the run began.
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
                            ' Each Excel property is read in its own Try, so with no active
                            ' workbook or sheet that log field keeps its earlier value and the log
                            ' call still runs.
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
                ' RowCount is 0 only when no name found an info block at its position, for example
                ' a reply with no DSPACCNAME. Used ledgers still count toward it because their
                ' blanked rows remain in the grid.
                If Dgv_Display.RowCount = 0 Then
                    ' Worksheets.Add inserts the new sheet after the active one and makes it
                    ' active, which is why the lines below address ActiveSheet and
                    ' Application.Range.
                    Dim Sheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim filepath = GlobalVariable1.GFName
                    Try
                        ' If ListOfSheetNames or the rename throws, the Catch also skips the "No
                        ' Records Found" text and the early return, and the method carries on to
                        ' the progress-bar call at the end.
                        Dim LgWrkSheet = GlobalVariable1.ListOfSheetNames(filepath)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LgWrkSheet
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                        Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        ' Returns straight away and does not reach the EndProgressBar calls at the
                        ' end of the method.
                        Exit Sub
                    Catch ex As Exception
                    End Try

                Else
                    Try
                        ' On the path where rows exist, the result sheet is created the same way,
                        ' after the active sheet, and becomes the target of everything below.
                        Dim Sheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                        Dim filepath = GlobalVariable1.GFName
                        Try
                            Dim LgWrkSheet = GlobalVariable1.ListOfSheetNames(filepath)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LgWrkSheet
                        Catch ex As Exception
                        End Try
                        Try
                            GlobalVariable1.Delimiters()
                        Catch ex As Exception
                        End Try
                        ' Row 1 gets the grid's column headers, because the clipboard copy below
                        ' leaves them out.
                        For t = 0 To Dgv_Display.Columns.Count - 1
                            Dim col As String = Dgv_Display.Columns(t).HeaderText.ToString
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, t + 1).Value = col
                        Next
                        ' wb1 and ws1 refer to the same late-bound ActiveSheet object;
                        ' Missing.Value fills Range's optional second argument.
                        Dim wb1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                        Dim misValue As Object = System.Reflection.Missing.Value
                        Dim ws1 As Object = wb1

                        ws1.Range("A1", misValue).EntireRow.Font.Bold = True

                        ' Copies all grid cells as Unicode text without headers, puts that text on
                        ' the system clipboard, pastes it, and then clears the clipboard. Anything
                        ' the user had copied before the run is therefore gone afterwards.
                        Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_Display.SelectAll()

                        Dim clipboardString As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(clipboardString, TextDataFormat.UnicodeText)

                        ' Selects the paste target, starting at A2 below the headers. The last row
                        ' is RowCount + 1, so 40 grid rows fill rows 2 to 41; the last column
                        ' comes from ConvertToLetter(ColumnCount).
                        ws1.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                        ws1.Paste()


                        Clipboard.Clear()

                        ws1 = Nothing
                        ' Releases the wrapper held in wb1; the formatting below reaches the sheet
                        ' again through Globals.ThisAddIn.Application.ActiveSheet.
                        releaseObject1(wb1)
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        ' Row 2 is selected before FreezePanes so the freeze falls above it,
                        ' keeping header row 1 in view while scrolling.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        ' Follows the autofit with a cap: a column in the used range wider than 80
                        ' is narrowed to 80, so one long text cannot stretch it further.
                        For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
                        Next
                        ' Columns F, E, D and C are deleted from right to left, so each letter
                        ' still names the original column when its turn comes; deleting C first
                        ' would shift D into C. Afterwards column B holds grid column 1, and
                        ' whatever sat in G onward moves to C onward.
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            ' Deletes every row whose column A is blank. This removes the rows
                            ' blanked in the grid for used ledgers and for Profit & Loss A/c and
                            ' leaves only the names of unused ledgers. SpecialCells raises an
                            ' error when it finds no blank cell, and the empty Catch absorbs it.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            ' Applies Excel's built-in Comma style to column B and then column C;
                            ' both steps work through the selection, so each selects its column
                            ' first.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            ' Turning on AutoFilter from A1 adds filter buttons to the header row
                            ' of the block around it.
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception

                        End Try
                        Try
                            ' Both helpers share one Try, so an exception in HormoniseColName also
                            ' skips HormoniseWorksheetName.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Try
                            ' After the blank rows are deleted, an empty row 2 from A to E means
                            ' no unused ledger remained. The whole sheet, A1:XFD1048576, is then
                            ' cleared and A1 set to "No Records Found", so the sheet never shows
                            ' headers with no data.
                            If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                            End If
                        Catch ex As Exception

                        End Try


                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Try
                            ' Right-aligns entire columns B through G, taken from the B2:G2
                            ' selection; this overrides the left alignment given to the used range
                            ' earlier.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                    Catch ex As Exception
                        ' Any failure while building the sheet ends here. The sheet that was
                        ' already added stays in the workbook with whatever had been written to
                        ' it.
                        GlobalVariable1.EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("A/cs Not Used: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try

                End If
                ' Reached after either branch; the progress bar is closed here and again at the
                ' end of the method.
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                ' Reached when Load or the parsing loop throws outside their own Try blocks, as
                ' with malformed XML.
                MessageBox.Show("A/cs Not Used: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        End If
        ' Every path that did not return early reaches this call, so the progress bar also closes
        ' after the error message above.
        GlobalVariable1.EndProgressBar()
    End Sub

    ''' <summary>
    ''' Dated variant of NotUsed. The request adds SVFROMDATE 01-Apr of NotusedStartYear and
    ''' SVTODATE 31-Mar of the following year, and GFName is "Acc_NotUsed_Custom". Parsing, pasting
    ''' and sheet formatting follow the same steps, with local variable names that match the XML
    ''' elements.
    ''' </summary>
    Sub NotUsed1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dgv_Display.Rows.Clear()
        Dim ResponseXML As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        Try
            Dim ly1 As String = Nothing
            ' String plus Integer is numeric addition under late binding, so "2023" gives 2024,
            ' stored back as "2024". Text that is not numeric throws here, inside the Try, and
            ' produces the Tally connection error message.
            ly1 = NotusedStartYear + 1
            ' The two extra ADD entries give Tally the period as SVFROMDATE and SVTODATE in
            ' dd-Mon-yyyy form; with "2023" they read "01-Apr-2023" and "31-Mar-2024".
            GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export" _
                 & "</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER>" _
                 & "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                & "<DSPShowOpening>Yes</DSPShowOpening><DSPShowClosing>Yes</DSPShowClosing>" _
                & "<DSPShowAllAccounts>Yes</DSPShowAllAccounts><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE>" _
                 & "<REPORT NAME=""TrialBalance"" ISMODIFY=""Yes"">" _
                 & "<ADD> SET: ExplodeFlag :""No""</ADD>" _
                 & "<ADD>  SET: IsLedgerWise :""Yes""</ADD>" _
                & "<ADD> SET: SVFROMDATE :""01-Apr-" & NotusedStartYear & """</ADD>" _
                & "<ADD> SET: SVTODATE :""31-Mar-" & ly1 & """</ADD>" _
                 & "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ' Stored for Rerun_NotUsed1, which resends gReSecFld as it is, dates included, rather
            ' than rebuilding the request.
            GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
            ResponseXML = Nothing
            ResponseXML = GlobalVariable1.Response_TallyRequest()

            Try
                ' Every "?" is removed here as in NotUsed; a Nothing reply stays Nothing and is
                ' caught by the empty check.
                ResponseXML = ResponseXML.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Also shown when NotusedStartYear is not numeric, because the year addition sits in
            ' the same Try as the request.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            GlobalVariable1.HttpReplace()
        Catch ex As Exception

        End Try
        ' An empty or Nothing reply for the dated period stops here with a message, and no sheet
        ' is added.
        If ResponseXML = Nothing Or ResponseXML = Nothing Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs Not Used: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            Try
                Dim xmldoc As New Xml.XmlDocument
                Dim xmlnode As Xml.XmlNodeList

                xmldoc.Load(New StringReader(ResponseXML))
                ' Same root match on ENVELOPE and the same positional pairing of DSPACCNAME and
                ' DSPACCINFO as in NotUsed.
                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedgerName As String = ""
                Dim NAME As String = ""
                Dim PARENT As String = ""
                For Each xmlnode1 As Xml.XmlNode In xmlnode
                    Dim AccName As Integer = 0
                    For Each xmlnode2 As Xml.XmlNode In xmlnode1.SelectNodes("DSPACCNAME")
                        LedgerName = ""
                        Try
                            LedgerName = xmlnode2.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim i As Integer = 0
                        Try
                            ' Each name again scans all DSPACCINFO blocks and handles only the one
                            ' whose position equals AccName.
                            For Each xmlnode3 As Xml.XmlNode In xmlnode1.SelectNodes("DSPACCINFO")
                                If AccName <> i Then
                                Else
                                    Dim DSPCLOSEBAL As String = Nothing
                                    Dim DSPTRDR As String = Nothing
                                    Dim DSPTRCR As String = Nothing
                                    Dim DSPOPBAL As String = Nothing

                                    Try
                                        ' Each cell receives the same element as in NotUsed: cell
                                        ' 1 DSPOPAMT, cell 2 DSPDRAMT, cell 3 DSPCRAMT and cell 4
                                        ' DSPCLAMT. Here the variable names match those elements.
                                        DSPOPBAL = xmlnode3.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPTRDR = xmlnode3.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DSPTRCR = xmlnode3.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPCLOSEBAL = xmlnode3.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                    ' Cell 3, the DSPCRAMT text, keeps any minus sign; the other
                                    ' amount cells lose it, so "-75.50" becomes "75.50".
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = DSPOPBAL.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = DSPTRDR.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DSPTRCR
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = DSPCLOSEBAL.Replace("-", "")
                                    ' Empty DSPOPAMT, DSPDRAMT, DSPCRAMT and DSPCLAMT text for the
                                    ' requested dates keeps the name; any amount blanks the row,
                                    ' which is deleted later on the sheet.
                                    If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "" Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If

                                    ' Profit & Loss A/c is blanked in the dated report as well.
                                    If LedgerName.Contains("Profit & Loss A/c") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If
                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                        ' The name counter advances even after a failed scan, so pairing stays
                        ' aligned for the following names.
                        AccName = AccName + 1
                    Next

                Next
                For i = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                ' The dated report passes "Acc_NotUsed_Custom" to ListOfSheetNames and to the log,
                ' not "Acc_NotUsed".
                GlobalVariable1.GFName = "Acc_NotUsed_Custom"
                Try
                    ' Same logging rule as NotUsed; ALgReSecFld here holds the dated request text.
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
                ' With no grid rows, a new sheet gets "No Records Found" in bold in A1, as in
                ' NotUsed.
                If Dgv_Display.RowCount = 0 Then
                    Dim Sheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim filepath = GlobalVariable1.GFName
                    Try
                        Dim LgWrkSheet = GlobalVariable1.ListOfSheetNames(filepath)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LgWrkSheet
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                        Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        Exit Sub
                    Catch ex As Exception
                    End Try

                Else
                    Try
                        ' From here on the sheet is built step for step as in NotUsed.
                        Dim Sheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                        Dim filepath = GlobalVariable1.GFName
                        Try
                            Dim LgWrkSheet = GlobalVariable1.ListOfSheetNames(filepath)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LgWrkSheet
                        Catch ex As Exception
                        End Try
                        Try
                            GlobalVariable1.Delimiters()
                        Catch ex As Exception
                        End Try
                        For t = 0 To Dgv_Display.Columns.Count - 1
                            Dim col As String = Dgv_Display.Columns(t).HeaderText.ToString
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, t + 1).Value = col
                        Next
                        Dim wb1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                        Dim misValue As Object = System.Reflection.Missing.Value
                        Dim ws1 As Object = wb1

                        ws1.Range("A1", misValue).EntireRow.Font.Bold = True

                        Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_Display.SelectAll()

                        Dim clipboardString As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(clipboardString, TextDataFormat.UnicodeText)

                        ' The paste range again starts at A2; 12 grid rows, for example, fill rows
                        ' 2 to 13.
                        ws1.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                        ws1.Paste()


                        Clipboard.Clear()

                        ws1 = Nothing
                        releaseObject1(wb1)
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        ' Columns wider than 80 after autofit are narrowed to 80.
                        For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
                        Next
                        ' Columns are deleted from the right so the letters F, E, D and C keep
                        ' naming the original columns.
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            ' Removing rows with a blank column A leaves only the ledgers that had
                            ' no amounts in the requested period.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception

                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Try
                            ' Only A2 through E2 are checked; after the column deletions these are
                            ' the first five columns still present.
                            If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                            End If
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Try
                            ' Right alignment of B through G runs after the no-records check, so
                            ' it also applies to a sheet that was just cleared.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        ' A failure in the sheet building leaves the partly filled sheet in place
                        ' and reports the exception text.
                        GlobalVariable1.EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("A/cs Not Used: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try

                End If
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                ' Parse failures for the dated reply end here with the exception text.
                MessageBox.Show("A/cs Not Used: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        End If
        ' Closes the progress bar on every path that did not return early.
        GlobalVariable1.EndProgressBar()
    End Sub

    ''' <summary>
    ''' This is function is used to retrieve Accounts Not used data from Tally
    ''' </summary>
    Sub Rerun_NotUsed()

        ' Rerun path for the undated report. It starts its own progress bar, resends the stored
        ' request, writes no activity log, closes the form when the grid is empty, and writes into
        ' a new workbook when the active one has been saved.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dgv_Display.Rows.Clear()
        Dim ResponseXML As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        Try
            ' Unlike NotUsed and NotUsed1, this method starts the progress bar itself.
            GlobalVariable1.STartProgressBar()
            ' Resends gReSecFld unchanged, the request text that NotUsed stores before its own
            ' call.
            GlobalVariable1.RequestXML = gReSecFld
            ResponseXML = Nothing
            ResponseXML = GlobalVariable1.Response_TallyRequest()
            Try
                ' The reply is cleaned of every "?" as in NotUsed; failures here are swallowed.
                ResponseXML = ResponseXML.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' A request failure ends the rerun here with the connection error message.
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            GlobalVariable1.HttpReplace()
        Catch ex As Exception

        End Try
        ' An empty reply ends the rerun with a message, before any workbook or sheet is added.
        If ResponseXML = Nothing Or ResponseXML = Nothing Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs Not Used: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            Try
                Dim xmldoc As New Xml.XmlDocument
                Dim xmlnode As Xml.XmlNodeList

                xmldoc.Load(New StringReader(ResponseXML))
                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedgerName As String = ""
                Dim NAME As String = ""
                Dim PARENT As String = ""
                For Each xmlnode1 As Xml.XmlNode In xmlnode
                    Dim AccName As Integer = 0
                    For Each xmlnode2 As Xml.XmlNode In xmlnode1.SelectNodes("DSPACCNAME")
                        LedgerName = ""
                        Try
                            LedgerName = xmlnode2.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim i As Integer = 0
                        Try
                            ' Same positional pairing and the same element-to-cell mapping as
                            ' NotUsed.
                            For Each xmlnode3 As Xml.XmlNode In xmlnode1.SelectNodes("DSPACCINFO")
                                If AccName <> i Then
                                Else
                                    Dim DSPCLOSEBAL As String = Nothing
                                    Dim DSPTRDR As String = Nothing
                                    Dim DSPTRCR As String = Nothing
                                    Dim DSPOPBAL As String = Nothing
                                    Try
                                        DSPCLOSEBAL = xmlnode3.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPTRDR = xmlnode3.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPOPBAL = xmlnode3.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPTRCR = xmlnode3.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception
                                    End Try


                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                    ' Cells 1, 2 and 4 lose their minus signs; cell 3 keeps the
                                    ' DSPCRAMT text as read.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = DSPCLOSEBAL.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = DSPTRDR.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DSPOPBAL
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = DSPTRCR.Replace("-", "")
                                    ' Only ledgers with all four amount cells empty keep their
                                    ' names; the rest are blanked and removed on the sheet.
                                    If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "" Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If

                                    ' Profit & Loss A/c is blanked on reruns too.
                                    If LedgerName.Contains("Profit & Loss A/c") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If
                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                        AccName = AccName + 1
                    Next

                Next
                For i = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                ' GFName is set even though this path writes no log entry, because
                ' ListOfSheetNames below still reads it for the sheet name.
                GlobalVariable1.GFName = "Acc_NotUsed"
                ' With no grid rows, the rerun shows a message and closes the form instead of
                ' adding a "No Records Found" sheet.
                If Dgv_Display.RowCount = 0 Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("A/cs Not Used: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
                Try
                    ' A saved workbook's FullName includes its folder, so it contains a path
                    ' separator, while an unsaved one reports only its name, such as "Book1".
                    ' Results therefore go to a fresh workbook unless the active one has never
                    ' been saved.
                    If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else

                    End If

                    ' The sheet is added after the active sheet of whichever workbook is active
                    ' now, the new one if one was just created.
                    Dim Sheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim filepath = GlobalVariable1.GFName
                    Try
                        Dim LgWrkSheet = GlobalVariable1.ListOfSheetNames(filepath)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LgWrkSheet
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.Delimiters()
                    Catch ex As Exception
                    End Try
                    ' Headers come from the grid's column header text, because the clipboard copy
                    ' below omits them.
                    For t = 0 To Dgv_Display.Columns.Count - 1
                        Dim col As String = Dgv_Display.Columns(t).HeaderText.ToString
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, t + 1).Value = col
                    Next
                    Dim wb1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    Dim ws1 As Object = wb1

                    ws1.Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The grid text replaces the system clipboard and is cleared after the paste,
                    ' as in NotUsed.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()

                    Dim clipboardString As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(clipboardString, TextDataFormat.UnicodeText)

                    ' Data rows start at A2; the row count plus 1 gives the last row, so 5 grid
                    ' rows reach row 6.
                    ws1.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    ws1.Paste()


                    Clipboard.Clear()

                    ws1 = Nothing
                    releaseObject1(wb1)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' Caps autofitted column widths at 80.
                    For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
                    Next
                    ' Right-to-left deletion of F, E, D and C keeps each letter pointing at the
                    ' intended column.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        ' Deleting rows with a blank name leaves only unused ledgers; when none is
                        ' blank, SpecialCells throws and the Catch ignores it.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try
                    Try
                        ' These two helpers share one Try, so a failure in the first skips the
                        ' second.
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


                    Try
                        ' Right-aligns entire columns B through G.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    ' Alerts are off so the sheet deletion below runs without Excel's confirmation
                    ' prompt.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Try
                        ' An empty A2 means no ledger qualified. The result sheet is then deleted
                        ' and the run reports no records.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing Then
                            ' After the delete, Excel activates another sheet, and the message
                            ' tells the user the result was empty.
                            Globals.ThisAddIn.Application.ActiveSheet.Delete
                            GlobalVariable1.EndProgressBar()
                            MessageBox.Show("A/cs Not Used: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                        End If
                    Catch ex As Exception

                    End Try
                    ' Both settings are restored on every path that reaches here, including after
                    ' the sheet was deleted.
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception
                    ' Errors while building the sheet end here; a sheet or workbook already
                    ' created stays open.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("A/cs Not Used: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                ' Parse failures on a rerun end here with the exception text.
                MessageBox.Show("A/cs Not Used: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        End If
        ' Closes the progress bar that this method opened, on every path that did not return
        ' early.
        GlobalVariable1.EndProgressBar()

    End Sub
    ''' <summary>
    ''' Rerun of the dated report: it resends gReSecFld, which already carries the dates that
    ''' NotUsed1 built.
    ''' </summary>
    Sub Rerun_NotUsed1()
        ' Same as Rerun_NotUsed, but with GFName "Acc_NotUsed_Custom", and the blank-A2 check runs
        ' before the right alignment.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dgv_Display.Rows.Clear()
        Dim ResponseXML As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        Try
            GlobalVariable1.STartProgressBar()
            Dim ly1 As String = Nothing
            ' The resent request is gReSecFld as stored, so its dates are the ones NotUsed1 built.
            ' A non-numeric NotusedStartYear still throws here and shows the connection error.
            ly1 = NotusedStartYear + 1
            GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
            ResponseXML = Nothing
            ResponseXML = GlobalVariable1.Response_TallyRequest()
            Try
                ' Every "?" is removed from the reply; a Nothing reply stays Nothing.
                ResponseXML = ResponseXML.Replace("?", "")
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
        ' An empty reply stops the dated rerun before any workbook is touched.
        If ResponseXML = Nothing Or ResponseXML = Nothing Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs Not Used: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            Try
                Dim xmldoc As New Xml.XmlDocument
                Dim xmlnode As Xml.XmlNodeList

                xmldoc.Load(New StringReader(ResponseXML))
                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedgerName As String = ""
                Dim NAME As String = ""
                Dim PARENT As String = ""
                For Each xmlnode1 As Xml.XmlNode In xmlnode
                    Dim AccName As Integer = 0
                    For Each xmlnode2 As Xml.XmlNode In xmlnode1.SelectNodes("DSPACCNAME")
                        LedgerName = ""
                        Try
                            LedgerName = xmlnode2.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim i As Integer = 0
                        Try
                            ' Only the DSPACCINFO at the name's position is processed; other
                            ' blocks only advance i.
                            For Each xmlnode3 As Xml.XmlNode In xmlnode1.SelectNodes("DSPACCINFO")
                                If AccName <> i Then
                                Else
                                    Dim DSPCLOSEBAL As String = Nothing
                                    Dim DSPTRDR As String = Nothing
                                    Dim DSPTRCR As String = Nothing
                                    Dim DSPOPBAL As String = Nothing

                                    Try
                                        ' Cell 1 gets DSPOPAMT, cell 2 DSPDRAMT, cell 3 DSPCRAMT
                                        ' and cell 4 DSPCLAMT, matching NotUsed1.
                                        DSPOPBAL = xmlnode3.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPTRDR = xmlnode3.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DSPTRCR = xmlnode3.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DSPCLOSEBAL = xmlnode3.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = DSPOPBAL.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = DSPTRDR.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DSPTRCR
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = DSPCLOSEBAL.Replace("-", "")
                                    ' All four amount cells empty keeps the ledger name; any value
                                    ' blanks the row for later deletion.
                                    If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "" Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If

                                    ' Profit & Loss A/c never reaches the dated rerun report
                                    ' either.
                                    If LedgerName.Contains("Profit & Loss A/c") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If
                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                        AccName = AccName + 1
                    Next

                Next
                For i = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next

                GlobalVariable1.GFName = "Acc_NotUsed_Custom"
                ' No grid rows means a message and a closed form, and no sheet is created.
                If Dgv_Display.RowCount = 0 Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("A/cs Not Used: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
                Try
                    ' A saved active workbook has a path in FullName, so results go to a new
                    ' workbook; an unsaved one receives the sheet directly.
                    If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else

                    End If

                    Dim Sheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim filepath = GlobalVariable1.GFName
                    Try
                        Dim LgWrkSheet = GlobalVariable1.ListOfSheetNames(filepath)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LgWrkSheet
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.Delimiters()
                    Catch ex As Exception
                    End Try
                    For t = 0 To Dgv_Display.Columns.Count - 1
                        Dim col As String = Dgv_Display.Columns(t).HeaderText.ToString
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, t + 1).Value = col
                    Next
                    ' wb1 and ws1 share the same late-bound ActiveSheet; wb1 is released after the
                    ' paste.
                    Dim wb1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    Dim ws1 As Object = wb1

                    ws1.Range("A1", misValue).EntireRow.Font.Bold = True

                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()

                    Dim clipboardString As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(clipboardString, TextDataFormat.UnicodeText)

                    ' The paste target starts at A2 under the headers; 30 grid rows end at row 31.
                    ws1.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    ws1.Paste()


                    Clipboard.Clear()

                    ws1 = Nothing
                    releaseObject1(wb1)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' Autofitted widths above 80 are cut to 80.
                    For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
                    Next
                    Try
                        ' Columns are removed from F down to C so earlier deletions do not shift
                        ' the ones still to go.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        ' Rows with a blank column A, used ledgers and Profit & Loss A/c, are
                        ' deleted here.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try
                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Try
                        ' An empty A2 means no ledger qualified, and the result sheet is then
                        ' deleted.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing Then
                            ' Alerts are off only around the Delete, so Excel shows no
                            ' confirmation prompt and alerts are back on before the message.
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Delete
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            GlobalVariable1.EndProgressBar()
                            MessageBox.Show("A/cs Not Used: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            ' Returns before the right alignment and before the closing
                            ' EndProgressBar calls; the progress bar was already closed just
                            ' above.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Right-aligns whole columns B through G once the sheet is known to hold
                        ' records.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    ' On success, screen updating is restored here; DisplayAlerts is not changed
                    ' on this path.
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' A failure in sheet building leaves any new workbook or sheet in place and
                    ' reports the exception text.
                    MessageBox.Show("A/cs Not Used: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                ' Parse failures in the dated rerun end here.
                MessageBox.Show("A/cs Not Used: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        End If
        ' Closes the progress bar opened at the start of this method on every path that did not
        ' return early.
        GlobalVariable1.EndProgressBar()
    End Sub
End Class
