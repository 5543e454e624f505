' Builds a trendline from two user-chosen columns of the active Excel sheet, using option values
' held in the DB_Trendline globals. DB_TrendLines checks the two column choices and can first add
' a signed debit/credit column through Combine_Columns. Under one Excel version it fills blanks in
' the transposed column, and it sets the chart placement flags. When DB_Trendline9 is empty it
' reads the two columns from the saved workbook file through OLE DB; otherwise PerformGroupBy
' fetches grouped rows, can filter them by occurrence count and exports them. Both paths end with
' addTrendlineNewlogic or AddTrendLine, followed by AdditionalOptions.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb
Imports T_CAAT.clsChartTooltip
Imports T_CAAT.GlobalVariable1
Imports T_CAAT.clsGroupBy
Imports T_CAAT.clsPercentOf
Imports T_CAAT.clsStatOps
Imports T_CAAT.clsCalCulativeTotal
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports WINCER_GRD.Grid
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports iTextSharp.text
Imports iTextSharp
Imports iTextSharp.text.pdf
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Management
Imports Excel
Imports T_CAAT.clsCSVDelimeter
Imports WINCER_PF
Imports T_CAAT.ExtensionMethods

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used-range column count of the active sheet, set by Combine_Columns before it writes the new
    ''' DR_CR header one column to the right.
    ''' </summary>
    Private column As Integer
    Private MinusCol As Integer
    Private OtherCol As Integer
    ''' <summary>
    ''' Used-range row count; Combine_Columns walks data rows 2 through this value.
    ''' </summary>
    Private row As Long
    ''' <summary>
    ''' Column index of the debit header found by Combine_Columns; it keeps its value between calls.
    ''' </summary>
    Private d_n As Integer
    ''' <summary>
    ''' Column index of the credit header found by Combine_Columns; it also keeps its value between
    ''' calls.
    ''' </summary>
    Private c_n As Integer
    Sub DB_TrendLines()

        ' Alerts and screen updating stay off while the sheet is edited and are switched back on
        ' after Close at the end of the main branch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both the primary column (DB_Trendline5) and the column to transpose (DB_Trendline7) must
        ' be set; an empty value shows a message and nothing else runs.
        If DB_Trendline5 = "" Then
            MessageBox.Show("Please select Primary Column.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            If DB_Trendline7 = "" Then
                MessageBox.Show("Please select Column to Transpose.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Try
                    ' Combine_Columns runs only in the combine mode; any exception it rethrows is
                    ' shown, the form closes and no trendline is built.
                    If DB_Trendline1 = "CombineDebitAndCredit" Then
                        Combine_Columns()
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Close()
                    Exit Sub
                End Try
                ' For this Excel version string only, the header of the transposed column is
                ' located in row 1 and matching cells in that column are replaced with 0. Find
                ' returns Nothing when no header matches, so .Select raises and the empty Catch
                ' skips the replacement.
                If msoffice = "Excel.Application.14" Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:=DB_Trendline7, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:= _
                        Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:= _
                        False).Select()

                        Dim col As String = Nothing
                        ' The address of the found header cell is passed to REMOVEALPHA, and the
                        ' result is used as both ends of a Columns range to select that whole
                        ' column.
                        col = Globals.ThisAddIn.Application.Selection.Address
                        col = REMOVEALPHA(col)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(col & ":" & col & "").Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Catch ex As Exception
                    End Try
                End If
                ' Worksheet mode takes the new-sheet and below-data choices from DB_Trendline17
                ' and DB_Trendline18, and DisplayForm mode clears both; any other DB_Trendline20
                ' value leaves the three flags as they were.
                If (DB_Trendline15) = "Chart" Then
                    If (DB_Trendline20) = "Worksheet" Then
                        TrendChartDisplayForm = False
                        If (DB_Trendline17) = "NewSheet" Then
                            TrendChartNewsheet = True
                        Else
                            TrendChartNewsheet = False
                        End If
                        If (DB_Trendline18) = "BelowOfData" Then
                            TrendChartPositionBelow = True
                        Else
                            TrendChartPositionBelow = False
                        End If
                    ElseIf (DB_Trendline20) = "DisplayForm" Then
                        TrendChartDisplayForm = True
                        TrendChartNewsheet = False
                        TrendChartPositionBelow = False
                    End If

                End If
                Try

                    StartPrB()

                    ' An empty DB_Trendline9 means no grouping, so the two columns are read
                    ' directly; otherwise PerformGroupBy builds the data.
                    If DB_Trendline9.Count = 0 Then

                        processThread.Show("Adding Trendline...Please wait.")

                        Try
                            ' The workbook is read from its file on disk, so only saved content is
                            ' seen; Combine_Columns saves before this point, so its new column is
                            ' included.
                            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                            tabname = Globals.ThisAddIn.Application.ActiveSheet.Name
                            Dim con As New OleDbConnection
                            Dim dtData As New DataTable
                            ' HDR=YES treats the first sheet row as column names, which lets the
                            ' query name columns by their header text.
                            con = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                            con.Open()
                            ' Any ']' is removed from each name before it is wrapped in brackets,
                            ' and the sheet name gets the '$' suffix the Excel provider uses for a
                            ' whole worksheet.
                            Dim qry As String = "Select [" & Replace(DB_Trendline5, "]", "") & "],[" & Replace(DB_Trendline7, "]", "") & "] from [" & tabname & "$]"
                            Dim da As New OleDbDataAdapter(qry, con)
                            Try
                                da.Fill(dtData)
                            Finally
                                con.Close()
                            End Try
                            Try
                                ' The form view charts the fetched table, while the worksheet view
                                ' calls AddTrendLine without it.
                                If DB_Trendline20 = "DisplayForm" Then
                                    addTrendlineNewlogic(dtData)
                                Else
                                    AddTrendLine()
                                End If
                            Catch ex As Exception
                                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End Try
                            ' AdditionalOptions runs in both branches, so the Chart setting makes
                            ' no difference at this point.
                            If DB_Trendline15 = "Chart" Then
                                AdditionalOptions()
                            Else
                                AdditionalOptions()
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Try
                        EndPrb()
                    Else

                        Call PerformGroupBy()
                        EndPrb()
                    End If

                    EndPrb()
                Catch ex As Exception

                End Try
                ' The form closes whether or not charting succeeded, because exceptions from the
                ' calls above end in an empty Catch.
                Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds a signed DR_CR column after the last used column, filled row by row from the chosen
    ''' debit and credit columns, then saves the workbook. DB_Trendline4 decides which side is
    ''' turned negative.
    ''' </summary>
    Private Sub Combine_Columns()
        ' Identical debit and credit names end the method with a message and a normal return, so
        ' DB_TrendLines carries on with the sheet unchanged.
        If DB_Trendline2 = DB_Trendline3 Then
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            MessageBox.Show("Both the Selected Debit and Credit column is Same", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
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

            ' row and column are read before the header is written, so column is the last existing
            ' column and column + 1 is the new one.
            row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
            column = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count

            Try
                ' CheckListOfFieldName supplies the header text for the new column from the base
                ' name DR_CR.
                FldName = CheckListOfFieldName("DR_CR")
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).value = FldName
                ' totalCol is read after the header is written, so the used range already includes
                ' the new column.
                totalCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
                debitCol = DB_Trendline2
                creditCol = DB_Trendline3
                ' The header search is case-insensitive and keeps the first match. It scans only
                ' the original columns, and an empty header cell met before the match raises here.
                For i As Integer = 1 To column
                    If LCase(Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value.ToString) = LCase(debitCol) Then
                        d_n = i
                        Exit For
                    End If
                Next
                For i As Integer = 1 To column
                    If LCase(Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value.ToString) = LCase(creditCol) Then
                        c_n = i
                        Exit For
                    End If
                Next
                ' Data rows start at 2 because row 1 holds the headers.
                For i As Long = 2 To row
                    ' Cell values are converted to Double. Blanks become 0. A value that cannot be
                    ' converted raises before the inner Try and ends the whole loop through the
                    ' outer Catch.
                    Dim DR_Value As Double
                    Dim CR_Value As Double
                    DR_Value = Globals.ThisAddIn.Application.Cells(i, d_n).value
                    CR_Value = Globals.ThisAddIn.Application.Cells(i, c_n).Value
                    ' A failed write for one row is ignored and the loop moves on to the next row.
                    Try
                        ' Debit mode examples: DR 500, CR 300 gives -200. DR 0, CR 300 gives 300.
                        ' DR 500, CR 0 gives -500. DR -200, CR 0 stays -200.
                        If DB_Trendline4 = "Debit" Then
                            If DR_Value <> 0 And CR_Value <> 0 Then
                                Dim Subst As Double
                                Subst = CR_Value - DR_Value
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = Subst
                            ElseIf DR_Value = 0 Then
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = CR_Value
                            Else
                                If DR_Value < 0 Then
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = DR_Value
                                Else
                                    ' A positive value is negated by prefixing a minus sign, so
                                    ' the cell receives text such as "-500" rather than a Double.
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = "-" & DR_Value
                                End If
                            End If
                        ElseIf DB_Trendline4 = "Credit" Then
                            If CR_Value <> 0 And DR_Value <> 0 Then
                                Dim sibSt As Double
                                sibSt = DR_Value - CR_Value
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = sibSt
                            ElseIf CR_Value = 0 Then
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = DR_Value
                            Else
                                If CR_Value < 0 Then
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = CR_Value
                                Else
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = "-" & CR_Value
                                End If
                            End If

                        End If

                    Catch ex As Exception
                    End Try
                Next

                ' Saving writes the new column to the file that DB_TrendLines then opens through
                ' OLE DB.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Close()
            Catch ex As Exception
                ' Errors are rethrown to DB_TrendLines, which shows the message and closes the
                ' form.
                Throw
            End Try
        End If
        Close()
    End Sub
    ''' <summary>
    ''' Runs the grouped path. It clears the shared query globals and rejects a primary column
    ''' listed in DB_Trendline9. It then fetches results into cDs through FrmResultsEarlyBinding,
    ''' can keep only groups above an occurrence count, exports the rows through a FrmNavigate and
    ''' charts them.
    ''' </summary>
    Protected Sub PerformGroupBy()
        Try
            EmptyGlobalVariables()
            gReActualcond = Nothing
            gReGroupBy = Nothing
            gReGroupByQry = Nothing
            ' The chosen columns are wrapped in brackets for use as field names in the grouped
            ' query.
            gReFirstFld = "[" & DB_Trendline5 & "]"
            gReSecFld = "[" & DB_Trendline7 & "]"

            ' ''Verify that the selected fld is allowed for GroupBy
            For i As Integer = 0 To DB_Trendline9.Count - 1
                If DB_Trendline5 = DB_Trendline9(i) Then
                    MessageBox.Show("Cannot Group By Field " & gReFirstFld & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            Next
            Try
                ' gRESelFld_ToDis gets a string copy of each DB_Trendline19 entry; a failure while
                ' copying is ignored and leaves a partial list.
                gRESelFld_ToDis = New ArrayList
                For j As Integer = 0 To DB_Trendline19.Count - 1
                    gRESelFld_ToDis.Add(DB_Trendline19(j).ToString)
                Next
            Catch exp As Exception

            End Try
            If gReGroupBy <> vbNullString Then
                gREQryStr = "Select " & gReFirstFld & "," & gReGroupByQry & " from [" & tabname & "] " & gReActualcond & " group by " & gReGroupBy & gReFirstFld & " "
            End If
            GFName = "TrendLine"
            ' When eCTemp is Yes, the step is only recorded in the template log, and nothing is
            ' fetched or charted.
            If eCTemp = "Yes" Then
                temp_GFunName = "TrendLine"
                Call AddTo_TemplateLog(1)
            Else
                Dim Res As New FrmNavigate()
                With Res

                    ' FrmResultsEarlyBinding fills cDs. A False result shows WINCER_Err_Msg, and
                    ' an empty first table ends the method without a message.
                    If FrmResultsEarlyBinding() Then
                        If cDs.Tables(0).Rows.Count = 0 Then
                            EndPrb()
                            Exit Sub
                        End If

                    Else
                        MessageBox.Show(WINCER_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        EndPrb()
                        Exit Sub
                    End If

                    ' Copy gives a table that belongs to no DataSet, so it can be added to the new
                    ' cDs below.
                    Dim dtTrendlineData As DataTable = cDs.Tables(0).Copy
                    cDs = New DataSet
                    Dim groupByName As String = Nothing
                    Try

                        ' The count column name is cnt_ plus the first group-by field without
                        ' brackets, so "[Account],[Month]" gives cnt_Account. If gReGroupBy is
                        ' Nothing, the split raises, the Catch ignores it and groupByName stays
                        ' Nothing.
                        Dim tokens() As String = gReGroupBy.Split(",")
                        groupByName = "cnt_" & tokens(0).Replace("[", "").Replace("]", "")

                    Catch ex As Exception
                    End Try

                    processThread.Show("Extracting data...Please wait.")

                    Dim occ As Integer
                    ' occ takes DB_Trendline11 through implicit conversion to Integer.
                    occ = DB_Trendline11

                    Dim dvTrendlineData As DataTable
                    Try
                        ' In Occurence mode only groups with a count strictly above occ are kept;
                        ' with occ 2, counts 1, 3 and 5 keep the last two. CopyToDataTable raises
                        ' when no row matches, and Select raises for a missing count column; both
                        ' lead to the message below.
                        If DB_Trendline10 = "Occurence" Then
                            dvTrendlineData = dtTrendlineData.Select("[" & groupByName & "]  > " & occ & "").CopyToDataTable()
                        Else
                            dvTrendlineData = dtTrendlineData
                        End If

                    Catch ex As Exception
                        MessageBox.Show("Please select a valid condition for trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try
                    cDs.Tables.Add(dvTrendlineData)


                    ' The audit log records the row count after filtering.
                    AddToAuditLog(cDs.Tables(0).Rows.Count)

                    .DataGridView1.DoubleBuffered(True)

                    .DataGridView1.DataSource = cDs.Tables(0)

                    Dim altCds As DataSet
                    ' The grid is bound first because Extract_Result_from_CDs reads from it. cDs
                    ' is then replaced with a copy of the result, and the grid is unbound before
                    ' ExportToExcel.
                    altCds = Extract_Result_from_CDs(.DataGridView1)
                    cDs = New DataSet
                    cDs = altCds.Copy
                    .DataGridView1.DataSource = Nothing
                    .ExportToExcel()
                    EndPrb()

                    Try
                        ' A TL_ExtractValue of Empty after the export means there is nothing to
                        ' chart, so the method returns after turning screen updating and alerts
                        ' back on.
                        If TL_ExtractValue = "Empty" Then
                            MessageBox.Show("No records available to generate trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Exit Sub
                        End If
                    Catch ex As Exception
                    End Try

                    processThread.Show("Adding trendline...Please wait.")

                    Try
                        ' Charting failures are ignored here, and AdditionalOptions still runs
                        ' afterwards.
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(cDs.Tables(0))
                        Else
                            AddTrendLine()
                        End If


                    Catch ex As Exception
                    End Try
                    AdditionalOptions()

                    EndPrb()

                End With

            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
