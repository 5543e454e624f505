' These form routines drive ledger reports in the Excel add-in. LedgerVoucherSummaryClassify
' groups the active sheet's rows by ledger pair, puts the query in gREQryStr and the workbook path
' in s, then has a FrmNavigate classify and export the result when FrmResultsEarlyBinding succeeds
' and rows exist. Col_LoadLedger fills the Chlb_Columnar checklist with ledger names read through
' Tally ODBC. LedgerVoucherExpense_Columnar runs ExtractTab_Code, adds a filter and moves the
' CorrLedgerName column to column C.
Imports System.Web
Imports Microsoft.Office.Interop.Excel
Imports WINCER_Tab
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    Private Sub LedgerVoucherSummaryClassify()
        Try


            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim ThisSheet As String
            ' The active sheet's name becomes the query's table as [Name$], so that sheet must
            ' hold the LedgerName, CorrLedgerName, Debit and Credit columns.
            ThisSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"

            Dim Qrystr As String

            ' Each result row is one LedgerName and CorrLedgerName pair; two Cash rows against
            ' Sales with debits 10 and 5.25 give SumOfDebit 15.25 and Count 2, since IsNull
            ' returns True or False and so every row is counted.
            Qrystr = "Select [LedgerName],Round(Sum([Debit]),2) As [SumOfDebit],Round(Sum([Credit]),2) As [SumOfCredit], [CorrLedgerName],Count(IsNull(CorrLedgerName)) As [Count] From [" & ThisSheet & "$] Group By [CorrLedgerName],[LedgerName] Order By [LedgerName] Asc"

            gREQryStr = Qrystr
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim NVForm As FrmNavigate = New FrmNavigate
            With NVForm

                If FrmResultsEarlyBinding() = True Then
                    ' An empty result ends the progress bar and leaves before anything is
                    ' classified or exported.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()

                    ' Records whichever sheet is active once ExportToExcel returns.
                    LedgerVchSummary = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If

            End With
        Catch ex As Exception
            ' Any failure in the steps above ends the progress bar and shows the message.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Sub Col_LoadLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Clearing first keeps a reload from listing names twice.
        Chlb_Columnar.Items.Clear()
        Try

            Dim TY_Connection1 As New OdbcConnection


            Dim TY_DataTable1 As New System.Data.DataTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the process's bitness.
                If IntPtr.Size = 4 Then
                    TY_Connection1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TY_Connection1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim TY_Query1 As String

            TY_Query1 = "Select $Name as [Name] From  LedgerUnderExpensesGroup"


            ' Open sits outside the inner Try, so a failed connection skips the fill and goes to
            ' the outer Catch, leaving the list empty.
            TY_Connection1.Open()
            Try
                Dim TY_Adapter1 As New OdbcDataAdapter(TY_Query1, TY_Connection1)
                TY_Adapter1.Fill(TY_DataTable1)
            Finally
                TY_Connection1.Close()
            End Try
            For Each ROW As DataRow In TY_DataTable1.Rows
                ' Null or empty names jump to label A, which only moves on to the next row.
                If IsDBNull(ROW(0)) OrElse ROW(0) = Nothing Then
                    GoTo A
                Else
                    ' Any name containing "Profit & Loss A/c" is left out of the list.
                    If ROW(0).ToString.Contains("Profit & Loss A/c") Then
                        GoTo A
                    End If
                    Chlb_Columnar.Items.Add(ROW(0))
                End If

A:
            Next

        Catch EX As Exception
        End Try
        EndProgressBar()
    End Sub

    Private Sub LedgerVoucherExpense_Columnar()

        ExtractTab_Code()

        Dim sAddress As String
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Filter errors are ignored so the column move still runs.
            Add_Filter()
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select


            ' Finds a cell in row 1 whose whole value is CorrLedgerName, ignoring case; if there
            ' is none, Find returns Nothing and Select throws into the Catch.
            Globals.ThisAddIn.Application.Selection.Find(What:="CorrLedgerName", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
        :=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:= _
        XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase _
        :=False, SearchFormat:=False).Select


            sAddress = Globals.ThisAddIn.Application.Selection.Address
            ' The result is used as both ends of the column range below.
            sAddress = REMOVEALPHA(sAddress)


            Globals.ThisAddIn.Application.ActiveSheet.Columns(sAddress & ":" & sAddress & "").Select

            Globals.ThisAddIn.Application.Selection.Cut


            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select

            ' Inserting the cut column at C moves CorrLedgerName there and shifts the columns from
            ' C onward one place right.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

        Catch ex As Exception
            ' Cancels the pending cut so the sheet is not left in cut mode.
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        End Try


        EndProgressBar()
    End Sub

End Class
