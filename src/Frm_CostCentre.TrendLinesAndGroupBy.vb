' Adds trendlines and charts for the cost-centre form, driven by shared DB_Trendline* settings
' that the trendline dialog fills in. DB_TrendLines checks the required columns and can first
' merge debit and credit into one signed column through Combine_Columns. It then fills blanks in
' the transpose column with zeros and sets the shared chart-placement flags. With group-by fields
' it hands off to PerformGroupBy, which aggregates, filters, exports to Excel and adds the
' trendline. Otherwise it saves the workbook, reads the primary and transpose columns from the
' file through OLE DB, and adds the trendline from that data.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports T_CAAT.ExtensionMethods

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Shows the tip-of-the-day form modally, so the form waits until the tip form is closed.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(sender As Object, e As System.EventArgs) Handles Btn_QuickTip.Click
        Dim TipOf_The_Day As Frm_TCAAT_TipOftheDay = New Frm_TCAAT_TipOftheDay
        TipOf_The_Day.ShowDialog()
    End Sub

    ''' <summary>
    ''' Pressing a key in this combo, or in the three combos below, closes its drop-down list so the
    ''' key goes to the text part.
    ''' </summary>
    Private Sub Cbo_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        Cbo_LedgerName.DroppedDown = False
    End Sub

    Private Sub M_Cbo_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles M_Cbo_LedgerName.KeyDown
        M_Cbo_LedgerName.DroppedDown = False
    End Sub

    Private Sub CC_Cbo_LoadGroup_KeyDown(sender As Object, e As KeyEventArgs)
        CC_Cbo_LoadGroup.DroppedDown = False
    End Sub

    Private Sub CC_Cbo_LedgerName_KeyDown(sender As Object, e As KeyEventArgs)
        CC_Cbo_LedgerName.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Trendline checkbox event 
    ''' </summary>
    Private Sub Chk_Trendlines_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Trendlines.CheckedChanged
        ' Only ticking the box does anything; unticking leaves both status strings as "True".
        If Chk_Trendlines.Checked = True Then

            Try
                ' The status flags are kept as the strings "True" rather than Boolean values.
                TCAAT_TrendlineStatus = "True"

                ''Code for DB Trendline
                DB_TrendLineStatus = "True"
                Try
                    ' ShowDialog blocks until the trendline dialog closes, and any exception it
                    ' raises is swallowed.
                    Dim Tline As New Frm_Trendline
                    Tline.ShowDialog()
                Catch ex As Exception

                End Try

            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Entry point for a trendline run; it expects the dialog to have filled DB_Trendline5 (primary
    ''' column) and DB_Trendline7 (column to transpose).
    ''' </summary>
    Public Sub DB_TrendLines()
        If DB_Trendline5 = "" Then
            MessageBox.Show("Please select Primary Column.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If DB_Trendline7 = "" Then
            MessageBox.Show("Please select Column to Transpose.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Alerts and screen updating stay off during the run; every path after this point turns
        ' them back on before it returns.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ''Combine debit and credit columns 
        Try
            If DB_Trendline1 = "CombineDebitAndCredit" Then
                Combine_Columns()
                ' Equal debit and credit columns make Combine_Columns show a message and write
                ' nothing, so the run stops here.
                If DB_Trendline2 = DB_Trendline3 Then
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try

        ' The blank-to-zero step runs only when msoffice holds exactly this string.
        If msoffice = "Excel.Application.14" Then
            Try
                ' Searches row 1 for a header cell whose whole text matches DB_Trendline7,
                ' ignoring case, and selects it.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:=DB_Trendline7, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt _
                    :=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:= _
                    Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                Dim active1 As String = Nothing
                active1 = Globals.ThisAddIn.Application.Selection.Address
                ' The converted address is used as both ends of an "X:X" range, which selects the
                ' whole transpose column.
                active1 = REMOVEALPHA(active1)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(active1 & ":" & active1 & "").Select()

                ' Replacing whole-cell empty values with "0" leaves no blanks in the transpose
                ' column before it is charted.
                Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, _
                       SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
                       SearchFormat:=False, ReplaceFormat:=False)

                ' Moves the selection back to A2 so the whole column is no longer selected.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try
        End If

        'Set chart
        If DB_Trendline15 = "Chart" Then
            ' These shared flags tell the chart code where to put the chart; "NewSheet" and
            ' "BelowOfData" apply only in worksheet mode.
            If DB_Trendline20 = "Worksheet" Then
                TrendChartDisplayForm = False
                If DB_Trendline17 = "NewSheet" Then
                    TrendChartNewsheet = True
                Else
                    TrendChartNewsheet = False
                End If

                If DB_Trendline18 = "BelowOfData" Then
                    TrendChartPositionBelow = True
                Else
                    TrendChartPositionBelow = False
                End If
            ElseIf DB_Trendline20 = "DisplayForm" Then
                ' In display-form mode the chart is not placed on a sheet, so both sheet placement
                ' flags are cleared.
                TrendChartDisplayForm = True
                TrendChartNewsheet = False
                TrendChartPositionBelow = False
            End If
        End If

        Try
            StartPrB()
            ' A non-empty DB_Trendline9 means group-by fields were chosen, and the aggregated path
            ' in PerformGroupBy is taken.
            If DB_Trendline9.Count <> 0 Then
                PerformGroupBy()
                EndPrb()
            Else

                'Code for simple grouping(If we group by any field(extracting a new sheet), then entire code is running

                WINCER_PF.processThread.Show("Adding Trendline...Please wait.")

                Try
                    ' The workbook is saved first because OLE DB reads the file on disk, not
                    ' unsaved edits in Excel.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    tabname = Globals.ThisAddIn.Application.ActiveSheet.Name

                    Dim MyConnection As OleDbConnection = New OleDbConnection
                    Dim ds2 As DataTable = New DataTable

                    ' HDR=YES makes row 1 the column names, so the bracketed header names in the
                    ' query below match the sheet's headers.
                    MyConnection = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    Try
                        MyConnection.Open()

                        'Get records from excel
                        Dim MyCommand As OleDbDataAdapter = New OleDbDataAdapter("Select [" & DB_Trendline5 & "],[" & DB_Trendline7 & "] from [" & tabname & "$]", MyConnection)

                        ' The query reads only the primary and transpose columns from the sheet,
                        ' addressed as "name$", into ds2.
                        MyCommand.Fill(ds2)
                    Finally
                        ' The connection is closed in Finally so the file is released even when
                        ' Open or Fill fails.
                        MyConnection.Close()
                    End Try

                    Try
                        ' Only display-form mode uses the rows just read; worksheet mode calls
                        ' AddTrendLine, which takes no table.
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(ds2)
                        Else
                            AddTrendLine()
                        End If

                    Catch ex As Exception
                        MessageBox.Show("Trendline could not be added. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try

                    If DB_Trendline15 = "Chart" Then
                        AdditionalOptions()
                    Else
                        AdditionalOptions()
                    End If
                Catch ex As Exception
                End Try
                EndPrb()
            End If

            EndPrb()

        Catch ex As Exception
        End Try
        ' Closes this form when the run ends, whichever branch was taken.
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
    ''' <summary>
    ''' Shared state for Combine_Columns: the used-range size and the found debit (d_n) and credit
    ''' (c_n) column numbers, which stay set between calls.
    ''' </summary>
    Dim column, MinusCol, OtherCol As Integer
    Dim row As Long
    Dim d_n, c_n As Integer
    ''' <summary>
    ''' Appends a new column named through CheckListOfFieldName("DR_CR") after the last used column.
    ''' It finds the debit and credit columns by their row-1 headers, ignoring case, and writes one
    ''' signed net amount for each data row.
    ''' </summary>
    Private Sub Combine_Columns()
        If DB_Trendline2 = DB_Trendline3 Then
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            MessageBox.Show("Both the Selected Debit and Credit column is Same", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If DB_Trendline4 = "Debit" Then
            MinusCol = column - 1
        ElseIf DB_Trendline4 = "Credit" Then
            MinusCol = column
        End If

        If MinusCol = column Then
            OtherCol = column - 1
        Else
            OtherCol = column
        End If

        ' Row and column counts come from the used range; the new header goes just after the last
        ' used column.
        row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
        column = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count

        Try
            'AddNewColumn
            FldName = CheckListOfFieldName("DR_CR")
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).value = FldName

            ' Read again after the header is written, so totalCol is the new column's index, e.g.
            ' 5 used columns give 6.
            totalCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count

            debitCol = DB_Trendline2
            creditCol = DB_Trendline3

            ' When no header matches, d_n and c_n keep whatever value they had before, starting at
            ' 0.
            For i As Integer = 1 To column
                If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value)) = LCase(debitCol) Then
                    d_n = i
                    Exit For
                End If
            Next

            For j As Integer = 1 To column
                If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, j).value)) = LCase(creditCol) Then
                    c_n = j
                    Exit For
                End If
            Next

            ' Rows from 2 through the used-range row count are treated as data, with row 1 as
            ' headers.
            For r = 2 To row
                ' Cell values are converted to Double, so blank cells read as 0 and fractional
                ' amounts are kept.
                Dim DebitVal As Double
                Dim CreditVal As Double
                DebitVal = Globals.ThisAddIn.Application.Cells(r, d_n).value
                CreditVal = Globals.ThisAddIn.Application.Cells(r, c_n).value
                ' A failure on one row is caught here, so only that row is skipped and the loop
                ' goes on.
                Try
                    ' Debit mode: when both sides are non-zero the amount is Credit minus Debit,
                    ' e.g. 500 and 200 give -300; when only Credit is set it is kept as is; when
                    ' only Debit is set it is written negated, e.g. 500 gives -500.
                    If DB_Trendline4 = "Debit" Then
                        If DebitVal <> 0 And CreditVal <> 0 Then
                            Dim TotVal = CreditVal - DebitVal
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = TotVal
                        ElseIf DebitVal = 0 Then
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = CreditVal
                        Else
                            ' A negative debit is written unchanged; a positive one is written as
                            ' text with a leading "-", e.g. 200 becomes "-200".
                            If DebitVal < 0 Then
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = DebitVal
                            Else
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = "-" & DebitVal
                            End If

                        End If
                    ElseIf DB_Trendline4 = "Credit" Then
                        ' Credit mode mirrors debit mode: debit 500 and credit 200 give 300, a
                        ' debit alone is kept, and a credit alone is negated, e.g. 500 becomes
                        ' "-500".
                        If CreditVal <> 0 And DebitVal <> 0 Then
                            Dim TotVal = DebitVal - CreditVal
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = TotVal
                        ElseIf CreditVal = 0 Then
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = DebitVal
                        Else
                            If CreditVal < 0 Then
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = CreditVal
                            Else
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = "-" & CreditVal
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
            ' Saving here lets the later OLE DB read see the new column.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Close()
        Catch ex As Exception

        End Try

        Close()

    End Sub

    ''' <summary>
    ''' Trendline done with Post DB
    ''' </summary>

    Protected Sub PerformGroupBy()
        ' Builds the aggregated result for the chosen group-by fields, filters it on the
        ' occurrence condition and exports it to Excel. It then adds the trendline from the
        ' exported data; in template mode it only logs the step.
        Try
            EmptyGlobalVariables()

            gReActualcond = Nothing
            gReGroupBy = Nothing
            gReGroupByQry = Nothing

            ' Field names are bracketed so names with spaces still work in the query text.
            gReFirstFld = "[" & DB_Trendline5 & "]"
            gReSecFld = "[" & DB_Trendline7 & "]"


            ' The primary column cannot also be a group-by field; DialogResult None keeps this
            ' form open so the user can change the choice.
            For i As Integer = 0 To DB_Trendline9.Count - 1
                If DB_Trendline5 = DB_Trendline9(i) Then
                    MessageBox.Show("Cannot Group By Field " & gReFirstFld & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                    DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            Next

            Try
                ' Copies the display fields from DB_Trendline19 as strings into a new list.
                gRESelFld_ToDis = New System.Collections.ArrayList
                For i As Integer = 0 To DB_Trendline19.Count - 1
                    gRESelFld_ToDis.Add(DB_Trendline19(i).ToString)
                Next
            Catch ex As Exception

            End Try

            If gReGroupBy <> Nothing Then
                gREQryStr = "Select " & gReFirstFld & "," & gReGroupByQry & " from [" & tabname & "] " & gReActualcond & " group by " & gReGroupBy & "" & gReFirstFld & " "
            End If
            GFName = "TrendLine"

            ' With eCTemp "Yes" the step is only recorded in the template log and no data is
            ' processed.
            If eCTemp = "Yes" Then
                temp_GFunName = "TrendLine"
                AddTo_TemplateLog(1)
            Else
                Dim GroupBy As FrmNavigate = New FrmNavigate
                Dim c1 As FrmNavigate = GroupBy
                Dim k As Integer

                ' FrmResultsEarlyBinding fills cDs; on False, the error text to show is in
                ' WINCER_Err_Msg.
                If FrmResultsEarlyBinding() = True Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndPrb()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Else
                    MessageBox.Show(WINCER_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndPrb()
                    Exit Sub
                End If

                ' The results are copied out before cDs is replaced, so cDs can be rebuilt from
                ' the filtered table.
                Dim tinctDt As System.Data.DataTable = cDs.Tables(0).Copy()
                cDs = New System.Data.DataSet

                ' Check selected trendline value OT is it grouoby
                Dim fieldName As String = Nothing
                Try
                    Dim strFlds As String()
                    ' The count column name comes from the first group-by field, e.g.
                    ' "[Region],[Dept]" gives "cnt_Region".
                    strFlds = gReGroupBy.Split(",")
                    fieldName = "cnt_" & strFlds(0).Replace("[", "").Replace("]", "")
                Catch exp As Exception

                End Try

                WINCER_PF.processThread.Show("Extracting data...Please wait.")
                ' Copy the results into a DataTable  
                Dim sourceTable As System.Data.DataTable
                ' DB_Trendline11 holds the occurrence threshold; CInt throws if it is not a whole
                ' number.
                k = CInt(DB_Trendline11)
                Try
                    If DB_Trendline10 = "Occurence" Then
                        ' With "Occurence", only rows whose count is greater than k remain, e.g. k
                        ' = 2 keeps counts of 3 and up. CopyToDataTable throws when no row
                        ' matches, which ends in the message below.
                        sourceTable = tinctDt.Select("[" & fieldName & "] " & " > " & k & "").CopyToDataTable()
                    Else
                        sourceTable = tinctDt
                    End If
                Catch ex As Exception
                    MessageBox.Show("Please select a valid condition for trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                cDs.Tables.Add(sourceTable)
                AddToAuditLog(cDs.Tables(0).Rows.Count)
                GroupBy.DataGridView1.DoubleBuffered(True)
                GroupBy.DataGridView1.DataSource = cDs.Tables(0)
                Dim d As DataSet
                ' The grid is bound only long enough for Extract_Result_from_CDs to read it; its
                ' result becomes the new cDs, and the grid is then unbound.
                d = Extract_Result_from_CDs(GroupBy.DataGridView1)
                cDs = New DataSet
                cDs = d.Copy
                GroupBy.DataGridView1.DataSource = Nothing
                c1.ExportToExcel()
                EndPrb()
                Try
                    ' TL_ExtractValue "Empty" means the export produced no rows, so no trendline
                    ' is attempted.
                    If TL_ExtractValue = "Empty" Then
                        MessageBox.Show("No records available to generate trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If
                Catch ex As Exception

                End Try
                WINCER_PF.processThread.Show("Adding trendline...Please wait.")
                Try

                    ' Display-form mode passes the extracted table; worksheet mode adds the
                    ' trendline to the exported sheet.
                    If DB_Trendline20 = "DisplayForm" Then
                        addTrendlineNewlogic(cDs.Tables(0))
                    Else
                        AddTrendLine()
                    End If

                Catch ex As Exception

                End Try

                AdditionalOptions()
                EndPrb()
                c1 = Nothing
            End If

        Catch ex As Exception

        End Try
    End Sub


End Class
