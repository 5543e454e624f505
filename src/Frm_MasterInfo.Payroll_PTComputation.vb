' Pulls professional tax computation records from an ODBC data source into a new Excel sheet, then
' reshapes the sheet so each record runs down its own column. Payroll_PTComputation picks a select
' list from the radio buttons and opens an ADO connection and a client-side recordset. It loads
' the recordset through a QueryTable at A1 of a freshly added sheet. It then fixes the header row,
' transposes the block so field names run down column A, right-aligns the numeric and date rows,
' freezes column A and adds a filter. ThisAddIn supplies the running Excel application that every
' step works through.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Partial Public Class Frm_MasterInfo
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            Return Globals.ThisAddIn
        End Get
    End Property
    ''' <summary>
    ''' Adds one sheet to the active workbook per call and, on success, leaves that sheet active
    ''' with the transposed result. Connection or query failures are reported and return before any
    ''' sheet is added. Failures after that point leave the partly built sheet in place.
    ''' </summary>
    Sub Payroll_PTComputation()
        ' Declared outside the outer Try so that its Catch can still close whichever ADO objects
        ' were opened.
        Dim ObjConnection As Object = Nothing
        Dim ObjRecordset As Object = Nothing
        Try
            Dim str_FieldsLists As String = Nothing
            Dim str_ObjectName As String = Nothing
            Dim Query_Result As Excel.QueryTable
            Dim i As Integer

            ' The default list asks for 27 fields in a fixed order, and the header labels and row
            ' numbers used further down depend on that order. If neither option is checked, the
            ' list stays Nothing and the query is sent with no column names.
            If Rb_Default.Checked = True Then
                ' Fields without an alias come back with a leading $ in their header, which the
                ' header-row replace below strips, so $Name becomes Name.
                str_FieldsLists = "$Name,$Address,$Parent,$TaxType as [Tax Type],$PayType as [Pay Type],$PayslipName as [Payslip Name],$AttendanceType as [Attendance Type],$LeaveType as [Leave Type],$CalculationPeriod as [Calculation Period],$RoundingMethod as [Rounding Method],$ComputationType as [Computation Type],$CalculationType as [Calculation Type],$PayStatType as  [Pay Stat Type],$ProfessionalTaxNumber as [Professional Tax Number],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_PrimaryGroup as [Primary Group],$_OnAccountValue as [On Account Value],$_CashOutFlow as [Cah OutFlow],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$CreatedDate as [Created On],$CreatedBy as [Created By],$AlteredOn as [Altered On],$AlteredBy as [Altered By],$$Alias as [Alias]"
            ElseIf Rb_Display_Flds.Checked = True Then
                ' This builds a comma-separated select list from the user's chosen fields. If the
                ' list is empty, str_FieldsLists stays Nothing, TrimEnd throws, and the outer
                ' Catch ends the progress bar and shows the error.
                For i = 0 To GlobalVariable1.TCAAT_DisplayFldList18.Count - 1
                    str_FieldsLists = str_FieldsLists + GlobalVariable1.TCAAT_DisplayFldList18(i).ToString() + ","
                Next
                ' TrimEnd drops the trailing comma the loop leaves behind, so A,B, becomes A,B.
                str_FieldsLists = str_FieldsLists.TrimEnd(",")
            End If


            str_ObjectName = "PTComputation"
            WINCER_PF.processThread.Show("Loading Prof Tax Results...Please Wait")


            ObjConnection = Nothing
            ObjRecordset = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN picked
                ' matches the bitness of the running process.
                If IntPtr.Size = 4 Then

                    ObjConnection = CreateObject("ADODB.Connection")
                    ObjConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ObjConnection = CreateObject("ADODB.Connection")
                    ObjConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                ObjRecordset = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is the client-side cursor location, and the 1 and 3 passed to Open are
                ' a keyset cursor and optimistic locking.
                ObjRecordset.CursorLocation = 3

                ObjRecordset.Open("Select " & str_FieldsLists & " from  " & str_ObjectName & " ", ObjConnection, 1, 3)

                Try
                    ' HttpReplace runs here and again after the query. Its errors are ignored both
                    ' times, so it never stops the import.
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failed query closes the connection that is already open before reporting and
                ' returning.
                EndProgressBar()
                If ObjConnection IsNot Nothing Then ObjConnection.Close()
                ObjConnection = Nothing
                ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            GFName = "ProfTax"

            ' Sheets.Add makes the new sheet active, and every later step works on ActiveSheet, so
            ' the steps below depend on it staying active.
            ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ThisAddIn.Application.ActiveSheet.Name = "Mst_ProfTax"
                CurrentSheetName = ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Excel rejects a name already used in the workbook, so this fallback appends the
                ' current millisecond, giving for example Mst_ProfTax_437. If that name also
                ' collides, the error goes to the outer Catch.
                ThisAddIn.Application.ActiveSheet.Name = "Mst_ProfTax" & "_" & Now.Millisecond
                CurrentSheetName = ThisAddIn.Application.ActiveSheet.Name
            End Try


            Try
                ' Runs before the data lands on the sheet, and its errors are ignored.
                Delimiters()
            Catch ex As Exception

            End Try

            'insert recordset to excel starts here


            Query_Result = ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ObjRecordset, Destination:=ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            'insert recordset to excel ends here

            cDs = New DataSet
            ' Refresh writes a header row of field names from A1, followed by one row per record.
            Query_Result.Refresh()
            ' The rows are already on the sheet after Refresh, so the recordset and connection
            ' are no longer needed.
            ObjRecordset.Close()
            ObjRecordset = Nothing
            ObjConnection.Close()
            ObjConnection = Nothing

            Try
                ThisAddIn.Application.DisplayAlerts = False
                ' Selecting from A1 to the last filled cell on its right limits the $ replace to
                ' the header row, so any $ inside data values is kept.
                ThisAddIn.Application.Cells(1, 1).select()
                ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                str_FieldsLists = "$Name,$Address,$Parent,$TaxType as [Tax Type],$PayType as [Pay Type],$PayslipName as [Payslip Name],$AttendanceType as [Attendance Type],$LeaveType as [Leave Type],$CalculationPeriod as [Calculation Period],$RoundingMethod as [Rounding Method],$ComputationType as [Computation Type],$CalculationType as [Calculation Type],$PayStatType as  [Pay Stat Type],$ProfessionalTaxNumber as [Professional Tax Number],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_PrimaryGroup as [Primary Group],$_OnAccountValue as [On Account Value],$_CashOutFlow as [Cah OutFlow],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$CreatedDate as [Created On],$CreatedBy as [Created By],$AlteredOn as [Altered On],$AlteredBy as [Altered By],$$Alias as [Alias]"

                ' The 27 labels follow the default select list's column order, so each one
                ' overwrites the header written for the same field. A chosen field list keeps the
                ' headers that came from the query.
                If Rb_Default.Checked = True Then
                    ThisAddIn.Application.Cells(1, 1).Value = "Name"
                    ThisAddIn.Application.Cells(1, 2).Value = "Address"
                    ThisAddIn.Application.Cells(1, 3).Value = "Parent"
                    ThisAddIn.Application.Cells(1, 4).Value = "Tax Type"
                    ThisAddIn.Application.Cells(1, 5).Value = "Pay Type"
                    ThisAddIn.Application.Cells(1, 6).Value = "Payslip Name"
                    ThisAddIn.Application.Cells(1, 7).Value = "Attendance Type"
                    ThisAddIn.Application.Cells(1, 8).Value = "Leave Type"
                    ThisAddIn.Application.Cells(1, 9).Value = "Calculation Period"
                    ThisAddIn.Application.Cells(1, 10).Value = "Rounding Method"
                    ThisAddIn.Application.Cells(1, 11).Value = "Computation Type"
                    ThisAddIn.Application.Cells(1, 12).Value = "Calculation Type"
                    ThisAddIn.Application.Cells(1, 13).Value = "Pay Stat Type"
                    ThisAddIn.Application.Cells(1, 14).Value = "Professional Tax Number"
                    ThisAddIn.Application.Cells(1, 15).Value = "Opening Balance"
                    ThisAddIn.Application.Cells(1, 16).Value = "Closing Balance"
                    ThisAddIn.Application.Cells(1, 17).Value = "Primary Group"
                    ThisAddIn.Application.Cells(1, 18).Value = "On Account Value"
                    ThisAddIn.Application.Cells(1, 19).Value = "Cash OutFlow"
                    ThisAddIn.Application.Cells(1, 20).Value = "This Year Balance"
                    ThisAddIn.Application.Cells(1, 21).Value = "Previous Year Balance"
                    ThisAddIn.Application.Cells(1, 22).Value = "This Quarter Balance"
                    ThisAddIn.Application.Cells(1, 23).Value = "Created On"
                    ThisAddIn.Application.Cells(1, 24).Value = "Created By"
                    ThisAddIn.Application.Cells(1, 25).Value = "Altered On"
                    ThisAddIn.Application.Cells(1, 26).Value = "Altered By"
                    ThisAddIn.Application.Cells(1, 27).Value = "Alias"
                End If

                ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                ThisAddIn.Application.ActiveSheet.columns.autofit()
                ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ThisAddIn.Application.ActiveSheet.columns.autofit()


                ' The block from A1 to the last filled row and column is pasted transposed below it,
                ' clear of the source, and the rows between are deleted so that it starts at A3.
                ' Records then run across the columns and fields run down column A. If this fails,
                ' the exception is swallowed and the sheet stays untransposed.
                Try
                    ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The block's height comes from column A and its width from row 1, so a blank
                    ' Name cell or a blank header cuts the copy short.
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Dim srcRows As Integer = ThisAddIn.Application.Selection.Rows.Count
                    ThisAddIn.Application.Selection.Copy()
                    ' For example, a header plus four records gives srcRows = 5, so the paste
                    ' lands at A8, and deleting rows 3 to 7 lifts it to A3.
                    ThisAddIn.Application.ActiveSheet.Range("A" & (srcRows + 3)).Select()
                    ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                    ThisAddIn.Application.ActiveSheet.Range("A3:A" & (srcRows + 2)).EntireRow.Delete()

                Catch ex As Exception

                End Try

                ' Rows 1 and 2 still hold the untransposed header and first record, and deleting
                ' row 2 and then row 1 moves the transposed block up to A1. If the transpose
                ' failed, these deletes remove the header and the first record instead.
                ThisAddIn.Application.ActiveSheet.Cells(2, 1).Entirerow.delete
                ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.delete


                Try
                    ' After the transpose each default field sits on its own row in select-list
                    ' order. Rows 15 and 16 are the opening and closing balances, rows 18 to 23
                    ' are the on-account value, the cash outflow, the yearly and quarterly
                    ' balances and Created On, and row 25 is Altered On. These rows are
                    ' right-aligned from column B across every record. With a chosen field list,
                    ' the same row numbers are aligned whatever they hold.
                    ThisAddIn.Application.ActiveSheet.Range("B15:B16").Select()
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    ThisAddIn.Application.ActiveSheet.Range("B18:B23").Select()
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    ThisAddIn.Application.ActiveSheet.Range("B25").Select()
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try


                ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                With ThisAddIn.Application.ActiveWindow

                    ' Splitting after column 1, with no row split, and then freezing keeps the
                    ' field names in column A in view while scrolling across records.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With

                ThisAddIn.Application.ActiveWindow.FreezePanes = True
                ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ThisAddIn.Application.Range("A1").Select
                    ' The filter goes on the region around A1, and if it fails the sheet is simply
                    ' left unfiltered.
                    ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    ' Both run on the finished sheet, and any error in them is ignored.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' Five empty cells in row 2, columns A to E, are taken to mean no records came
                    ' back, since an empty cell's value compares equal to Nothing. Because the
                    ' test uses And rather than AndAlso, all five cells are read each time.
                    If ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                           ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                           ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                           ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                           ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        ' Clears the whole grid so that only the message written into A1 remains.
                        ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        ThisAddIn.Application.Selection.ClearContents()
                        ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        ThisAddIn.Application.ActiveSheet.columns.autofit()
                        ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' On success DisplayAlerts stays off, and only the Catch below turns it back on.
                ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Formatting failures end the progress display and restore alerts without any
                ' message, leaving the sheet as far as it got.
                EndProgressBar()
                ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Each Close sits in its own Try so that one failing Close neither skips the other nor
            ' stops the error message. On the normal path both objects are set to Nothing once
            ' closed, so these checks skip them.
            EndProgressBar()
            Try
                If ObjRecordset IsNot Nothing Then ObjRecordset.Close()
            Catch
            End Try
            Try
                If ObjConnection IsNot Nothing Then ObjConnection.Close()
            Catch
            End Try
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
