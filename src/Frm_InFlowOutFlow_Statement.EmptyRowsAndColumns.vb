' Deletes blank rows and columns from the add-in's active Excel worksheet. Every loop walks from
' the far end back to index 1, so a deletion shifts only rows or columns already checked. Each
' method catches and discards any error. EmpRow calls GlobalVariable1.EndPrb on both the success
' and error paths.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Microsoft.Office

Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form


    Private Sub EmpRow()

        Try
            Dim lasrow As Long
            ' Last used row is the first used row plus the row count minus 1; a used range
            ' starting at row 3 with 10 rows gives 12.
            lasrow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1

            Dim R As Long
            For R = lasrow To 1 Step -1
                ' CountA of 0 means every cell in the whole row is empty.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(R)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(R).entirerow.delete

                End If
            Next

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' Also called in the Catch block, so it runs whether or not the loop fails.
            GlobalVariable1.EndPrb()

        Catch ex As Exception

            GlobalVariable1.EndPrb()
        End Try
    End Sub
    Private Sub EmpCol()
        Try


            Dim lastcoL As Long
            lastcoL = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            Dim K As Long
            For K = lastcoL To 1 Step -1
                ' With exactly one non-empty cell, the row 1 check below means that value is in
                ' row 1, so only header-only columns are removed.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(K)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, K).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(K).EntireColumn.Delete
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Del_EmpCol()
        Try


            Dim lastcoL As Long
            lastcoL = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            Dim K As Long
            For K = lastcoL To 1 Step -1
                ' Removes only columns in which no cell holds a value.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(K)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(K).EntireColumn.Delete
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub


    Private Sub TL_DeleteColumn()


        Try
            Dim lastcoL As Long
            lastcoL = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim K As Long
            For K = lastcoL To 1 Step -1
                ' Same rule as Del_EmpCol: only fully empty columns are deleted, scanning right to
                ' left.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(K)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(K).EntireColumn.Delete
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

End Class
