' Tidies the active Excel sheet by deleting blank columns and columns that hold only a row-1
' value, and fills Ary_ListOfCC with cost category names read over ODBC from a local port-9000
' data source. The three methods are independent and share only Ary_ListOfCC.
Imports System.Data.Odbc
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports PRISAREX_GRD
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form
    Private Sub TL_DeleteColumn()
        Try
            Dim Lint_TLMaxCol As Long
            Lint_TLMaxCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' Walks right to left so each deletion shifts only columns already checked; with 5
            ' columns, deleting column 3 moves 4 and 5, which were already visited.
            For i As Long = Lint_TLMaxCol To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TL_BlankColumn()
        Try
            Dim Lint_TLMaxCol As Long
            Lint_TLMaxCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For i As Long = Lint_TLMaxCol To 1 Step -1
                ' Exactly one non-empty cell, and that cell is in row 1, means a header with no
                ' data under it.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ListOfCostCategory()
        ' Cleared first, so a failed query leaves the list empty, not stale.
        Ary_ListOfCC.Clear()
        Try
            Dim oConn As OdbcConnection
            Dim oDt As System.Data.DataTable
            Dim sSQl As String
            oConn = New OdbcConnection
            oDt = New System.Data.DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in 64-bit, selecting the matching
                ' DSN.
                If IntPtr.Size = 4 Then
                    oConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    oConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            sSQl = ""
            sSQl = "Select $Name From CostCategory"
            oConn.Open()
            Try
                Dim oCmd As OdbcDataAdapter
                oCmd = New OdbcDataAdapter(sSQl, oConn)
                oCmd.Fill(oDt)
            Finally
                ' Closes the connection even when Fill throws.
                oConn.Close()
            End Try
            For Each oDr As DataRow In oDt.Rows
                ' Item(0) is the single selected $Name column; one name per row, duplicates kept.
                Ary_ListOfCC.Add(oDr.Item(0))
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
