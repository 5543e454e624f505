' Runs a trendline analysis on the active Excel sheet, using settings held in shared DB_Trendline*
' variables, and also handles the source-type and trendline controls on the form. DB_TrendLines
' checks those settings and, in combine mode, has Combine_Columns add a DR_CR column and save the
' workbook. Under Excel 14 it fills blanks in the transpose column with 0 and sets the chart
' placement flags. It then either hands off to PerformGroupBy or reads two columns through OleDb,
' and both paths end in addTrendlineNewlogic or AddTrendLine followed by AdditionalOptions.
' Results move between the steps through globals such as cDs, and the form closes when the run
' ends.
Imports WINCER_PF
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports System
Imports System.Drawing
Imports System.Data
Imports System.Collections
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel
Imports T_CAAT.ExtensionMethods
Imports WINCER_GRD

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Combine_Columns sets this to the active sheet's used-range column count, which is the last
    ''' original column before the DR_CR header is added.
    ''' </summary>
    Private column As Integer
    Private MinusCol As Integer
    Private OtherCol As Integer
    ''' <summary>
    ''' Used-range row count; Combine_Columns processes rows 2 to this value, because row 1 holds
    ''' the headers.
    ''' </summary>
    Private row As Long
    ''' <summary>
    ''' Column numbers of the debit and credit headers. If a header is not found, the field keeps
    ''' its earlier value, which is 0 on first use.
    ''' </summary>
    Private d_n As Integer
    Private c_n As Integer

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

#Region " Source Type "

    ''' <summary>
    ''' CheckedChanged also fires for the radio button being cleared, so the group is hidden only
    ''' when this button becomes checked.
    ''' </summary>
    Private Sub Rb_TallyGateway_Vch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_TallyGateway_Vch.CheckedChanged
        If Me.Rb_TallyGateway_Vch.Checked = True Then Me.Grp_Custom_Vch.Visible = False
    End Sub

    Private Sub Rb_Custom_Vch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Custom_Vch.CheckedChanged

        ' The active financial year's start and end are fetched before the custom voucher group is
        ' shown.
        If Me.Rb_Custom_Vch.Checked = True Then
            Call GettingActiveFinYearStart()
            Call GettingActiveFinYearEnd()
            Me.Grp_Custom_Vch.Visible = True
        End If
    End Sub

#End Region


#Region " Trendlines "
#Region " Trendlines Checkbox "
    Private Sub Chk_Trendlines_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Trendlines_Vch.CheckedChanged
        ' Clearing the box does nothing here, so both status strings stay "True" once set.
        If Chk_Trendlines_Vch.Checked = True Then
            Try
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"
                Try
                    ' The settings dialog is modal, so the handler waits until it closes; any
                    ' error it raises is swallowed.
                    Dim frm = New Frm_Trendline
                    frm.ShowDialog()
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try

        End If


    End Sub
#End Region
    ''' <summary>
    ''' Runs a trendline over the primary column and the transpose column, reading both by their
    ''' header names in row 1 of the active sheet.
    ''' </summary>
    Public Sub DB_TrendLines()

        ' Alerts and redraw stay off for the run and are turned back on after the form closes at
        ' the end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Both column names are required, and the method stops with a message before doing any
        ' work if either is empty.
        If DB_Trendline5 = "" Then
            MessageBox.Show("Please select Primary Column.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If DB_Trendline7 = "" Then
            MessageBox.Show("Please select Column to Transpose.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try
            ' In combine mode a DR_CR column is added first. Identical debit and credit names only
            ' produce a message in Combine_Columns, and the run stops here.
            If DB_Trendline1 = "CombineDebitAndCredit" Then
                Call Combine_Columns()
                If DB_Trendline2 = DB_Trendline3 Then Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' Only for Excel.Application.14: finds the header cell in row 1 that matches the transpose
        ' column as a whole, case-insensitive value. Its column's empty cells are then replaced
        ' with 0, so the data read later holds 0 instead of blanks.
        If msoffice = "Excel.Application.14" Then

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()


                Globals.ThisAddIn.Application.Selection.Find(What:=DB_Trendline7 & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:= _
             Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:= _
             Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()



                Dim oRng As String = Nothing
                oRng = Globals.ThisAddIn.Application.Selection.Address

                ' REMOVEALPHA's result is used as both ends of the column range selected next.
                oRng = REMOVEALPHA(oRng)

                Globals.ThisAddIn.Application.ActiveSheet.Columns(oRng & ":" & oRng & "").Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

            Catch ex As Exception
            End Try
        End If

        ' Example: Chart, Worksheet and NewSheet with any other position give newsheet True and
        ' below False. DisplayForm forces both to False. Other DB_Trendline15 or DB_Trendline20
        ' values leave all three flags as they were.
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

            ' A non-empty group-by list sends the run through PerformGroupBy; otherwise both
            ' columns are read straight from the sheet.
            If DB_Trendline9.Count <> 0 Then
                PerformGroupBy()
                EndPrb()
            Else
                Call processThread.Show("Adding Trendline...Please wait.")
                Try
                    ' The ACE provider reads the workbook file at FullName, so only saved content
                    ' is queried. HDR=YES makes row 1 the field names, and the sheet is addressed
                    ' as the table "[name$]".
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    tabname = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim connecteCAAT As New OleDbConnection
                    Dim ds As New DataTable
                    connecteCAAT = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    connecteCAAT.Open()
                    Try
                        Dim str1 As String = ("Select [" & DB_Trendline5 & "],[" & DB_Trendline7 & "] from [" & tabname & "$]")
                        Dim da1 As New OleDbDataAdapter(str1, connecteCAAT)
                        da1.Fill(ds)
                    Finally
                        connecteCAAT.Close()
                    End Try
                    Try
                        ' Only the DisplayForm path receives the queried table; AddTrendLine takes
                        ' no arguments.
                        If DB_Trendline20 = "DisplayForm" Then
                            Call addTrendlineNewlogic(ds)
                        Else
                            Call AddTrendLine()
                        End If
                    Catch ex As Exception

                    End Try

                    ' Both branches call AdditionalOptions, so the chart setting does not change
                    ' this step.
                    If DB_Trendline15 = "Chart" Then
                        Call AdditionalOptions()
                    Else
                        Call AdditionalOptions()
                    End If
                Catch ex As Exception
                    EndPrb()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                ' EndPrb may run more than once on this path, including after an error message.
                EndPrb()
            End If
            EndPrb()
        Catch ex As Exception
        End Try
        ' Every error above is caught, so the form closes on both success and failure before
        ' alerts and redraw are restored.
        Me.Close()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
    ''' <summary>
    ''' Adds a DR_CR column after the last used column. Each data row gets one signed value built
    ''' from the debit and credit columns, and the workbook is then saved.
    ''' </summary>
    Private Sub Combine_Columns()
        ' Matching debit and credit names write nothing. Only the progress display, screen
        ' updating and cursor are reset before the message.
        If DB_Trendline2 = DB_Trendline3 Then
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
            MessageBox.Show("Both the Selected Debit and Credit column is Same", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
            ' Both counts are taken before the new header is written, so the header searches cover
            ' only the original columns.
            row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
            column = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count

            Try
                ' totalCol is recounted after the header is written, so it equals the new column
                ' when the used range starts at column A.
                FldName = CheckListOfFieldName("DR_CR")
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).value = FldName
                totalCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
                debitCol = DB_Trendline2
                creditCol = DB_Trendline3

                ' The header match ignores case and takes the first column that matches. An
                ' empty header cell reads as an empty string.
                For i = 1 To column
                    If LCase(Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value)) = LCase(debitCol) Then
                        d_n = i
                        Exit For
                    End If
                Next
                For i = 1 To column
                    If LCase(Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value)) = LCase(creditCol) Then
                        c_n = i
                        Exit For
                    End If
                Next
                For i = 2 To row
                    ' Cell values are read as Double, so an empty cell reads as 0 and decimals
                    ' are kept.
                    Dim debitValue As Double = Globals.ThisAddIn.Application.Cells(i, d_n).value
                    ' A cell that cannot convert to Double throws outside the per-row Try. The
                    ' outer Catch then ends the whole loop and skips the save.
                    Dim creditValue As Double = Globals.ThisAddIn.Application.Cells(i, c_n).value
                    Try
                        ' In Debit mode, debit 150 and credit 40 give -110. Credit alone (0 and 40)
                        ' gives 40, and debit alone (150 and 0) gives -150, written as the text
                        ' "-150".
                        If DB_Trendline4 = "Debit" Then
                            If debitValue <> 0 And creditValue <> 0 Then
                                Dim total As Double = creditValue - debitValue
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = total
                            Else
                                If debitValue = 0 Then
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = creditValue
                                Else
                                    If debitValue < 0 Then
                                        Globals.ThisAddIn.Application.Cells(i, totalCol).value = debitValue
                                    Else
                                        Globals.ThisAddIn.Application.Cells(i, totalCol).value = "-" & CStr(debitValue)
                                    End If
                                End If
                            End If
                        ElseIf DB_Trendline4 = "Credit" Then
                            ' Credit mode mirrors Debit mode. Debit 150 and credit 40 give 110,
                            ' debit alone (150) gives 150, and credit alone (40) gives the text
                            ' "-40".
                            If creditValue <> 0 And debitValue <> 0 Then
                                Dim total As Double = debitValue - creditValue
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = total
                            Else
                                If creditValue = 0 Then
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = debitValue
                                Else
                                    If creditValue < 0 Then
                                        Globals.ThisAddIn.Application.Cells(i, totalCol).value = creditValue
                                    Else
                                        Globals.ThisAddIn.Application.Cells(i, totalCol).value = "-" & CStr(creditValue)
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
                ' Saving writes the new column to disk, where the OleDb query in DB_TrendLines can
                ' read it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Me.Close()
            Catch ex As Exception
            End Try
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds the grouped result for the trendline. It fetches and filters the grouped rows,
    ''' exports them to Excel and then draws the chart, unless a template is being recorded.
    ''' </summary>
    Protected Sub PerformGroupBy()
        Try
            EmptyGlobalVariables()
            gReActualcond = Nothing
            gReGroupBy = Nothing
            gReGroupByQry = Nothing
            gReFirstFld = "[" & DB_Trendline5 & "]"
            gReSecFld = "[" & DB_Trendline7 & "]"

            ' The primary column cannot also be a group-by field. If it is, the method shows a
            ' message and returns without producing output.
            For i As Integer = 0 To (DB_Trendline9.Count - 1)
                If DB_Trendline5 = DB_Trendline9(i) Then
                    MessageBox.Show("Cannot Group By Field " & "" & gReFirstFld & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
                    Me.DialogResult = DialogResult.None
                    Exit Sub
                End If
            Next


            Try
                ' The fields chosen for display are copied as strings into the shared list used by
                ' the result step.
                gRESelFld_ToDis = New ArrayList
                For i As Integer = 0 To (DB_Trendline19.Count - 1)
                    gRESelFld_ToDis.Add(DB_Trendline19(i).ToString)
                Next
            Catch ex As Exception
            End Try

            If gReGroupBy <> Nothing Then gREQryStr = "Select " & gReFirstFld & "," & gReGroupByQry & " from [" & tabname & "] " & gReActualcond & " group by " & gReGroupBy & "" & gReFirstFld & " "

            GFName = "TrendLine"
            ' When eCTemp is "Yes", the step is only recorded in the template log and no data is
            ' fetched.
            If eCTemp = "Yes" Then
                temp_GFunName = "TrendLine"
                AddTo_TemplateLog(1)
            Else
                Dim NVFrm As New FrmNavigate
                Dim gv As FrmNavigate = NVFrm
                ' FrmResultsEarlyBinding fills cDs. A False result shows WINCER_Err_Msg, and zero
                ' rows show a message; both stop the method.
                If FrmResultsEarlyBinding() = True Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndPrb()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Else
                    MessageBox.Show(WINCER_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndPrb() : Exit Sub
                End If
                ' A DataTable can belong to only one DataSet, so the copy detaches it before cDs
                ' is replaced and the table is added back.
                Dim CopiedDt As DataTable = cDs.Tables(0).Copy()
                cDs = New DataSet()
                Dim numberColName As String = Nothing
                Try
                    Dim fldname() As String = gReGroupBy.Split(",")
                    ' Example: a group-by of "[Party],[Month]" gives "cnt_Party". If gReGroupBy is
                    ' Nothing, Split throws and the name stays Nothing.
                    numberColName = "cnt_" & fldname(0).Replace("[", "").Replace("]", "")
                Catch ex As Exception
                End Try
                Call processThread.Show("Extracting data...Please wait.")
                Dim nnum As Integer = DB_Trendline11
                Dim dt As DataTable
                Try
                    If DB_Trendline10 = "Occurence" Then
                        ' Keeps only rows whose count is strictly greater than nnum; with nnum 3,
                        ' a row needs a count of 4 or more. CopyToDataTable throws when no row
                        ' matches, and so does a missing count column; both lead to the message
                        ' below.
                        dt = CopiedDt.Select("[" & numberColName & "]  > " & nnum & "").CopyToDataTable()
                    Else
                        dt = CopiedDt
                    End If
                Catch ex As Exception
                    MessageBox.Show("Please select a valid condition for trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                cDs.Tables.Add(dt)
                AddToAuditLog(cDs.Tables(0).Rows.Count)
                NVFrm.DataGridView1.DoubleBuffered(True)
                NVFrm.DataGridView1.DataSource = cDs.Tables(0)
                ' The result is taken from the bound grid, and cDs is replaced with a copy of it.
                ' The grid is then unbound and the data exported to Excel.
                Dim vResultDs As DataSet = Extract_Result_from_CDs(NVFrm.DataGridView1)
                cDs = New DataSet()
                cDs = vResultDs.Copy()
                NVFrm.DataGridView1.DataSource = Nothing
                gv.ExportToExcel()
                EndPrb()

                Try
                    ' An "Empty" extract stops the run before any trendline is drawn.
                    If TL_ExtractValue = "Empty" Then
                        MessageBox.Show("No records available to generate trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try

                Call processThread.Show("Adding trendline...Please wait.")

                Try
                    ' Uses the same dispatch as the direct path in DB_TrendLines, but passes the
                    ' grouped table instead of the two queried columns.
                    If DB_Trendline20 = "DisplayForm" Then
                        Call addTrendlineNewlogic(cDs.Tables(0))
                    Else
                        Call AddTrendLine()
                    End If
                Catch ex As Exception
                End Try

                AdditionalOptions()
                EndPrb()

                gv = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
