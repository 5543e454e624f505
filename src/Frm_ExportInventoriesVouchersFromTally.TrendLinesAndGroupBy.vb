' Builds a trendline from columns of the active Excel sheet. It can first net a debit and a credit
' column into a new column, or group the rows before drawing. The checkbox handler raises the
' trendline status flags and opens the settings dialog. DB_TrendLines then checks the DB_Trendline
' choices and picks a path: with no group-by columns it reads the two chosen columns from the
' workbook file through OLE DB, and with group-by columns it hands over to PerformGroupBy, which
' filters and exports grouped results. Both paths draw with AddTrendLine or addTrendlineNewlogic,
' then call AdditionalOptions. Excel alerts and screen updating stay off until DB_TrendLines
' exits.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCER_PF
Imports T_CAAT.ExtensionMethods

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used-column count of the active sheet, taken by Combine_Columns before the new header is
    ''' written one column to the right of it.
    ''' </summary>
    Dim column As Integer
    Dim MinusCol As Integer
    Dim OtherCol As Integer
    ''' <summary>
    ''' Used-row count; rows 2 through this value are netted, row 1 being the header.
    ''' </summary>
    Dim row As Long
    ''' <summary>
    ''' One-based header positions of the debit and credit columns found by Combine_Columns; as
    ''' fields they keep their last value when no header matches.
    ''' </summary>
    Dim d_n As Integer
    Dim c_n As Integer

    ''' <summary>
    ''' Only checking the box acts: it sets the function name, raises both trendline status flags
    ''' and opens Frm_Trendline modally. Unchecking does nothing, and any error from the dialog is
    ''' ignored.
    ''' </summary>
    Private Sub Chk_Trendlines1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Trendlines1.CheckedChanged
        If Chk_Trendlines1.Checked = True Then
            GFName = "Inventory_Transaction"

            Try
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"

                Try
                    Dim frm1 = New Frm_Trendline
                    frm1.ShowDialog()
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Runs once the settings are chosen: DB_Trendline5 is the primary column, DB_Trendline7 the
    ''' column to transpose, DB_Trendline9 the group-by list, and DB_Trendline15, 17, 18 and 20 set
    ''' the chart placement.
    ''' </summary>
    Sub DB_TrendLines()

        ' Alerts and screen updating go off here, so every exit below, early or final, turns them
        ' back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Both required columns are checked before anything on the sheet is changed.
        If DB_Trendline5 = "" Then
            MessageBox.Show("Please select Primary Column.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub

        End If

        If DB_Trendline7 = "" Then
            MessageBox.Show("Please select Column to Transpose.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub

        End If
        Try

            ' Netting runs before the trendline, so the sheet and the saved file read below hold
            ' the new column. An exception rethrown by Combine_Columns stops here with its
            ' message.
            If DB_Trendline1 = "CombineDebitAndCredit" Then

                Combine_Columns()
                ' Combine_Columns refuses the same column for debit and credit; the trendline
                ' is then not built.
                If DB_Trendline2 = DB_Trendline3 Then
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try

        ' Only under this Excel version string are blanks in the transpose column filled with 0.
        ' The header is found in row 1 by a whole, case-insensitive match, and its address goes
        ' through REMOVEALPHA to select that column. If no header matches, Find returns Nothing,
        ' the Select call fails and the ignored error skips the fill.
        If msoffice = "Excel.Application.14" Then

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Find(What:=DB_Trendline7 & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                    :=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                    :=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select
                Dim End_columns As String = Nothing
                End_columns = Globals.ThisAddIn.Application.Selection.Address
                End_columns = REMOVEALPHA(End_columns)

                Globals.ThisAddIn.Application.ActiveSheet.Columns(End_columns & ":" & End_columns & "").Select

                Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Catch ex As Exception
            End Try
        End If


        ' Placement flags are set only for a chart. Worksheet takes the new-sheet and below-data
        ' choices, DisplayForm clears both and uses the form, and any other DB_Trendline20 value
        ' leaves the flags as they were.
        If DB_Trendline15 = "Chart" Then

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
                TrendChartDisplayForm = True
                TrendChartNewsheet = False
                TrendChartPositionBelow = False
            End If

        End If

        Try

            StartPrB()

            ' A non-empty group-by list sends the work to PerformGroupBy; otherwise the two chosen
            ' columns are read straight from the sheet.
            If DB_Trendline9.Count <> 0 Then

                PerformGroupBy()
                EndPrb()
            Else
                processThread.Show("Adding Trendline...Please wait.")
                Try
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    tabname = Globals.ThisAddIn.Application.ActiveSheet.Name

                    Dim excelConn As New OleDbConnection
                    Dim Dt As New DataTable

                    ' ACE OLE DB opens the workbook file at FullName with the first row as
                    ' headers, so it sees the sheet as last saved. Combine_Columns saves the
                    ' workbook, which is how a new netted column reaches this read.
                    excelConn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";" &
                                                    "Extended Properties=""Excel 12.0;HDR=YES;""")
                    excelConn.Open()

                    ' Closing brackets in names are doubled so a header such as A]B stays inside
                    ' its brackets; the sheet is addressed as its name followed by $.
                    Dim strQuery As String = "Select [" & Replace(DB_Trendline5, "]", "]]") & "],[" & Replace(DB_Trendline7, "]", "]]") & "] from [" & tabname & "$]"

                    Dim da As OleDbDataAdapter
                    da = New OleDbDataAdapter(strQuery, excelConn)

                    Try
                        da.Fill(Dt)
                    Finally
                        ' The connection closes even when Fill throws.
                        excelConn.Close()
                    End Try

                    Try

                        ' DisplayForm draws from the table just read, while other choices use
                        ' AddTrendLine, which takes no table. A drawing failure is ignored, so
                        ' AdditionalOptions still runs.
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(Dt)
                        Else
                            AddTrendLine()
                        End If
                    Catch ex As Exception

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
            ' EndPrb may run twice on one path. After this the form closes and Excel alerts and
            ' screen updating come back on, whatever failed above.
            EndPrb()
        Catch ex As Exception

        End Try
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Writes a netted column from the debit column DB_Trendline2 and the credit column
    ''' DB_Trendline3, with DB_Trendline4 choosing the side that turns negative, then saves the
    ''' workbook. If both names are the same, it shows a message and writes nothing.
    ''' </summary>
    Private Sub Combine_Columns()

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

        End If

        ' Counts come from UsedRange. totalCol, recounted after the new header is written, points
        ' at that new column as long as the used range starts in column A.
        row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
        column = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count


        Try

            FldName = ""
            FldName = CheckListOfFieldName("DR_CR")

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).value = FldName

            totalCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
            debitCol = DB_Trendline2
            creditCol = DB_Trendline3

            ' Headers match case-insensitively, the first match wins, and only the original
            ' columns are searched.
            For d = 1 To column

                If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, d).[value])) = LCase(debitCol) Then
                    d_n = d

                    Exit For
                End If

            Next

            For c = 1 To column

                If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, c).[value])) = LCase(creditCol) Then
                    c_n = c

                    Exit For
                End If

            Next


            ' Cells read through Application refer to the active sheet. A value that cannot become
            ' a Double raises outside the inner handler, ends the loop and is rethrown to
            ' DB_TrendLines.
            For r As Long = 2 To row

                Dim a As Double
                Dim b As Double

                ' Both cells are converted to Double, so fractional amounts are kept when
                ' netting.
                a = Globals.ThisAddIn.Application.Cells(r, d_n).value
                b = Globals.ThisAddIn.Application.Cells(r, c_n).value

                Try
                    ' In Debit mode the net is credit minus debit when both are non-zero. Only
                    ' credit gives the credit as it stands. Only debit gives the debit with a
                    ' minus sign, kept as is if already negative. For example, 500 and 200 give
                    ' -300, 0 and 200 give 200, and 500 and 0 give -500.
                    If DB_Trendline4 = "Debit" Then
                        If a <> 0 And b <> 0 Then
                            Dim total As Double = 0

                            total = b - a

                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = total

                        ElseIf a = 0 Then
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = b
                        Else
                            If a < 0 Then
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = a
                            Else
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = "-" & a
                            End If
                        End If
                    ElseIf DB_Trendline4 = "Credit" Then
                        ' Credit mode mirrors Debit. It gives debit minus credit when both are
                        ' non-zero, the debit alone as it stands, or the credit alone with a minus
                        ' sign. For example, 500 and 200 give 300, 500 and 0 give 500, and 0 and
                        ' 200 give -200.
                        If b <> 0 And a <> 0 Then
                            Dim total As Double = 0

                            total = a - b

                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = total

                        ElseIf b = 0 Then
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = a
                        Else
                            If b < 0 Then
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = b
                            Else
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = "-" & b
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next

            ' Saving puts the new column into the file that the OLE DB read in DB_TrendLines
            ' opens.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            Me.Close()

        Catch ex As Exception
            Throw
        End Try
        Me.Close()

    End Sub
    ''' <summary>
    ''' Resets the query globals and refuses grouping by the primary column. It then takes results
    ''' from FrmResultsEarlyBinding, can keep only groups whose count exceeds DB_Trendline11,
    ''' exports them and draws the trendline. With eCTemp set to Yes it only writes a template log
    ''' entry.
    ''' </summary>
    Protected Sub PerformGroupBy()
        Try
            EmptyGlobalVariables()
            gReActualcond = Nothing

            gReGroupBy = Nothing
            gReGroupByQry = Nothing
            gReFirstFld = "[" & DB_Trendline5 & "]"
            gReSecFld = "[" & DB_Trendline7 & "]"

            ' The primary column may not appear in the group-by list; this check leaves with
            ' DialogResult None.
            For d As Integer = 0 To DB_Trendline9.Count - 1 Step 1

                If DB_Trendline5 = DB_Trendline9.Item(d) Then

                    MessageBox.Show("Cannot Group By Field " & gReFirstFld & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If

            Next


            Try

                ' DB_Trendline19 items are copied as strings into the list of fields to display;
                ' an error while copying is ignored.
                gRESelFld_ToDis = New ArrayList
                For cs As Integer = 0 To DB_Trendline19.Count - 1 Step 1
                    gRESelFld_ToDis.Add(DB_Trendline19.Item(cs).ToString)

                Next

            Catch ex As Exception

            End Try

            If gReGroupBy <> Nothing Then
                gREQryStr = "Select " & gReFirstFld & "," & gReGroupByQry & " from [" & tabname & "] " & gReActualcond & " group by " & gReGroupBy & gReFirstFld & " "
            End If

            GFName = "TrendLine"
            If eCTemp = "Yes" Then
                temp_GFunName = "TrendLine"
                AddTo_TemplateLog(1)
            Else
                Dim frm As New FrmNavigate

                With frm

                    ' The rows are read afterward from cDs.Tables(0). A false result shows
                    ' WINCER_Err_Msg and an empty table shows No Records Found, and both end the
                    ' run.
                    If FrmResultsEarlyBinding() Then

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

                    ' The table is copied before cDs is replaced because a DataTable can belong to
                    ' only one DataSet, and this copy, or a filtered one, is added to the new cDs
                    ' below.
                    Dim dt1 As DataTable = cDs.Tables(0).Copy()
                    cDs = New DataSet

                    Dim CountFld As String = Nothing

                    Try
                        ' The count column is cnt_ followed by the first group-by field without
                        ' brackets; for [Party],[Item] that is cnt_Party.
                        Dim words As String() = gReGroupBy.Split(New Char() {","c})
                        CountFld = "cnt_" & words(0).Replace("[", "").Replace("]", "")
                    Catch ex As Exception

                    End Try

                    processThread.Show("Extracting data...Please wait.")
                    Dim iVal As Integer = CInt(DB_Trendline11)
                    Dim dtChk As DataTable
                    Try
                        ' Occurence keeps only groups whose count is strictly greater than
                        ' DB_Trendline11: with 3, a count of 5 stays and a count of 3 goes.
                        ' CopyToDataTable throws when no row matches, and that error shows the
                        ' message below.
                        If DB_Trendline10 = "Occurence" Then

                            dtChk = dt1.Select("[" & CountFld & "]  > " & iVal & "").CopyToDataTable()
                        Else
                            dtChk = dt1
                        End If
                    Catch ex As Exception
                        MessageBox.Show("Please select a valid condition for trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try

                    cDs.Tables.Add(dtChk)

                    ' The audit log gets the filtered row count. The grid then feeds
                    ' Extract_Result_from_CDs, whose copy becomes cDs before the grid is unbound
                    ' and the results are exported.
                    AddToAuditLog(cDs.Tables(0).Rows.Count)
                    .DataGridView1.DoubleBuffered(True)
                    .DataGridView1.DataSource = cDs.Tables(0)

                    Dim dbs As DataSet = Extract_Result_from_CDs(.DataGridView1)
                    cDs = New DataSet
                    cDs = dbs.Copy

                    .DataGridView1.DataSource = Nothing

                    .ExportToExcel()

                    EndPrb()

                    Try
                        ' TL_ExtractValue is checked after the export; a value of Empty ends the
                        ' run before anything is drawn.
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

                        ' DisplayForm draws from the extracted result table. A drawing failure is
                        ' ignored, so AdditionalOptions still runs.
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
