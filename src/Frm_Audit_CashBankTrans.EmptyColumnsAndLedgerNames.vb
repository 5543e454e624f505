' Tidies the active Excel worksheet through the add-in's Application object and fills the
' Chk_ListOfLedgers checklist with ledger names. EmpRow and EmpCol delete blank rows and mostly
' blank named columns, and Delete_EmptyColumns removes columns with no header.
' ReadLedgerNameFromActiveSheet saves the workbook and queries the saved file through OLE DB.
' Loops delete from the highest index downward, so removing one row or column never shifts the
' ones still to be checked.
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub EmpRow()
        Try
            Dim Rws As Long
            Dim TotRws As Long
            ' The last used row is the used range's first row plus its row count minus one; a used
            ' range starting at row 3 with 10 rows gives 12.
            TotRws = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            For Rws = TotRws To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(Rws)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(Rws).entirerow.delete
                End If
            Next Rws
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' EndPrb runs whether or not the scan throws.
            EndPrb()
        Catch ex As Exception
            EndPrb()
        End Try
    End Sub

    Private Sub EmpCol()
        Try
            Dim Clms As Long
            Dim TotClms As Long
            TotClms = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For Clms = TotClms To 1 Step -1
                ' A CountA of 1 means the column holds a single non-blank cell, which must be the
                ' row 1 header for the deletion below to happen.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Clms)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, Clms).value IsNot Nothing Then
                        Dim CheckLdgr As String = Nothing
                        CheckLdgr = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Clms).Value
                        ' Matching is case-sensitive; Category and CostCentre match anywhere in
                        ' the header, while Debit and Credit must equal one of the five numbered
                        ' names.
                        If CheckLdgr.Contains("Category") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(Clms).EntireColumn.Delete()
                        ElseIf CheckLdgr.Contains("CostCentre") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(Clms).EntireColumn.Delete()
                        ElseIf CheckLdgr = "Debit1" Or CheckLdgr = "Debit2" Or CheckLdgr = "Debit3" Or CheckLdgr = "Debit4" Or CheckLdgr = "Debit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(Clms).EntireColumn.Delete()
                        ElseIf CheckLdgr = "Credit1" Or CheckLdgr = "Credit2" Or CheckLdgr = "Credit3" Or CheckLdgr = "Credit4" Or CheckLdgr = "Credit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(Clms).EntireColumn.Delete()
                        End If
                    End If

                End If
            Next Clms
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Delete_EmptyColumns()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim ColsCount As Integer = 0
        ColsCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count

        For i = ColsCount - 1 To 1 Step -1
            ' Only the row 1 header is checked, so a column with data but no header is still
            ' deleted.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).EntireColumn.Delete()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Next i
    End Sub

    Private Sub ReadLedgerNameFromActiveSheet()

        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' OLE DB reads the file on disk, so the save makes unsaved edits visible to the query.
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        Chk_ListOfLedgers.Items.Clear()

        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

        Dim ShName As String
        ShName = Globals.ThisAddIn.Application.ActiveSheet.Name

        Try
            Dim conn As OleDbConnection
            Dim cmd As OleDbCommand = Nothing
            Dim adp As OleDbDataAdapter = Nothing
            Dim ds As New DataSet
            Dim dt As New DataTable

            ' HDR=YES treats row 1 as field names, which lets the query address the header "Name"
            ' as a column.
            conn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            conn.Open()

            ' Excel sheets are queried as tables named after the sheet with a trailing dollar
            ' sign, and Group By returns each distinct name once.
            Dim sSql As String = "Select [Name] From [" & ShName & "$] Group By [Name]"

            cmd = New OleDbCommand(sSql, conn)
            adp = New OleDbDataAdapter(cmd)
            adp.Fill(ds)
            dt = ds.Tables(0)
            cmd.Cancel()
            conn.Close()

            For Each ast As DataRow In dt.Rows
                Chk_ListOfLedgers.Items.Add(ast(0))
            Next

        Catch ex As Exception
        End Try
    End Sub
End Class
