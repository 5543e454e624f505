' Handlers on this part of the form keep each trendline option and its columnar and worksheet
' partners mutually exclusive, disabling the partners while the trendline option is ticked.
' Ticking a trendline box sets shared trendline flags and GFName, then opens Frm_Trendline
' modally. DB_TrendLines reads the DB_Trendline settings, checks two required columns, optionally
' zero-fills blanks in the transpose column and sets chart placement flags. It then either runs
' PerformGroupBy or reads both columns from the active sheet through OLE DB and adds a trendline.
' Excel alerts and screen updating are off during this work and restored after the form closes.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft
Imports System.Data.OleDb
Imports PRISAREX_PF

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unchecking re-ticks Chk_Columnar1, not just shows it, but only re-enables Chk_Bank_TL and
    ''' leaves it unchecked.
    ''' </summary>
    Private Sub Chk_SeperateWorkSheet_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SeperateWorkSheet.CheckedChanged
        If Chk_SeperateWorkSheet.Checked = True Then
            Chk_Columnar1.Checked = False
            Chk_Columnar1.Visible = False
            Chk_Bank_TL.Checked = False
            Chk_Bank_TL.Enabled = False
        ElseIf Chk_SeperateWorkSheet.Checked = False Then
            Chk_Columnar1.Checked = True
            Chk_Columnar1.Visible = True
            Chk_Bank_TL.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' With AutoCheck, Checked is already toggled when Click fires, so this branch sees the new
    ''' state.
    ''' </summary>
    Private Sub Chk_CashAndBank_TL_Click(sender As Object, e As EventArgs) Handles Chk_CashAndBank_TL.Click
        If Chk_CashAndBank_TL.Checked = True Then
            Chk_Columnar.Checked = False
            Chk_Columnar.Enabled = False
            Chk_Details_Summary.Checked = False
            Chk_Details_Summary.Enabled = False
            Try
                ' The flags and GFName are assigned before the dialog is created, so they hold
                ' these values for as long as Frm_Trendline is open.
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"
                GFName = "CashBank_Transactions"
                Try
                    Dim t As New Frm_Trendline
                    ' ShowDialog blocks until the trendline form closes. Any exception is
                    ' swallowed, so a failure still leaves the box ticked and its partners
                    ' disabled.
                    t.ShowDialog()
                Catch ex As Exception
                End Try
            Catch ex As Exception

            End Try
        Else
            ' Unticking only re-enables the partners; they stay unchecked until the user ticks
            ' them again.
            Chk_Columnar.Enabled = True
            Chk_Details_Summary.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the trendline handler, so at most one of the pair can be ticked at a time.
    ''' </summary>
    Private Sub Chk_Columnar_Click(sender As Object, e As EventArgs) Handles Chk_Columnar.Click
        If Chk_Columnar.Checked = True Then
            Chk_CashAndBank_TL.Checked = False
            Chk_CashAndBank_TL.Enabled = False
        Else
            Chk_CashAndBank_TL.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' This is the same pattern as the cash-and-bank group, applied to the bank trendline,
    ''' Chk_Columnar1 and Chk_SeperateWorkSheet.
    ''' </summary>
    Private Sub Chk_Bank_TL_Click(sender As Object, e As EventArgs) Handles Chk_Bank_TL.Click
        If Chk_Bank_TL.Checked = True Then
            Chk_Columnar1.Checked = False
            Chk_Columnar1.Enabled = False
            Chk_SeperateWorkSheet.Checked = False
            Chk_SeperateWorkSheet.Enabled = False
            Try
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"
                GFName = "CashBank_Transactions"
                Try
                    Dim t As New Frm_Trendline
                    t.ShowDialog()
                Catch ex As Exception
                End Try
            Catch ex As Exception

            End Try
        Else
            Chk_Columnar1.Enabled = True
            Chk_SeperateWorkSheet.Enabled = True
        End If
    End Sub

    Private Sub Chk_Columnar1_Click(sender As Object, e As EventArgs) Handles Chk_Columnar1.Click
        If Chk_Columnar1.Checked = True Then
            Chk_Bank_TL.Checked = False
            Chk_Bank_TL.Enabled = False
        Else
            Chk_Bank_TL.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Chk_SeparateWorksheet here is a different control from Chk_SeperateWorkSheet used in the
    ''' bank group.
    ''' </summary>
    Private Sub Chk_Cash_TL_Click(sender As Object, e As EventArgs) Handles Chk_Cash_TL.Click
        If Chk_Cash_TL.Checked = True Then
            Chk_Columnar2.Checked = False
            Chk_Columnar2.Enabled = False
            Chk_SeparateWorksheet.Checked = False
            Chk_SeparateWorksheet.Enabled = False
            Try
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"
                GFName = "CashBank_Transactions"
                Try
                    Dim t As New Frm_Trendline
                    t.ShowDialog()
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
        Else
            Chk_Columnar2.Enabled = True
            Chk_SeparateWorksheet.Enabled = True
        End If
    End Sub

    Private Sub Chk_Columnar2_Click(sender As Object, e As EventArgs) Handles Chk_Columnar2.Click
        If Chk_Columnar2.Checked = True Then
            Chk_Cash_TL.Checked = False
            Chk_Cash_TL.Enabled = False
        Else
            Chk_Cash_TL.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' DB_Trendline5 (primary column) and DB_Trendline7 (transpose column) must both be non-empty.
    ''' The early exits happen before Excel settings are touched, so nothing needs restoring on
    ''' those paths.
    ''' </summary>
    Sub DB_TrendLines()
        If DB_Trendline5 = "" Then
            MessageBox.Show("Please select Primary Column.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        ElseIf DB_Trendline7 = "" Then
            MessageBox.Show("Please select Column to Transpose.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' A failure in Combine_Columns is ignored and processing continues with the sheet as
            ' it stands.
            If DB_Trendline1 = "CombineDebitAndCredit" Then
                Combine_Columns()
            End If
        Catch ex As Exception
        End Try
        ' A whole-cell match for DB_Trendline7 is searched for in row 1, and its address goes
        ' through REMOVEALPHA to pick that column. Empty cells in the column are then replaced
        ' with "0". If the header is missing, Find returns Nothing, the Select call throws and the
        ' whole step is skipped.
        If msoffice = "Excel.Application.14" Then
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:=DB_Trendline7 & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim fAddress As String = Nothing
                fAddress = Globals.ThisAddIn.Application.Selection.Address
                fAddress = REMOVEALPHA(fAddress)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(fAddress & ":" & fAddress & "").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try
        End If
        ' These flags are set only in chart mode; otherwise they keep earlier values. For example,
        ' Worksheet with NewSheet and any other position gives display form False, new sheet True
        ' and below False.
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
            ' A non-empty DB_Trendline9 selects the group-by path, and the OLE DB read is skipped.
            If DB_Trendline9.Count <> 0 Then
                PerformGroupBy()
                EndPrb()
            Else
                processThread.Show("Adding Trendline...Please wait.")
                Try
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    tabname = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim ScanConnection As New OleDbConnection
                    Dim dtScanContent As New DataTable
                    ' HDR=YES makes row 1 supply the column names used in the query below.
                    ScanConnection = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    Try
                        ScanConnection.Open()
                        ' A sheet named Data is queried as [Data$]. The column names are inserted in
                        ' square brackets.
                        Dim strsql = "Select [" & DB_Trendline5 & "],[" & DB_Trendline7 & "] from [" & tabname & "$]"
                        ' For example, primary "Date", transpose "Amount" and sheet "Data" give
                        ' Select [Date],[Amount] from [Data$].
                        Dim downloadRecords As New OleDbDataAdapter(strsql, ScanConnection)
                        downloadRecords.Fill(dtScanContent)
                    Finally
                        ' The connection is closed even when Open or Fill throws. The outer Catch
                        ' then skips the trendline step.
                        ScanConnection.Close()
                    End Try
                    Try
                        ' Only the display-form path receives the queried table; AddTrendLine is
                        ' called without it.
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(dtScanContent)
                        Else
                            AddTrendLine()
                        End If
                    Catch ex As Exception
                    End Try
                    ' Both branches call AdditionalOptions, so it runs whatever DB_Trendline15
                    ' holds, provided the steps above did not throw.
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
        ' The form closes before Excel alerts and screen updating are turned back on.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
