' Cleans up the active Excel sheet and fills the ledger checklist from it. EmpRow deletes fully
' blank rows, EmpCol deletes columns holding only a category, cost-centre or numbered debit/credit
' header, and Delete_EmptyColumns deletes columns whose header cell is blank. The deleting loops
' run from the last index down to 1, so a deletion never shifts a row or column still to be
' checked. ReadLedgerNameFromActiveSheet saves the workbook, then queries the saved file through
' the ACE OLE DB provider for its distinct Name values.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_ListOfLedgers As System.Windows.Forms.CheckedListBox

    Private Sub EmpRow()

        Try
            ' select empty  row and delete
            Dim Rw As Long
            ' Last used row is the used range's first row plus its row count minus one, so a range
            ' starting at row 3 with 10 rows gives 12.
            Rw = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            For i As Long = Rw To 1 Step -1
                ' CountA of zero means no cell in the row holds anything, so only wholly empty
                ' rows are removed.
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0) Then Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' EndPrb runs whether or not the loop succeeds.
            EndPrb()
        Catch ex As Exception : EndPrb()
        End Try

    End Sub
    Private Sub EmpCol()
        Try
            ' Select Empty Columns and delete
            Dim Clm As Long
            Clm = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            For i = Clm To 1 Step -1
                ' A count of exactly 1, with row 1 non-empty below, means the header is the
                ' column's only value.
                If Globals.ThisAddIn.Application.worksheetfunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then

                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing Then
                        Dim str As String = Nothing
                        str = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                        If str Is Nothing Then str = ""
                        If str.Contains("Category") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                        ElseIf str.Contains("CostCentre") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                        ElseIf str = "Debit1" Or str = "Debit2" Or str = "Debit3" Or str = "Debit4" Or str = "Debit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                        ElseIf str = "Credit1" Or str = "Credit2" Or str = "Credit3" Or str = "Credit4" Or str = "Credit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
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

        Dim i As Integer
        Dim x As Integer
        i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count

        For x = i To 1 Step -1

            ' Only the header in row 1 is tested, so a blank header removes the column even if
            ' cells below hold data.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, x).Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, x).EntireColumn.Delete()
            End If

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Next

    End Sub

    Private Sub ReadLedgerNameFromActiveSheet()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The query reads the file on disk, so saving first makes unsaved edits visible to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Chk_ListOfLedgers.Items.Clear()
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim sheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim cmd As OleDbCommand = Nothing
            Dim da As OleDbDataAdapter = Nothing

            Dim ds As New DataSet
            Dim dt As New DataTable

            Using cn As New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            cn.Open()
            ' With HDR=YES the first row gives column names, so [Name] is a header; Group By
            ' returns each distinct name once.
            Dim SQL1 As String = "Select [Name] From [" & sheetname & "$] Group By [Name]"
            cmd = New OleDbCommand(SQL1, cn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(ds)
            dt = ds.Tables(0)
            cmd.Cancel()
            cn.Close()
            End Using
            For Each row As DataRow In dt.Rows
                Chk_ListOfLedgers.Items.Add(row(0))
            Next
        Catch ex As Exception
            ' Failures, such as a sheet without a Name header, are only shown and leave the list
            ' empty.
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
