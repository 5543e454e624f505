' Fetches pay-head masters from Tally through an ODBC data source and lays them out as a formatted
' worksheet in the Excel add-in. Payroll_PayInfo first builds the SELECT field list, either from a
' fixed default set or from the user's chosen display fields. It then opens an ADO connection and
' recordset and pours the rows into a new sheet through a QueryTable. After that it rewrites the
' header row, turns the flag columns into Yes/No in the default layout, and applies alignment,
' number styles, a frozen header, an autofilter and column-name cleanup. Along the way it sets the
' form-level fields GFName and CurrentSheetName and changes Excel's screen-updating and alert
' settings.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Data
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.MsgBoxResult
Imports cls = WINCER_PF.clsControl
Imports WindowsApplication
Imports WINCER_Tab.CustomTabControl
Imports WINCER_GRD
Imports Microsoft.Win32
Imports System.Media
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports EXCEL = Microsoft.Office.Interop.Excel
Imports BL = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports WINCER_PF
Imports System.ComponentModel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The steps run strictly in order: field list, connection, recordset, new sheet, QueryTable
    ''' refresh, then formatting. Each later step assumes the sheet built by the earlier ones is the
    ''' active sheet.
    ''' </summary>
    Sub Payroll_PayInfo()
        Try

            Dim Senddata As String = Nothing
            Dim SendField As String = Nothing

            ' Every field is prefixed with "$" and given a bracketed alias, so the recordset
            ' columns already carry readable names. The 33 entries are in the same order as the
            ' header labels written to cells 1 to 33 further down.
            If Rb_Default.Checked = True Then
                Senddata = "$Name,$Address,$TaxType as [Tax Type],$PayType as [Pay Type],$PayslipName as [Payslip Name],$AttendanceType as [Attendance Type],$LeaveType as [Leave Type],$CalculationPeriod as [Calculation Period],$RoundingMethod as [Rounding Method],$ComputationType as [Computation Type],$CalculationType as [Calculation Type],$ITNature as [IT Nature],$ITComponent as [IT Component],$ServiceCategory as [Service Category],$IsCostCentresOn as [Is Cost Center On],$ShowinPayslip as [Show In Payslip],$UseForGratuity as [Use For Gratuity],$IsTDSProjected as [Is TDS Projected],$CalculationBasis as [Calculation Basis],$RoundingLimit as [Rounding Limit],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_PrimaryGroup as [Primary Group],$_OnAccountValue as [On Account Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance],$CreatedOn as [Created On],$CreatedBy as [Created By],$AlteredOn as [Altered On],$AlteredBy as [Altered By],$$Alias as [Alias]"
            ElseIf Rb_Display_Flds.Checked = True Then
                ' Each entry gets a trailing comma, and the last comma is trimmed afterwards. For
                ' example, "$Name" and "$Address" become "$Name,$Address," and then
                ' "$Name,$Address".
                For i As Integer = 0 To TCAAT_DisplayFldList20.Count - 1
                    Senddata = Senddata & TCAAT_DisplayFldList20.Item(i).ToString & ","
                Next
                Senddata = Senddata.TrimEnd(",")
            End If


            ' The Tally table being queried; it is joined into the SELECT text below.
            SendField = "PayHead"

            processThread.Show("Loading Salary Info Results...Please Wait")

            Dim con As Object = Nothing
            Dim rs As Object = Nothing

            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN is picked to
                ' match the process bitness, because an ODBC driver must match the bitness of the
                ' process that loads it.
                If IntPtr.Size = 4 Then
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC_9000;") ' 32 Bit Connection
                ElseIf IntPtr.Size = 8 Then
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC64_9000;") ' 64 Bit Connection
                End If

            Catch ex As Exception
                ' Any failure to open the connection is reported to the user as Tally not being
                ' open. The method then stops before any sheet is created.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                '.........................Recordset's cursor location property must be set before the connection is opened.
                rs = CreateObject("ADODB.Recordset")       'Open Recordset
                rs.CursorLocation = 3
                ' The query is plain string concatenation, for example "Select $Name,$Address from
                ' PayHead ". In ADO, 1 is adOpenKeyset and 3 is adLockOptimistic.
                rs.Open("Select " & Senddata & " from  " & SendField & " ", con, 1, 3)

                Try
                    ' Errors from HttpReplace are swallowed here and in its second call below, so
                    ' its result never stops the load.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failure opening the recordset gets the same "Tally is not opened" message and
                ' early exit as a failed connection.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Form-level label for this report. It is set before the sheet exists, and nothing in
            ' this method reads it.
            GFName = "SalaryInfo"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Excel throws when a sheet name already exists. The fallback appends "_" and
                ' Now.Millisecond (0 to 999), giving for example "Mst_SalaryInfo_437". A second
                ' clash escapes this handler and reaches the method-level Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_SalaryInfo"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_SalaryInfo" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Dim SQT1 As EXCEL.QueryTable
            Try
                Delimiters() '' To set Local Settings 
            Catch ex As Exception

            End Try

            ' Worksheets.Item(ActiveSheet.Index) resolves to the sheet just added, because
            ' Sheets.Add makes the new sheet active. The recordset itself is passed as the
            ' connection, and the output starts at A1 with the field names in row 1.
            SQT1 = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh copies the rows into the sheet. The connection is closed only afterwards,
            ' since the query table reads from the open recordset.
            SQT1.Refresh()

            con.Close()
            con = Nothing

            Try

                ' Suppresses Excel prompts during the bulk edits that follow.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects the header row from A1 to the cell before the first blank header. Any
                ' columns after such a gap are not touched by the replace below.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(EXCEL.XlDirection.xlToRight)).Select()


                ' Strips every "$" inside the selected header text, because xlPart matches partial
                ' contents. Field names that came back with the prefix then lose it.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", _
                                Replacement:="", LookAt:=EXCEL.XlLookAt.xlPart, _
                                SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                                SearchFormat:=False, _
                                ReplaceFormat:=False)
                ' In the default layout the headers are rewritten with fixed labels, so the sheet
                ' shows the same names whatever the driver returned for the aliases.
                If Rb_Default.Checked = True Then
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Address"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Tax Type"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Pay Type"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Payslip Name"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Attendance Type"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Leave Type"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Calculation Period"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Rounding Method"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Computation Type"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Calculation Type"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "IT Nature"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "IT Component"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Service Category"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Is Cost Center On"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Show In Payslip"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Use For Gratuity"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Is TDS Projected"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Calculation Basis"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "Rounding Limit"
                    Globals.ThisAddIn.Application.Cells(1, 21).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 22).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 23).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 24).value = "On Account Value"
                    Globals.ThisAddIn.Application.Cells(1, 25).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 26).value = "Previous Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 27).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 28).value = "Previous Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 29).value = "Created On"
                    Globals.ThisAddIn.Application.Cells(1, 30).value = "Created By"
                    Globals.ThisAddIn.Application.Cells(1, 31).value = "Altered On"
                    Globals.ThisAddIn.Application.Cells(1, 32).value = "Altered By"
                    Globals.ThisAddIn.Application.Cells(1, 33).value = "Alias"
                End If

                ' In the default layout, columns 15 to 18 (O to R) are Is Cost Center On, Show In
                ' Payslip, Use For Gratuity and Is TDS Projected. In display-field mode other
                ' fields can sit in these columns, so they are left as read. If row 2 is blank,
                ' End(xlDown) runs to the next filled cell or the bottom of the sheet.
                If Rb_Default.Checked = True Then
                ' Starts at O2 (Is Cost Center On) and extends down to the last contiguous filled
                ' cell.
                Globals.ThisAddIn.Application.Cells(2, 15).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(EXCEL.XlDirection.xlDown)).Select()

                ' "-1" must be replaced before "1". Otherwise -1 turns into "-Yes". The match is
                ' xlPart, which is safe here because in the default layout these columns hold
                ' only flag values.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", _
                               Replacement:="Yes", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", _
                               Replacement:="Yes", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", _
                               Replacement:="No", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)


                ' Same Yes/No conversion for column P (Show In Payslip).
                Globals.ThisAddIn.Application.Cells(2, 16).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(EXCEL.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", _
                               Replacement:="Yes", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", _
                               Replacement:="Yes", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", _
                               Replacement:="No", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)


                ' Same Yes/No conversion for column Q (Use For Gratuity).
                Globals.ThisAddIn.Application.Cells(2, 17).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(EXCEL.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", _
                               Replacement:="Yes", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", _
                               Replacement:="Yes", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", _
                               Replacement:="No", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)

                ' Same Yes/No conversion for column R (Is TDS Projected).
                Globals.ThisAddIn.Application.Cells(2, 18).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(EXCEL.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", _
                               Replacement:="Yes", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", _
                               Replacement:="Yes", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", _
                               Replacement:="No", LookAt:=EXCEL.XlLookAt.xlPart, _
                               SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, _
                               SearchFormat:=False, _
                               ReplaceFormat:=False)
                End If

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                ' First autofit, done after the data and headers are final but before the header
                ' row is bolded.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = EXCEL.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = EXCEL.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = EXCEL.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes everything above it, so header row 1
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = EXCEL.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = EXCEL.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Autofits again after bolding, because bold header text can be wider than the
                ' first fit allowed.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Try

                    ' By default-layout position, S:V are Calculation Basis, Rounding Limit,
                    ' Opening Balance and Closing Balance. X:AC run from On Account Value to
                    ' Created On, and AE is Altered On. Whole columns are right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("S2:V2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = EXCEL.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("X2:AC2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = EXCEL.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("AE2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = EXCEL.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try

                Try
                    ' Comma style goes on U:V, the opening and closing balances. It is applied by
                    ' column letter in both modes, so in display-field mode it falls on whatever
                    ' fields sit there.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("U:V").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    ' X:AB are On Account Value and the four year and quarter balances in the
                    ' default layout.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("X:AB").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 spans the contiguous data region around it. A failure, for
                    ' example on an empty sheet, is ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try


                Try
                    '--------------Replacing underscore with white space----------------------
                    HormoniseColName()
                    ' Runs after all formatting, so the header and sheet-name changes are the last
                    ' edits to the sheet's text.
                    HormoniseWorksheetName()

                Catch ex As Exception

                End Try

                Try
                    ' A result counts as empty when cells A2 to E2 are all blank. And (not
                    ' AndAlso) evaluates all five cells before deciding.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = vbNullString And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = vbNullString And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = vbNullString And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = vbNullString And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = vbNullString Then
                        ' A1:XFD1048576 is the full .xlsx grid, so every cell, headers included,
                        ' is cleared before the "No Records Found" note is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Alerts are left off when the method returns on this path. Only the handler below
                ' switches them back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False


            Catch ex As Exception
                ' Any failure while formatting ends the progress display and restores Excel
                ' alerts. The sheet stays as far as it was built.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' Failures not caught above end here with no message to the user. This includes an
            ' error in building the field list and a second sheet-name clash.
            EndProgressBar()
        End Try


    End Sub

End Class
