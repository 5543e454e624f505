' Cleans a salary sheet in the active Excel workbook below a given header row, then saves the
' workbook. Remove_Empty_Rows_Mulitple first deletes rows whose cell in the chosen date column is
' blank, made of one repeated character, or contains "Total". It then deletes rows with no
' non-empty cells and passes the same header row to removetranswithoutDebitCreditDate_Mulitple for
' a value, credit and date check. Every pass walks rows from the bottom upward, so a deletion only
' shifts rows already visited. Screen updating stays off for the whole run, and alerts are muted
' only around the save.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ApplicationServices
Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' StartRowNo is the header row; only rows below it are examined and deleted.
    ''' </summary>
    Private Sub Remove_Empty_Rows_Mulitple(ByVal StartRowNo As Integer)

        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Captured before any deletion, so the blank-row pass at the end starts from the sheet's
        ' original used row count.
        Dim LastRecordinSheet = 0
        LastRecordinSheet = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        Dim StartingRowNo As Integer = 0
        StartingRowNo = StartRowNo
        Dim T_X As Integer = 0

        Try

            Dim lastRow As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count 'Find the last record
            Dim lastColumn As String
            lastColumn = ""

            Dim iColmRow As Integer = 0

            Dim startRow As Integer = 0
            Try
                ' Exact match of the chosen date column in the header row gives its column number.
                T_X = Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_SelectDate.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRowNo), 0)
            Catch ex As Exception
            End Try
            ' When Match finds no such header, the exception is swallowed and the column number
            ' stays 0.
            iColmRow = T_X
            startRow = StartRowNo
            startRow = startRow + 1
            Dim lastcol As Integer = 0
            ' Index of the last used row: a used range starting at row 3 with 10 rows gives 3 + 10
            ' - 1 = 12.
            lastcol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1
            Dim Clnt_Value As String
            Try

                For iRow = lastcol To startRow Step -1
                    Clnt_Value = ""
                    Clnt_Value = Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow, iColmRow).Value
                    ' In Visual Basic an empty string and Nothing compare equal, so either test
                    ' catches a blank cell; numeric cells arrive here already converted to text.
                    If Clnt_Value = "" Or Clnt_Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.rows(iRow).entirerow.delete(True)
                    Else
                        ' Counts unique characters, so a separator line such as "-----" gives 1
                        ' and is deleted.
                        Dim distinctCharacters = Clnt_Value.Distinct.Count()

                        If distinctCharacters = 1 Or Clnt_Value.Contains("Total") Then
                            Globals.ThisAddIn.Application.ActiveSheet.rows(iRow).entirerow.delete(True)
                        End If
                    End If
                Next

            Catch ex As Exception
                ' An exception here, for example from a cell value that cannot convert to text,
                ' ends this pass early; the blank-row pass below still runs.
                Globals.ThisAddIn.Application.ScreenUpdating = False
            End Try
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = False
        End Try
        Try
            Dim lastRow1 As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count 'Find the last record
            StartingRowNo = StartingRowNo + 1
            For ix As Long = LastRecordinSheet To StartingRowNo Step -1

                ' CountA counts the non-empty cells across the whole row, so zero means the row is
                ' entirely blank.
                Dim RowCount As Double = Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(ix))
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(ix)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(ix).entirerow.delete(True)
                End If

            Next
            ' Runs only after blank rows are gone and reuses the original header row number.
            removetranswithoutDebitCreditDate_Mulitple(StartRowNo)
            ' Alerts are muted so Save does not prompt; they are turned back on whether the save
            ' succeeds or fails.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MsgBox(ex.Message)
        End Try
        ' Reached on every path, since each failure above is caught.
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Public Sub removetranswithoutDebitCreditDate_Mulitple(ByVal StartRowNo As Integer)
        Try

            Dim StartingRowNo As Integer = 0
            StartingRowNo = StartRowNo

            Dim T_X As Integer = 0
            Try

            Catch ex As Exception
            End Try
            Dim Credt_V As Integer = 0
            Try

            Catch ex As Exception
            End Try
            ' T_X, Credt_V and T_D_Column give the columns read below for the transaction value,
            ' the credit and the transaction date; each starts at 0.
            Dim T_D_Column As Integer = 0

            Dim lastRow As Integer = 0
            lastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' The scan starts two rows past the used row count and works up to the row after the
            ' header.
            lastRow = lastRow + 2

            StartingRowNo = 1
            StartingRowNo = StartRowNo
            StartingRowNo = StartingRowNo + 1
            Try
                For iRow = lastRow To StartingRowNo Step -1
                    Dim ValueCell As String = ""
                    Dim Credit_value As String = ""
                    Dim TransDate_Value As String = ""
                    ValueCell = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow, T_X).Value) 'Trans Value 
                    Credit_value = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow, Credt_V).Value) ' Credt Value
                    TransDate_Value = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow, T_D_Column).Value)

                    ' A row whose date text is empty falls to the Else branch and is deleted.
                    If TransDate_Value <> Nothing Or TransDate_Value <> "" Then
                        Dim TransactionDate As Date = Nothing
                        Try
                            ' If the text does not convert to a Date, the exception is swallowed
                            ' and TransactionDate keeps its default Nothing value, which the next
                            ' check compares against midnight.
                            TransactionDate = TransDate_Value

                        Catch ex As Exception
                        End Try
                        If TransactionDate = "#12:00:00 AM#" Then

                            Globals.ThisAddIn.Application.ActiveSheet.rows(iRow).entirerow.delete(True)
                        ElseIf (ValueCell = "" Or ValueCell = Nothing Or ValueCell = "0") And (Credit_value = "" Or Credit_value = Nothing Or Credit_value = "0") Then
                            Globals.ThisAddIn.Application.ActiveSheet.rows(iRow).entirerow.delete(True)
                        ElseIf ValueCell <> "" Or ValueCell <> Nothing Then
                            If IsNumeric(ValueCell) Then
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.rows(iRow).entirerow.delete(True)
                            End If
                        ElseIf Credit_value <> "" Or Credit_value <> Nothing Then
                            If IsNumeric(Credit_value) Then
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.rows(iRow).entirerow.delete(True)
                            End If
                        End If

                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.rows(iRow).entirerow.delete(True)
                    End If

                Next

            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
    End Sub

End Class
