' Pulls every Sundry Debtors and Sundry Creditors ledger that has a non-empty party GSTIN from
' Tally over ODBC and loads it onto a new worksheet through an Excel QueryTable. It then formats
' that sheet, sorts it by GSTIN, and numbers repeated GSTINs in a temporary helper column. Rows
' numbered 1 are filtered out and the helper column is deleted. Every step works on the active
' sheet, so the new sheet must stay active throughout. Most failures are swallowed, and the
' closing check still runs on whatever sheet is active.
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Imaging
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_PF.processThread
Imports Microsoft.Office.Interop.Word

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Screen updating and alerts are turned off for the whole run; ScreenUpdating is turned back
    ''' on only on the two connection-failure paths shown here.
    ''' </summary>
    Private Sub CustomerSellerWithDuplicateGST()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            '=========================Extracting Customer & Supplier With Duplicate GST Numbers=========================
            Dim [Object] As QueryTable
            Try
                WINCER_PF.processThread.Show("Extracting Customer & Supplier With Duplicate GST Numbers...Please Wait")
                Dim gCompObj, gCDs As Object
                gCompObj = Nothing
                gCDs = Nothing

                Try
                    ' The DSN depends on process bitness: 4-byte pointers use the 32-bit DSN and
                    ' 8-byte pointers use the 64-bit one. Any other size leaves gCompObj as
                    ' Nothing, so the recordset open below fails and lands in its catch block.
                    If IntPtr.Size = 4 Then
                        gCompObj = CreateObject("ADODB.Connection")
                        gCompObj.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        gCompObj = CreateObject("ADODB.Connection")
                        gCompObj.Open("DSN=TallyODBC64_9000;")
                    Else
                    End If
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try


                Dim I As Integer
                I = 1

                Try
                    gCDs = CreateObject("ADODB.Recordset")
                    ' A CursorLocation of 3 is ADO's client-side cursor. The later Open arguments
                    ' 1 and 3 are the keyset cursor and optimistic locking constants.
                    gCDs.CursorLocation = 3
                    ' The recordset's connection is still open when it reaches the QueryTable
                    ' below. The connection is closed only after Refresh has read the data.
                    gCDs.Open("Select $Name As [Name], $PartyGSTIN As [PartyGSTIN]" &
                     " From ListOfAllLedgers Where ($_PrimaryGroup = 'Sundry Debtors' Or $_PrimaryGroup = 'Sundry Creditors') And $PartyGSTIN <> ''", gCompObj, 1, 3)


                    Try
                        Call HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Closes the connection on failure before exiting, so a failed query does not
                    ' leave the Tally connection open.
                    If gCompObj IsNot Nothing Then
                        Try
                            gCompObj.Close()
                        Catch
                        End Try
                    End If
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try

                GFName = "Customers & Supplier With Duplicate GST Number"

                Try
                    ' On a rerun ("Yes") the activity-log capture and TCAAT_AddTo_Table call are
                    ' skipped. Each property read is wrapped separately so that one failing read
                    ' does not stop the others.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            Call GetCompanyName()
                        Catch ex As Exception
                        End Try

                        ALgReActualFuncName = "Customers & Supplier With Duplicate GST Number"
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

                ' The new sheet becomes the active sheet. Every later step addresses ActiveSheet,
                ' so nothing in between may change the selection to another sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                ' Sheet names must be unique in a workbook. If the name is taken, the current
                ' second is appended; for example, at second 37 the sheet becomes
                ' "LL_CusSupWithDupGST_37".
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CusSupWithDupGST"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CusSupWithDupGST" & "_" & Now.Second
                End Try

                Try
                    Call Delimiters()
                Catch ex As Exception
                End Try

                Try
                    With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables
                        ' The ADO recordset itself is the QueryTable's connection, and the output
                        ' starts at A1 of the new sheet. Refresh is what actually writes the rows.
                        [Object] = .Add(Connection:=gCDs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    End With

                    cDs = New DataSet
                    [Object].Refresh()
                Finally
                    ' Runs even if Refresh throws, so the Tally connection is released on every
                    ' path through this block.
                    gCompObj.Close()
                End Try
                gCompObj = Nothing
                '*****************************

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' Selects the header row from A1 to the last filled cell on its right. It
                    ' removes any "$" from those headers, then writes the two header names
                    ' explicitly so later lookups by the exact text "PartyGSTIN" will match.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                                SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "PartyGSTIN"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before turning on FreezePanes freezes everything above it,
                    ' so the header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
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
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                            With Globals.ThisAddIn.Application.Selection
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .WrapText = False
                                .Orientation = 0
                                .AddIndent = False
                                .IndentLevel = 0
                                .ShrinkToFit = False
                                .ReadingOrder = Excel.Constants.xlContext
                                .MergeCells = False
                            End With
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' This catch only ends the progress bar and restores alerts. Execution then
                    ' continues into the sort and duplicate steps on the active sheet.
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                Call EndProgressBar()
            Catch ex As Exception
                Call EndProgressBar()
            End Try
            '***************************************************
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False

                ' The sheet name is captured so the Sort object is taken from the same sheet whose
                ' ranges are used.
                Dim sh As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    ' The used-range row count includes the header, so it is also the last data
                    ' row; for example, 120 rows in the used range means data in rows 2 to 120.
                    Dim vTransCount As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim UR As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                    ' The used-range address has the form "$A$1:$B$120". Splitting on ":" and
                    ' removing "$" gives "B120", the bottom-right corner used for the sort range.
                    Dim br As String() = UR.Split(":")
                    br(1) = br(1).Replace("$", "")

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sh).Sort.SortFields.Clear()

                    Dim Header As String = "PartyGSTIN"
                    Globals.ThisAddIn.Application.Rows("1:1").Select()
                    ' Finds the header cell whose whole text is "PartyGSTIN" in row 1. The chained
                    ' Select fails if nothing is found, which sends control to the catch and skips
                    ' the sort.
                    With Globals.ThisAddIn.Application.Selection.Find(What:=Header, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole _
                        , SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False)
                        .Select()
                    End With
                    Dim s3 As String = Globals.ThisAddIn.Application.Selection.Address
                    ' The result is used as a column letter below, to build the sort key range of
                    ' the GSTIN column over rows 2 to vTransCount.
                    s3 = REMOVEALPHA(s3)

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sh).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range(s3 & "2:" & s3 & vTransCount), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sh).Sort
                        ' The range starts at row 2, so the header is outside it and Header is set
                        ' to xlNo. Sorting brings equal GSTINs next to each other, and the
                        ' numbering loop below depends on that.
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & br(1)))
                        .Header = Excel.XlYesNoGuess.xlNo
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception
                End Try

                '*******************************
                Dim rowUsed As String
                ' Counted after sorting but before the column insert; the insert shifts columns,
                ' not rows, so this count still covers every data row.
                rowUsed = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                '*********************************************************************
                Dim fName As String = "PartyGSTIN"
                '*********************************************************************
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                With Globals.ThisAddIn.Application.Selection.Find(What:=fName, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole _
                , SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False)
                    .Select()
                End With
                ' gst holds the GSTIN column's letter before the insert. After the insert that
                ' same letter names the empty inserted column, which becomes the sequence column.
                Dim gst As String = Globals.ThisAddIn.Application.Selection.Address
                gst = REMOVEALPHA(gst)

                Globals.ThisAddIn.Application.Columns(gst & ":" & gst).Select()
                ' Inserting at the GSTIN column pushes it right: Name stays in A, the new sequence
                ' column is B, and PartyGSTIN moves to C. The filter on field 2, the A:C range and
                ' the column B delete below all depend on this layout.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                Globals.ThisAddIn.Application.Range(gst & "1").Select()
                ' Writes the header "PartyGSTIN_SeqNo" into the inserted column.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = fName & "_SeqNo"
                Globals.ThisAddIn.Application.Columns(gst & ":" & gst).EntireColumn.AutoFit()
                '****************************************************************************
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' PartyGSTIN has moved one column right, so it is looked up again. QS becomes its
                ' new column letter, while gst now points at the sequence column.
                With Globals.ThisAddIn.Application.Selection.Find(What:=fName, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole _
                , SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False)
                    .Select()
                End With
                Dim QS As String = Globals.ThisAddIn.Application.Selection.Address
                QS = REMOVEALPHA(QS)

                ' temp starts empty and the query excludes empty GSTINs, so the first data row
                ' always gets 1.
                Dim count As Integer = 0
                Dim temp As String = ""
                ' Numbers each row within its run of equal GSTINs, which works only because the
                ' rows are sorted. For example, sorted GSTINs X, X, X, Y give 1, 2, 3, 1. A GSTIN
                ' that appears once gets only 1, and only repeats get 2 or more.
                For j = 2 To CInt(rowUsed)
                    Dim cellValue As String = Globals.ThisAddIn.Application.Range(QS & j).Value
                    If temp = cellValue Then
                        count = count + 1
                    Else
                        count = 1
                    End If
                    Globals.ThisAddIn.Application.Range(gst & j).Value = count
                    temp = cellValue
                Next

                Try
                    ' Rows 2 to rowUsed are selected first, and the filter on field 2 (the
                    ' sequence column) then leaves only rows numbered 1 visible. Excel deletes
                    ' only the visible rows of a filtered range, so the first row of each GSTIN
                    ' run is removed, and for the example X, X, X, Y the two later X rows remain.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rowUsed & "").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$C$" & rowUsed & "").AutoFilter(Field:=2, Criteria1:="<=1", Operator:=XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    ' Clears the filter so that every remaining row shows again before the helper
                    ' column is removed.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                    ' Removes the sequence column, leaving the Name and PartyGSTIN columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Call EndProgressBar()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        '================================================
        Try
            ' Row 2 empty in columns A to E means nothing survived the filter or the load failed.
            ' In that case the whole sheet is cleared and "No Records Found" is written in A1.
            ' This check runs against the active sheet even when an earlier block failed.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
