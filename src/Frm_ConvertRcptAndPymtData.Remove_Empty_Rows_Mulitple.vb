' Cleans the active Excel worksheet below the header row at StartRowNo, then saves the workbook.
' Remove_Empty_Rows_Mulitple first deletes rows whose chosen date cell is blank, a separator line
' or a "Total" line. It then deletes rows with no non-empty cells and hands over to
' RemovetranswithoutDebitCreditDate_Mulitple, which drops rows with a bad date or missing or
' non-numeric amounts. Columns are found by matching combo box selections against the header row,
' and every pass walks bottom-up.
#Region "Imports"


Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Vbe.Interop
Imports Microsoft.Office.Tools.Excel.Extensions
Imports Microsoft.VisualBasic.FileIO
Imports System.Management

#End Region

Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

#Region "Remove Empty Rows Mulitple"

    ''' <summary>
    ''' Screen updating stays off through all deletions and is turned back on at the end, whatever
    ''' the try blocks catch.
    ''' </summary>
    Private Sub Remove_Empty_Rows_Mulitple(ByVal StartRowNo As Integer)
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' This holds the used-range row count taken before any deletion, and it serves as the
        ' starting row of the empty-row pass below.
        Dim LastCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim FirstRow As Integer = StartRowNo
        Dim ColNo As Integer = 0

        Dim CellValue As String

        Try
            Dim lastRow As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
            Dim ValueNo As String = ""
            Dim i As Integer = 0
            Dim J As Integer = 0

            ' Exact match of the chosen date column in the header row gives its column number.
            ColNo = Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_SelectDate.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRowNo), 0)
            i = ColNo

            J = StartRowNo

            J += 1

            Dim TotalRows As Integer = 0
            TotalRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Try
                ' The loop walks from the bottom up so that deleting row K never shifts the rows
                ' still to be visited, which sit above it.
                For K As Integer = TotalRows To J Step -1
                    CellValue = ""

                    ' A numeric or date cell comes back as its text, and an empty cell comes back
                    ' as Nothing.
                    CellValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(K, i).Value
                    If CellValue = "" Or CellValue = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.rows(K).entirerow.delete
                    ElseIf (CellValue.Distinct().Count() = 1 AndAlso Not Char.IsLetterOrDigit(CellValue(0))) Or CellValue.Contains("Total") Then
                        Globals.ThisAddIn.Application.ActiveSheet.rows(K).entirerow.delete
                    End If
                Next
            Catch ex As Exception
                Globals.ThisAddIn.Application.ScreenUpdating = False
            End Try
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = False
        End Try

        Try
            Dim UsedRows As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count

            FirstRow = FirstRow + 1

            ' CountA of 0 means every cell in the row is empty; walking down from the old bottom
            ' covers any rows that the first pass emptied.
            For R As Long = LastCol To FirstRow Step -1
                Dim NonEmptyCount As Double = Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(R))
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(R)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(R).entirerow.delete
                End If
            Next

            ' Amount and date validation has to run after the empty rows are gone and before the
            ' save, so the saved file holds only the cleaned rows.
            RemovetranswithoutDebitCreditDate_Mulitple(StartRowNo)

            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            Globals.ThisAddIn.Application.DisplayAlerts = False
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Public Sub RemovetranswithoutDebitCreditDate_Mulitple(ByVal StartRowNo As Integer)
        Try
            Dim i As Integer = 0
            i = StartRowNo

            ' Exact matches in the header row give the receipt amount, payment amount and date
            ' column numbers. With a single amount column, both amount checks read that column.
            Dim j As Integer = Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_Amt1.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRowNo), 0)

            Dim z As Integer = If(rb_SingleCredit.Checked, j, Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_Amt2.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRowNo), 0))

            Dim k As Integer = Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_SelectDate.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRowNo), 0)

            Dim lastRow As Integer = 0
            lastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Starting two rows past the used-range count means the first iterations read blank
            ' dates and fall through to the deletion in the final Else.
            lastRow = lastRow + 2

            Dim RowNo As Integer = 1
            RowNo = StartRowNo
            RowNo = RowNo + 1

            Try
                For RowIndex As Integer = lastRow To RowNo Step -1

                    Dim CRAmt As String = ""
                    Dim DRAmt As String = ""
                    Dim TransDate As String = ""

                    ' Trim turns an empty cell into "", so the blank checks below catch both empty
                    ' cells and whitespace-only cells.
                    CRAmt = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RowIndex, j).Value)

                    DRAmt = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RowIndex, z).Value)

                    TransDate = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RowIndex, k).Value)

                    ' Any non-blank date text goes on to validation, and a blank date drops the
                    ' row.
                    If TransDate <> Nothing Or TransDate <> "" Then
                        Dim dt As Date

                        ' When CDate fails, the exception is swallowed and dt keeps its default
                        ' Date value.
                        Try
                            dt = CDate(TransDate)
                        Catch ex As Exception

                        End Try

                        If dt = "#12:00:00 AM#" Then
                            Globals.ThisAddIn.Application.ActiveSheet.rows(RowIndex).entirerow.delete
                        Else
                            ' Blank, Nothing and "0" all count as no amount, so a row with none on
                            ' either side is removed.
                            If (CRAmt = "" Or CRAmt = Nothing Or CRAmt = "0") And (DRAmt = "" Or DRAmt = Nothing Or DRAmt = "0") Then
                                Globals.ThisAddIn.Application.ActiveSheet.rows(RowIndex).entirerow.delete
                            ElseIf CRAmt <> "" Or CRAmt <> Nothing Then
                                If Not (IsNumeric(CRAmt)) Then
                                    Globals.ThisAddIn.Application.ActiveSheet.rows(RowIndex).entirerow.delete
                                End If
                            ElseIf DRAmt <> "" Or DRAmt <> Nothing Then
                                If Not (IsNumeric(DRAmt)) Then
                                    Globals.ThisAddIn.Application.ActiveSheet.rows(RowIndex).entirerow.delete
                                End If
                            End If
                        End If
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.rows(RowIndex).entirerow.delete
                    End If
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
