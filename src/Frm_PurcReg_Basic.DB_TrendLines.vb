' Drives trendline generation for the purchase-register form from settings held in shared global
' variables, mainly the DB_Trendline fields. DB_TrendLines checks the required column choices and
' can first build a net debit/credit column through Combine_Columns. It then fills blanks in the
' chosen value column with 0 and sets the chart placement flags. From there it takes one of two
' paths. With group-by fields, PerformGroupBy runs the grouped result through the results helpers,
' filters it by occurrence count, exports it and adds the trendline; without them, the two chosen
' columns are read from the workbook file over OLE DB.
Imports ExcelAddIn1.GlobalVariable1
Imports WINCER_GRD
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports WINCER_PF.processThread
Imports Newtonsoft.Json.Linq
Imports Range = Microsoft.Office.Interop.Excel.Range
Imports WORD = Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports WINCER_Tab.CustomTabControl
Imports Section = System.Drawing.Printing.PrinterSettings.PaperSizeCollection
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports Newtonsoft.Json
Imports WINCER_PF
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Mixpanel
Imports T_CAAT.ExtensionMethods
Imports System.Drawing.Drawing2D
Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_QuickTip.Click
        Dim quicktip As New Frm_TCAAT_TipOftheDay()

        quicktip.ShowDialog()

    End Sub
    ''' <summary>
    ''' Checking the box sets both trendline status flags to the string "True" and opens the
    ''' trendline options dialog modally; unchecking does nothing, and any error from the dialog is
    ''' swallowed.
    ''' </summary>
    Private Sub Chk_Trendlines_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Trendlines_Vch.CheckedChanged
        If Chk_Trendlines_Vch.Checked Then
            Try
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"
                Try
                    Dim au As New Frm_Trendline()
                    au.ShowDialog()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        End If
    End Sub
    Sub DB_TrendLines()
        ' Alerts and screen updating are switched off for the run and switched back on at the end,
        ' after Close.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' DB_Trendline5 is the primary column and DB_Trendline7 the value column; both are used as
        ' header names in the queries below, so an empty one ends the run here.
        If DB_Trendline5 = "" Then
            MessageBox.Show("Please select Primary Column.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If DB_Trendline7 = "" Then
            MessageBox.Show("Please select Column to Transpose.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Try
            ' A failure inside Combine_Columns is rethrown after it clears its new column, so it
            ' arrives here and ends the run with the error text.
            If DB_Trendline1 = "CombineDebitAndCredit" Then
                Combine_Columns()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End Try
        ' Only when msoffice holds this exact string is the value column cleaned: row 1 is
        ' searched, ignoring case, for a cell whose whole formula text equals DB_Trendline7, and
        ' that cell's address is passed through REMOVEALPHA before use as a column reference.
        If msoffice = "Excel.Application.14" Then
            Dim inp As String = ""
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows(1 & ":" & 1).Select()

                Globals.ThisAddIn.Application.Selection.Find(What:=DB_Trendline7, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                inp = Globals.ThisAddIn.Application.Selection.Address
                inp = REMOVEALPHA(inp)
                Globals.ThisAddIn.Application.ActiveSheet.Columns((inp & ":" & inp & "")).Select()

                ' Replacing an empty whole-cell match with "0" turns blank cells in that column
                ' into zeros; if the header is not found, Find returns Nothing, the Select throws,
                ' and the Catch skips the cleanup.
                Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try
        End If

        ' Placement flags are set only for chart output: Worksheet mode reads the new-sheet and
        ' below-data choices, DisplayForm mode clears both, and any other value leaves all three
        ' flags as they were.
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
            ' A non-empty group-by list sends the run through PerformGroupBy, which does its own
            ' reading and trendline drawing.
            If DB_Trendline9.Count <> 0 Then
                PerformGroupBy()
                EndPrb()
            Else
                processThread.Show("Adding Trendline...Please wait.")
                Try
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    tabname = Globals.ThisAddIn.Application.ActiveSheet.Name

                    Dim cnn As New OleDbConnection()
                    Dim ds As New System.Data.DataTable
                    ' The ACE provider reads the workbook file at FullName, so it sees the saved
                    ' contents; HDR=YES makes row 1 the column names, which is why the bracketed
                    ' header names in the query match, and the "$" suffix addresses the whole
                    ' sheet.
                    cnn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" + s + ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    cnn.Open()
                    Dim sql As String = "Select [" + DB_Trendline5 + "],[" + DB_Trendline7 + "] from [" & tabname & "$]"
                    Dim dad As New OleDbDataAdapter(sql, cnn)
                    Try
                        dad.Fill(ds)
                    Finally
                        ' Closing in Finally releases the connection even if Fill fails; the Fill
                        ' error then reaches the outer Catch and is shown.
                        cnn.Close()
                    End Try
                    Try
                        ' Only DisplayForm mode uses the table just read; the worksheet path calls
                        ' AddTrendLine with no arguments, and a failure in either is swallowed so
                        ' the extra options still run.
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(ds)
                        Else
                            AddTrendLine()
                        End If
                    Catch ex As Exception

                    End Try

                    ' Both branches call AdditionalOptions, so it runs whatever the output type.
                    If DB_Trendline15 = "Chart" Then
                        AdditionalOptions()
                    Else
                        AdditionalOptions()
                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                EndPrb()
            End If
            EndPrb()
        Catch ex As Exception
        End Try
        ' Close ends the options form before Excel's alert and screen settings are restored.
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
    ''' <summary>
    ''' Adds a column holding one signed amount per row from the chosen debit and credit columns,
    ''' with DB_Trendline4 deciding which side is the minus side.
    ''' </summary>
    Private Sub Combine_Columns()
        ' Identical debit and credit names end the combine with a message before any cell is
        ' written.
        If DB_Trendline2 = DB_Trendline3 Then
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
            MessageBox.Show("Both the Selected Debit and Credit column is Same", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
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

            ' row and column are read from the used range before the header is added, so the
            ' header search covers only the original columns and the amount loop runs over every
            ' row from 2 on.
            row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
            column = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
            Try

                ' The new header name comes from CheckListOfFieldName with the base "DR_CR" and is
                ' written one column past the used range.
                FldName = CheckListOfFieldName("DR_CR")
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).value = FldName

                ' Re-read after the header is written so the count includes the new column, which
                ' is where each row's amount goes.
                totalCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count

                debitCol = DB_Trendline2
                creditCol = DB_Trendline3
                For i As Integer = 1 To column
                    ' The header match ignores case and the first match wins. If no header
                    ' matches, d_n keeps its earlier value. An empty header cell reads as "".
                    If LCase(Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value)) = LCase(debitCol) Then
                        d_n = i
                        Exit For
                    End If
                Next
                For x As Integer = 1 To column
                    If LCase(Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.cells(1, x).value)) = LCase(creditCol) Then
                        c_n = x
                        Exit For
                    End If
                Next

                For l As Int64 = 2 To row
                    ' Cells here are on the active sheet. Amounts are read as Double, keeping
                    ' decimal parts, and an empty cell gives 0. Non-numeric text throws outside
                    ' the inner Try, so the outer Catch clears the new column and passes the error on.
                    Dim qt As Double = Globals.ThisAddIn.Application.Cells(l, d_n).value
                    Dim qt1 As Double = Globals.ThisAddIn.Application.Cells(l, c_n).value

                    Try
                        ' Debit mode: debit 0 with credit 750 gives 750, and debit 400 with credit
                        ' 0 gives -400, since that branch negates the absolute value.
                        If DB_Trendline4 = "Debit" Then
                            If qt <> 0 And qt1 <> 0 Then

                                ' Both sides are nonzero, so the net is credit minus debit: 500
                                ' and 200 give -300.
                                Globals.ThisAddIn.Application.Cells(l, totalCol).value = qt1 - qt

                            ElseIf qt = 0 Then

                                Globals.ThisAddIn.Application.Cells(l, totalCol).value = qt1

                            Else

                                Globals.ThisAddIn.Application.Cells(l, totalCol).value = -Math.Abs(qt)

                            End If

                        ElseIf DB_Trendline4 = "Credit" Then
                            ' Credit mode mirrors it: debit 900 with credit 0 gives 900, and debit
                            ' 0 with credit 250 gives -250.
                            If qt1 <> 0 And qt <> 0 Then

                                ' Here credit is the minus side, so credit 200 and debit 500 give 300.
                                Globals.ThisAddIn.Application.Cells(l, totalCol).value = qt - qt1


                            ElseIf qt1 = 0 Then

                                Globals.ThisAddIn.Application.Cells(l, totalCol).value = qt

                            Else

                                Globals.ThisAddIn.Application.Cells(l, totalCol).value = -Math.Abs(qt1)

                            End If
                        End If


                    Catch ex As Exception

                    End Try
                Next
                ' The workbook is saved so the new column is in the file the OLE DB read uses,
                ' then the options form is closed.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Close()
            Catch ex As Exception
                ' On failure the partly filled column is cleared and the error rethrown to
                ' DB_TrendLines, which shows its message.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(column + 1).ClearContents()
                Throw
            End Try
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Runs the grouped path: sets up the shared query fields and refuses a group-by on the primary
    ''' column. It then either records the step in a template or builds, filters, exports and plots
    ''' the grouped result.
    ''' </summary>
    Protected Sub PerformGroupBy()
        Try
            ' Shared query state is cleared first so values from an earlier run do not carry into
            ' this one.
            EmptyGlobalVariables()
            gReActualcond = Nothing
            gReGroupBy = Nothing
            gReGroupByQry = Nothing

            gReFirstFld = "[" & DB_Trendline5 & "]"
            gReSecFld = "[" & DB_Trendline7 & "]"
            'Check if Column name is not equal to selected first field/
            Dim iPos As Integer
            ' Grouping by the primary column is refused with a message, the cursor restored and
            ' the form's DialogResult reset to None.
            For iPos = 0 To DB_Trendline9.Count - 1
                If DB_Trendline5 = DB_Trendline9(iPos) Then
                    MessageBox.Show("Cannot Group By Field " & gReFirstFld & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
                    DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            Next

            Try
                ' The display field list is rebuilt from DB_Trendline19 as strings; an error here
                ' is ignored and can leave the list partly filled.
                gRESelFld_ToDis = New ArrayList
                For k As Integer = 0 To DB_Trendline19.Count - 1
                    gRESelFld_ToDis.Add(DB_Trendline19(k).ToString())
                Next
            Catch ex As Exception

            End Try


            If gReGroupBy <> Nothing Then
                gREQryStr = "Select " & gReFirstFld & "," & gReGroupByQry & " from [" & tabname & "] " & gReActualcond & " group by " & gReGroupBy & gReFirstFld & " "
            End If
            GFName = "TrendLine"
            ' With eCTemp "Yes" the step is only logged to the template under the name TrendLine,
            ' and no data is read.
            If eCTemp = "Yes" Then
                temp_GFunName = "TrendLine"
                AddTo_TemplateLog(1)
            Else
                Dim frmnavResults As New FrmNavigate()
                With frmnavResults

                    ' When FrmResultsEarlyBinding returns True, the first table of cDs is taken as
                    ' the grouped result; zero rows, or a False return with WINCER_Err_Msg shown,
                    ' end the run.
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
                    ' The result is copied out and cDs replaced with an empty DataSet so the
                    ' filtered table can become its only table.
                    Dim trendll As System.Data.DataTable = cDs.Tables(0).Copy()
                    cDs = New DataSet()
                    Dim groupCntr_FldName As String = Nothing
                    Try
                        ' The count column is named from the first group-by field, so
                        ' "[Vendor],[Month]" gives "cnt_Vendor"; if gReGroupBy is Nothing, Split
                        ' throws, the name stays Nothing and the filter below fails.
                        Dim gc() As String = gReGroupBy.Split(New Char() {","c})
                        groupCntr_FldName = "cnt_" + gc(0).Replace("[", "").Replace("]", "")
                    Catch ex As Exception
                    End Try

                    processThread.Show("Extracting data...Please wait.")
                    Dim occuranceVal As Integer = DB_Trendline11
                    Dim dtNew As System.Data.DataTable
                    Try
                        ' Occurence mode keeps groups whose count is strictly greater than
                        ' DB_Trendline11, so 3 keeps counts of 4 and up; CopyToDataTable throws
                        ' when no row passes, landing in the Catch with the condition message.
                        If DB_Trendline10 = "Occurence" Then
                            dtNew = trendll.Select("[" + groupCntr_FldName + "]  > " & occuranceVal & "").CopyToDataTable()
                        Else
                            dtNew = trendll
                        End If

                    Catch ex As Exception
                        MessageBox.Show("Please select a valid condition for trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try

                    cDs.Tables.Add(dtNew)
                    ' The audit log gets the filtered row count before extraction.
                    AddToAuditLog(cDs.Tables(0).Rows.Count)

                    frmnavResults.DataGridView1.DoubleBuffered(True)
                    frmnavResults.DataGridView1.DataSource = cDs.Tables(0)
                    ' The grid is bound so Extract_Result_from_CDs can build the result from it;
                    ' that copy becomes cDs, and the grid is unbound before ExportToExcel.
                    Dim resultDt_c As DataSet = Extract_Result_from_CDs(frmnavResults.DataGridView1)
                    cDs = New DataSet()
                    cDs = resultDt_c.Copy()

                    frmnavResults.DataGridView1.DataSource = Nothing
                    .ExportToExcel()
                    EndPrb()
                    Try
                        ' TL_ExtractValue "Empty" ends the run after export with a message instead
                        ' of drawing a trendline.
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
                        ' As in the ungrouped path, DisplayForm mode passes the extracted table,
                        ' and trendline errors are swallowed so AdditionalOptions still runs.
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(GlobalVariable1.cDs.Tables(0))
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
