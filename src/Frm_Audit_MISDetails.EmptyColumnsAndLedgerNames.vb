' Cleans up the active Excel sheet and loads its ledger names into the form's checklist. Row and
' column deletions run from the last index down to 1, so each deletion shifts only cells already
' visited. Columns are dropped either when their only value is a matching header or when their
' header is blank. Ledger names are read by querying the saved workbook file through OLE DB, and
' its path is kept in the shared field s.
Imports System.Data.OleDb
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes every used row that holds no values, then calls EndPrb whether or not the scan
    ''' fails.
    ''' </summary>
    Private Sub EmpRow()
        Try
            ' Starts at the last used row, e.g. a used range starting at row 3 with 10 rows begins
            ' at row 12.
            For i As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            EndPrb()
        Catch ex As Exception
            EndPrb()
        End Try
    End Sub
    Private Sub EmpCol()
        Try
            For j As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                ' A count of 1 means the column has exactly one non-empty cell, and the next check
                ' requires that cell to be the row-1 header.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(j)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, j).value IsNot Nothing Then
                        Dim ColName As String = Nothing
                        ColName = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value
                        ' Contains also matches headers such as SubCategory, while the Debit and
                        ' Credit names must match exactly.
                        If ColName.Contains("Category") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(j).EntireColumn.Delete()
                        ElseIf ColName.Contains("CostCentre") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(j).EntireColumn.Delete()

                        ElseIf ColName = "Debit1" Or ColName = "Debit2" Or ColName = "Debit3" Or ColName = "Debit4" Or ColName = "Debit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(j).EntireColumn.Delete()
                        ElseIf ColName = "Credit1" Or ColName = "Credit2" Or ColName = "Credit3" Or ColName = "Credit4" Or ColName = "Credit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(j).EntireColumn.Delete()
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Delete_EmptyColumns()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim IncNO As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count
        Dim IncI As Integer = IncNO
        For I As Integer = IncI To 1 Step -1
            ' A blank header deletes the whole column even if lower cells hold data.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).EntireColumn.Delete()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Next
    End Sub
    Private Sub ReadLedgerNameFromActiveSheet()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' OLE DB reads the file on disk, so saving first makes the query see in-memory edits.
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Chk_ListOfLedgers.Items.Clear()
        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        Dim NewLedgerSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim Conn As OleDbConnection = Nothing
        Try
            Dim Dadapter As OleDbDataAdapter = Nothing
            Dim Ds As New DataSet
            Dim Dt1 As New DataTable
            ' HDR=YES treats row 1 as column names, so [Name] refers to the header text.
            Conn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" + s + ";Extended Properties=""Excel 12.0;HDR=YES;""")
            Dim cmd As OleDbCommand = Nothing
            Conn.Open()
            ' Group By returns each distinct Name once, so the checklist gets no duplicates.
            Dim Sql As String = "Select [Name] From [" + NewLedgerSheetName + "$] Group By [Name]"
            cmd = New OleDbCommand(Sql, Conn)
            Dadapter = New OleDbDataAdapter(cmd)
            Dadapter.Fill(Ds)
            Dt1 = Ds.Tables(0)
            cmd.Cancel()
            Conn.Close()
            For Each Dr As DataRow In Dt1.Rows
                Chk_ListOfLedgers.Items.Add(Dr(0))
            Next
        Catch ex As Exception
            ' On failure the connection is closed and no error is reported.
            If Conn IsNot Nothing Then Conn.Close()
        End Try
    End Sub

End Class
