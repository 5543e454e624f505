' Builds a grouped trendline from the selected table: it checks the group field, loads grouped
' results, optionally keeps only groups whose count exceeds a threshold, exports them to Excel and
' then draws the trendline. The shared globals (cDs, gRe*, DB_Trendline*) carry data between
' steps, and cDs is replaced at each stage. In template mode only a log entry is written.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Text.RegularExpressions
Imports WINCER_Tab
Imports WINCER_PF
Imports T_CAAT.ExtensionMethods
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Groups on the chosen field, optionally keeps groups above a count threshold, exports them
    ''' and adds a trendline. In template mode the run is only logged. Exceptions in the inner
    ''' steps are swallowed; any other failure is reported.
    ''' </summary>
    Protected Sub PerformGroupBy()
        Try
            EmptyGlobalVariables()
            gReActualcond = Nothing
            gReGroupBy = Nothing
            gReGroupByQry = Nothing
            ' The first and second fields are wrapped in square brackets so names with spaces work
            ' in the query text and in DataTable.Select filters.
            gReFirstFld = "[" + DB_Trendline5 + "]"
            gReSecFld = "[" + DB_Trendline7 + "]"
            ' A group field that appears in DB_Trendline9 is refused. DialogResult is set to None
            ' so the form stays open for another choice.
            For i As Integer = 0 To DB_Trendline9.Count - 1
                If DB_Trendline5 = DB_Trendline9(i) Then
                    MessageBox.Show("Cannot Group By Field " + gReFirstFld + "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                    Me.DialogResult = DialogResult.None
                    Exit Sub
                End If
            Next
            ' Any failure while copying the display fields is ignored, and the run goes on with
            ' whatever was added.
            Try
                gRESelFld_ToDis = New ArrayList
                For i As Integer = 0 To DB_Trendline19.Count - 1
                    gRESelFld_ToDis.Add(DB_Trendline19(i).ToString)
                Next
            Catch ex As Exception
            End Try
            If Not gReGroupBy = Nothing Then
                gREQryStr = "Select " + gReFirstFld + "," + gReGroupByQry + " from [" + tabname + "] " + gReActualcond + " group by " + gReGroupBy + gReFirstFld + " "
            End If
            GFName = "TrendLine"
            If eCTemp = "Yes" Then
                temp_GFunName = "TrendLine"
                AddTo_TemplateLog(1)
            Else
                Dim frmRes As New FrmNavigate
                Dim frmObj As FrmNavigate = frmRes
                ' A False result means loading failed, and WINCER_Err_Msg holds the text shown. A
                ' True result with zero rows ends the run before anything is exported.
                If (FrmResultsEarlyBinding()) Then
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

                Dim temp_Trendline1 As DataTable = cDs.Tables(0).Copy()
                cDs = New DataSet
                Dim orderby_toselect As String = Nothing
                Try
                    ' The count column name is built from the first group field. For example,
                    ' "[Amount],[Date]" gives "cnt_Amount". If gReGroupBy is Nothing, Split throws
                    ' and orderby_toselect stays Nothing.
                    Dim abc7 As String() = gReGroupBy.Split(CChar(","))
                    orderby_toselect = "cnt_" & (abc7(0)).Replace("[", "").Replace("]", "")
                Catch ex As Exception
                End Try
                processThread.Show("Extracting data...Please wait.")
                Dim valueFrom As Integer = DB_Trendline11
                Dim temp_Trendline2 As DataTable
                Try
                    ' In "Occurence" mode only rows whose count is strictly greater than
                    ' DB_Trendline11 are kept. With a threshold of 3, counts of 4 and up survive.
                    If DB_Trendline10 = "Occurence" Then
                        temp_Trendline2 = temp_Trendline1.Select("[" + orderby_toselect + "]  > " + CStr(valueFrom) + "").CopyToDataTable
                    Else
                        temp_Trendline2 = temp_Trendline1
                    End If
                Catch ex As Exception
                    EndPrb()
                    MessageBox.Show("Please select a valid condition for trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                cDs.Tables.Add(temp_Trendline2)
                AddToAuditLog(cDs.Tables(0).Rows.Count)
                frmRes.DataGridView1.DoubleBuffered(True)
                frmRes.DataGridView1.DataSource = cDs.Tables(0)
                ' The grid is bound only so Extract_Result_from_CDs can read it. It is unbound
                ' afterwards, and cDs takes a copy of the extracted result.
                Dim tmpds As DataSet = Extract_Result_from_CDs(frmRes.DataGridView1)
                cDs = New DataSet
                cDs = tmpds.Copy()
                frmRes.DataGridView1.DataSource = Nothing

                ' frmObj and frmRes are the same instance, so the export uses the grid filled
                ' above.
                frmObj.ExportToExcel()
                EndPrb()

                Try
                    ' An extract value of "Empty" stops the run after export, before any trendline
                    ' is drawn.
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
                    ' "DisplayForm" draws the trendline from the filtered table in cDs. Any other
                    ' value uses AddTrendLine. Errors in either path are ignored.
                    If DB_Trendline20 = "DisplayForm" Then
                        addTrendlineNewlogic(cDs.Tables(0))
                    Else
                        AddTrendLine()
                    End If
                Catch ex As Exception
                End Try
                AdditionalOptions()
                EndPrb()
                frmObj = Nothing
            End If
        Catch ex As Exception
            EndPrb()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


End Class
