' Builds a summary of journal entries from a worksheet in the active workbook and writes it to a
' new, formatted sheet. The method queries the source sheet as a table, grouping by primary group
' and parent with a row count and rounded debit and credit totals. It sets the shared fields
' gREQryStr, GFName and s before calling FrmResultsEarlyBinding, then reads the result rows from
' cDs. A FrmNavigate instance exports them to a new sheet, which is then renamed, recorded in
' Org_SheetName, formatted, sorted, and given a frozen header row and an AutoFilter.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32


Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            Return Globals.ThisAddIn
        End Get
    End Property

    Private Sub Extract_OnlyJournal_Summary()
        Try
            ThisAddIn.Application.DisplayAlerts = False
            ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            ' The source sheet is selected so its name can be read from ActiveSheet. A missing
            ' sheet throws, and the outer Catch stops the progress bar and shows the error.
            ThisAddIn.Application.Sheets(If(Deleted_ShtName, "")).Select
            Dim CplSheetName As String = ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            ' isnull yields a true/false value rather than null, so the count includes every row
            ' of the group, even rows with no Parent. Appending $ to the sheet name lets the
            ' worksheet be queried as a table.
            gREQryStr = "Select [Parent],Count(isnull([Parent])) as CountOfParent,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[PrimaryGroup] FROM [" & CplSheetName & "$]  Group By [PrimaryGroup],[Parent] Order By [Parent] Asc"
            Dim SheetName As String
            SheetName = ""
            s = ThisAddIn.Application.ActiveWorkbook.FullName
            Dim w As New FrmNavigate()
            With w
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result stops the progress bar and ends the run before any output
                    ' sheet is made.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ThisAddIn.Application.DisplayAlerts = False
                    ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' Whichever sheet is active after the export is treated as the output sheet.
                    SheetName = ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
            Try
                ThisAddIn.Application.Sheets(SheetName).Select
                Try
                    ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Summary"
                Catch ex As Exception
                    ' Renaming fails when the name is already taken, so the current second is
                    ' appended; at 10:15:42 the sheet becomes JournalReg_Ext_Summary42.
                    ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Summary" & Now.Second
                End Try

                ' Org_SheetName identifies this sheet when its sort is set up further down.
                Org_SheetName = ThisAddIn.Application.ActiveSheet.Name
                ThisAddIn.Application.Columns("C:D").Select
                ThisAddIn.Application.Selection.Style = "Comma"
                ThisAddIn.Application.ActiveSheet.Range("B1").Select
                ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                ThisAddIn.Application.Range("A1").Select
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' End(xlToRight) stretches the range from A1 to the last filled cell before the first
            ' gap in row 1, so only the header cells are reformatted. Errors in this block are
            ' ignored.
            With ThisAddIn.Application.ActiveSheet.Range("A1", ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try
        ' Failures while sorting, freezing or filtering are swallowed, which leaves the sheet as
        ' it was exported.
        Try
            Dim LastRows As Integer
            ' The used-range row count serves as the last row, which matches the last data row as
            ' long as the used range starts at row 1.
            LastRows = ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            ThisAddIn.Application.ActiveWorkbook.Worksheets(If(Org_SheetName, "")).Sort.SortFields.Clear()
            ThisAddIn.Application.ActiveWorkbook.Worksheets(If(Org_SheetName, "")).Sort.SortFields.Add(Key:=ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            With ThisAddIn.Application.ActiveWorkbook.Worksheets(If(Org_SheetName, "")).Sort
                ' The range starts at row 2 and Header is xlNo, so the header row stays in place
                ' while the data rows are ordered by ascending column C values.
                .SetRange(ThisAddIn.Application.ActiveSheet.Range("A2:F" & LastRows))
                .Header = XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
            FreezeHeaderRow()
            ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub
End Class
