' Deletes every fully empty row from the active worksheet, from the last used row up to row 1,
' then calls GlobalVariable1.EndPrb.
Imports System.Math
Imports Microsoft.Win32.TaskScheduler
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub EmpRow()
        Try
            ' A used range starting at row 3 with 5 rows gives 3 + 5 - 1 = 7.
            Dim LastRowAff As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            ' Walking bottom-up means deleting a row never shifts rows still to be checked.
            For J As Long = LastRowAff To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(J)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(J).entirerow.delete()
                End If
            Next

            Globals.ThisAddIn.Application.DisplayAlerts = False
            GlobalVariable1.EndPrb()
        Catch ex As Exception
            ' Errors are swallowed, but EndPrb still runs.
            GlobalVariable1.EndPrb()
        End Try
    End Sub
End Class
