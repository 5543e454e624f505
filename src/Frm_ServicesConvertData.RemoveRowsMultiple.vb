' Cleans up a ledger sheet in the active Excel workbook below a header row whose number the caller
' passes in. Remove_Empty_Rows_Mulitple first deletes rows whose date column is blank, one
' repeated character or contains "Total". It then deletes fully empty rows and hands the same
' header row to removetranswithoutDebitCreditDate_Mulitple, which drops rows lacking a usable date
' or amount, before saving the workbook. Both methods walk rows from the bottom up so that each
' deletion shifts only rows already visited.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32

Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' StartRowNo is the header row; every loop stops at the row after it, so the header is never
    ''' deleted.
    ''' </summary>
    Private Sub Remove_Empty_Rows_Mulitple(StartRowNo As Integer)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim LastEndRowno As Integer = 0
        ' This count is taken before any deletion, so the second pass covers the original range.
        ' Adding the first row of the used range gives the last row number.
        LastEndRowno = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1
        Dim LastStartRowno As Integer = 0
        LastStartRowno = StartRowNo
        Dim i As Integer = 0
        Try
            Dim lastrows As Long
            Dim col1 As Integer
            Dim col2 As Integer
            Dim strA As String
            Dim Rw As Integer
            lastrows = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
            strA = ""
            col1 = 0
            col2 = 0
            Try
                ' Exact match of the chosen date column in the header row gives its column number.
                i = Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_SelectJVDate.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRowNo), 0)
            Catch ex As Exception
            End Try
            ' If no header cell matched, i stays 0; reading Cells with column 0 then throws, and
            ' the catch ends this pass with nothing deleted.
            col1 = i
            col2 = StartRowNo
            col2 = col2 + 1
            Dim colcntr As Integer = 0
            colcntr = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Try
                ' Walking upward keeps the numbers of unvisited rows valid, since a delete moves
                ' up only the rows below it.
                For Rw = colcntr To col2 Step -1
                    strA = ""
                    ' Assigning the cell value to a String turns numbers and dates into text; an
                    ' empty cell gives Nothing, which the next test treats as blank.
                    strA = Globals.ThisAddIn.Application.ActiveSheet.Cells(Rw, col1).Value

                    If strA = "" Or strA = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.rows(Rw).entirerow.delete()
                    Else
                        ' Distinct counts different characters, so a separator like "-----" is
                        ' removed, as is any one-character value such as "5".
                        If strA.Distinct.Count = 1 Or strA.Contains("Total") Then
                            Globals.ThisAddIn.Application.ActiveSheet.rows(Rw).entirerow.delete()
                        Else
                        End If
                    End If

                Next
            Catch ex As Exception
                Globals.ThisAddIn.Application.ScreenUpdating = False
            End Try
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = False
        End Try

        Try
            Dim lastrows As Long
            Dim Rw As Long
            lastrows = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
            LastStartRowno = LastStartRowno + 1

            For Rw = LastEndRowno To LastStartRowno Step -1
                Dim filledCells As Double = Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(Rw))
                ' CountA counts non-empty cells across the whole row, so only rows empty in every
                ' column go.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(Rw)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(Rw).entirerow.delete()
                End If
            Next
            ' That method swallows its own errors, so the save below still runs when its lookups
            ' fail.
            removetranswithoutDebitCreditDate_Mulitple(StartRowNo)
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            Globals.ThisAddIn.Application.DisplayAlerts = False
        Catch ex As Exception
            ' Failures here, including the save, reach the user in an error box; first-pass
            ' failures are not reported.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = False
    End Sub
    Public Sub removetranswithoutDebitCreditDate_Mulitple(ByVal StartRowNo As Integer)
        Try
            Dim i As Integer = 0
            i = StartRowNo
            Dim col1CntrEnd As Integer = 0
            Try
                ' Exact matches in the header row give the debit and credit amount columns. The form
                ' names them only for a single debit or credit; with several amount columns the
                ' number stays 0 and the first cell read below throws, so no row is checked.
                If rb_MultipleDebit.Checked = False Then col1CntrEnd = Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_DrAmt.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRowNo), 0)
            Catch ex As Exception
            End Try
            Dim col2cntr As Integer = 0
            Try
                If rb_MultipleCredit.Checked = False Then col2cntr = Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_CrAmt.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRowNo), 0)
            Catch ex As Exception
            End Try
            ' Unlike the amount lookups this Match is unguarded; a missing date header ends the
            ' method through the outer catch with no rows deleted.
            Dim col3cntr As Integer = Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_SelectJVDate.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRowNo), 0)
            Dim lastrows As Integer = 0
            lastrows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            lastrows = lastrows + 2
            Dim col1Cntr As Integer = 1
            col1Cntr = StartRowNo
            col1Cntr = col1Cntr + 1
            Try
                Dim colcntr As Integer = 0
                For colcntr = lastrows To col1Cntr Step -1
                    Dim col1Value As String = ""
                    Dim col2Value As String = ""
                    Dim col3Value As String = ""
                    col1Value = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(colcntr, col1CntrEnd).Value)
                    col2Value = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(colcntr, col2cntr).Value)
                    col3Value = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(colcntr, col3cntr).Value)
                    ' A blank date cell sends the row to the final delete branch.
                    If col3Value <> Nothing Or col3Value <> "" Then
                        Dim CurDate As Date = Nothing

                        Try
                            ' CurDate is reset on each pass, so a failed conversion leaves the
                            ' default date.
                            CurDate = col3Value
                        Catch ex As Exception
                        End Try

                        ' CurDate keeps the default date when the text wasn't a date, and this
                        ' comparison catches that value, so such rows are deleted.
                        If CurDate = "#12:00:00 AM#" Then

                            Globals.ThisAddIn.Application.ActiveSheet.rows(colcntr).entirerow.delete()
                        Else
                            ' Both amounts blank or "0", e.g. debit "0" and credit "", deletes the
                            ' row.
                            If (col1Value = "" Or col1Value = Nothing Or col1Value = "0") And (col2Value = "" Or col2Value = Nothing Or col2Value = "0") Then
                                Globals.ThisAddIn.Application.ActiveSheet.rows(colcntr).entirerow.delete()
                            ElseIf col1Value <> "" Or col1Value <> Nothing Then
                                If IsNumeric(col1Value) Then
                                Else
                                    Globals.ThisAddIn.Application.ActiveSheet.rows(colcntr).entirerow.delete()
                                End If
                            ElseIf col2Value <> "" Or col2Value <> Nothing Then
                                If IsNumeric(col2Value) Then
                                Else
                                    Globals.ThisAddIn.Application.ActiveSheet.rows(colcntr).entirerow.delete()
                                End If
                            End If
                        End If
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.rows(colcntr).entirerow.delete()
                    End If
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub


End Class
