' Removes blank rows and columns from the active worksheet of the Excel host, reached through the
' add-in's Application object. Each routine walks from the last used row or column back to index
' 1, using CountA to count non-empty cells. Exceptions are caught and ignored. Only EmpRow calls
' EndPrb, and it does so on both the success and failure paths.
Imports DocumentFormat.OpenXml.Wordprocessing
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Collections.Concurrent
Imports WINCER_Tab
Imports System.Net.Mail
Imports System.Drawing.Text
Imports Word = Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel.XlBorderWeight
Imports Microsoft.Office.Interop.Excel.XlLineStyle
Imports Microsoft.Office.Interop.Excel.XlColorIndex
Imports System.Drawing.Printing
Imports WINCER_GRD


Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

#Region "EmpRow"
    Private Sub EmpRow()

        Try

            ' Last used row is the used range's first row plus its row count minus one. For
            ' example, a used range starting at row 3 with 10 rows gives row 12.
            Dim r As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1

            ' Walking backwards means a deletion shifts only rows already checked, so no row is
            ' skipped.
            For i As Long = r To 1 Step -1

                ' A row is deleted only when CountA finds no non-empty cell in it.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete()
                End If

            Next

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndPrb()

        Catch ex As Exception
            ' EndPrb still runs after a failure, as it does on success.
            EndPrb()
        End Try

    End Sub
#End Region

#Region "EmpColumntt"
    Private Sub EmpCol()

        Try

            Dim colls As Long

            ' The used range's column count serves as the last column index to check.
            colls = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count


            For i As Long = colls To 1 Step -1
                ' A count of 1 with row 1 filled means the header is the column's only value, so
                ' the column is deleted.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then

                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()

                    End If


                End If

            Next
        Catch ex As Exception

        End Try

    End Sub
#End Region


#Region "CleanCol"
    Private Sub Del_EmpCol()

        Try

            Dim colls As Long

            colls = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count


            For i As Long = colls To 1 Step -1
                ' Only columns with no non-empty cells are removed, checked from right to left.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                End If

            Next
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Delete Empty Columns"
    Private Sub TL_DeleteColumn()


        Try

            Dim colls As Long

            colls = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count


            For i As Long = colls To 1 Step -1
                ' Applies the same wholly-empty test and right-to-left order as Del_EmpCol.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                End If

            Next
        Catch ex As Exception

        End Try

    End Sub
#End Region


End Class
