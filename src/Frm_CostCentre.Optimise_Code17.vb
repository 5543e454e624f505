' Post-processes the rows already in M_DGV_DisplayExt: it reduces the text in columns 4 and 5 to
' digits and dots, fills columns 24 to 29 from ledger and cost-centre lookups over ODBC, and then
' drops rows and columns according to two settings. Each stage sits in its own Try block whose
' Catch is empty, so a failed stage leaves the grid partly updated and the next stage still runs.
' The lookups match names without regard to case, and the final column removal relies on the
' lookup results sitting at indexes 24 and 25.
Imports System.Data.Odbc

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code17()
        Try
            ' Column 4 first loses every "-" and then every character other than digits and ".",
            ' so "-1,250.00 Dr" becomes "1250.00" and the sign is gone.
            For SearchIndex As Integer = 0 To M_DGV_DisplayExt.Rows.Count - 1
                If M_DGV_DisplayExt.Rows(SearchIndex).Cells(4).Value IsNot Nothing Then
                    M_DGV_DisplayExt.Rows(SearchIndex).Cells(4).Value = M_DGV_DisplayExt.Rows(SearchIndex).Cells(4).Value.ToString.Replace("-", "")
                    Dim TMP As String = M_DGV_DisplayExt.Rows(SearchIndex).Cells(4).Value
                    If TMP <> Nothing Then
                        ' The loop walks the string it started with even though TMP is reassigned.
                        ' Each Replace removes every copy of that character, so a character that
                        ' appears again later is already gone and the repeat does nothing.
                        For Each c As Char In TMP
                            Select Case c
                                Case "0"c To "9"c, "."c
                                Case Else
                                    TMP = TMP.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    M_DGV_DisplayExt.Rows(SearchIndex).Cells(4).Value = TMP
                End If

                If M_DGV_DisplayExt.Rows(SearchIndex).Cells(5).Value IsNot Nothing Then
                    ' Column 5 gets the same filter without the separate "-" step. The filter
                    ' already drops "-" because it is not in the allowed set, so "-40.5" also ends
                    ' up as "40.5".
                    Dim S2 As String = M_DGV_DisplayExt.Rows(SearchIndex).Cells(5).Value
                    If S2 <> Nothing Then
                        For Each c As Char In S2
                            Select Case c
                                Case "0"c To "9"c, "."c
                                Case Else
                                    S2 = S2.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    M_DGV_DisplayExt.Rows(SearchIndex).Cells(5).Value = S2
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            Dim M_DBNameChk As New OdbcConnection
            Dim M_Dt As New DataTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so this picks the
                ' DSN whose driver matches the process. For any other size the unconfigured
                ' connection from the Dim is kept, and Open then throws.
                If IntPtr.Size = 4 Then
                    M_DBNameChk = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    M_DBNameChk = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim Str As String = ""
            Str = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

            ' Open is outside the inner Try, so a failed open skips Fill and the Finally, and the
            ' outer Catch abandons the whole ledger stage.
            M_DBNameChk.Open()
            Try
                Dim M_Da As New OdbcDataAdapter(Str, M_DBNameChk)
                M_Da.Fill(M_Dt)
            Finally
                M_DBNameChk.Close()
                M_DBNameChk.Dispose()
            End Try

            ' Every grid row whose column 1 matches a ledger name gets that ledger's parent in
            ' column 24 and its primary group in column 25. If two ledgers share a name, the later
            ' one in the table wins. The work grows with ledgers times grid rows.
            For Each dr1 As DataRow In M_Dt.Rows
                For i8 As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                    If LCase(dr1(0)) = LCase(M_DGV_DisplayExt.Rows(i8).Cells(1).Value) Then
                        M_DGV_DisplayExt.Rows(i8).Cells(24).Value = dr1(1)
                        M_DGV_DisplayExt.Rows(i8).Cells(25).Value = dr1(2)
                    End If
                Next
            Next

        Catch ex As Exception
        End Try

        Try
            Dim M_DBNameChk As New OdbcConnection

            Try
                If IntPtr.Size = 4 Then
                    M_DBNameChk = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    M_DBNameChk = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            ' A single cost-centre table feeds the four passes below. Each pass has its own Try,
            ' so an error in one does not stop the others.
            Dim M_Dt As New DataTable
            Dim Str As String = ""
            Str = "Select $Name,$Parent from AllCostCentre"

            M_DBNameChk.Open()
            Try
                Dim M_Da As New OdbcDataAdapter(Str, M_DBNameChk)
                M_Da.Fill(M_Dt)
            Finally
                M_DBNameChk.Close()
                M_DBNameChk.Dispose()
            End Try

            Try
                ' The name in column 9 gets its parent in 26. Likewise 13 goes to 27, 17 to 28 and
                ' 21 to 29.
                For Each dr1 As DataRow In M_Dt.Rows
                    For i8 As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(dr1(0)) = LCase(M_DGV_DisplayExt.Rows(i8).Cells(9).Value) Then
                            M_DGV_DisplayExt.Rows(i8).Cells(26).Value = dr1(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            Try
                For Each dr1 As DataRow In M_Dt.Rows
                    For i8 As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(dr1(0)) = LCase(M_DGV_DisplayExt.Rows(i8).Cells(13).Value) Then
                            M_DGV_DisplayExt.Rows(i8).Cells(27).Value = dr1(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            Try
                For Each dr1 As DataRow In M_Dt.Rows
                    For i8 As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(dr1(0)) = LCase(M_DGV_DisplayExt.Rows(i8).Cells(17).Value) Then
                            M_DGV_DisplayExt.Rows(i8).Cells(28).Value = dr1(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            Try
                For Each dr1 As DataRow In M_Dt.Rows
                    For i8 As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(dr1(0)) = LCase(M_DGV_DisplayExt.Rows(i8).Cells(21).Value) Then
                            M_DGV_DisplayExt.Rows(i8).Cells(29).Value = dr1(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        Try
            ' In "Column-Wise" mode all rows are kept. In any other mode a row is dropped only
            ' when cells 8, 12 and 16 are all Nothing.
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
            Else
                ' The loop runs from the last row to the first so that each RemoveAt shifts only
                ' rows that have already been checked.
                For K As Integer = M_DGV_DisplayExt.Rows.Count - 1 To 0 Step -1
                    If M_DGV_DisplayExt.Rows(K).Cells(8).Value Is Nothing And M_DGV_DisplayExt.Rows(K).Cells(12).Value Is Nothing And M_DGV_DisplayExt.Rows(K).Cells(16).Value Is Nothing Then
                        M_DGV_DisplayExt.Rows.RemoveAt(K)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        ' These two lines are outside any Try, so an error here reaches the caller.
        M_DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        M_DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Try
            ' When M_Chk_CostCentre1 is checked, every column is kept, including the cost-centre
            ' parents in 26 to 29.
            If M_Chk_CostCentre1.Checked Then
            Else
                ' Removes from the highest index down so each index still names its original
                ' column. Original columns 8 to 23 and 26 to 29 go, and columns 24 and 25 shift
                ' down to index 8.
                M_DGV_DisplayExt.Columns.RemoveAt(29)
                M_DGV_DisplayExt.Columns.RemoveAt(28)
                M_DGV_DisplayExt.Columns.RemoveAt(27)
                M_DGV_DisplayExt.Columns.RemoveAt(26)
                M_DGV_DisplayExt.Columns.RemoveAt(23)
                M_DGV_DisplayExt.Columns.RemoveAt(22)
                M_DGV_DisplayExt.Columns.RemoveAt(21)
                M_DGV_DisplayExt.Columns.RemoveAt(20)
                M_DGV_DisplayExt.Columns.RemoveAt(19)
                M_DGV_DisplayExt.Columns.RemoveAt(18)
                M_DGV_DisplayExt.Columns.RemoveAt(17)
                M_DGV_DisplayExt.Columns.RemoveAt(16)
                M_DGV_DisplayExt.Columns.RemoveAt(15)
                M_DGV_DisplayExt.Columns.RemoveAt(14)
                M_DGV_DisplayExt.Columns.RemoveAt(13)
                M_DGV_DisplayExt.Columns.RemoveAt(12)
                M_DGV_DisplayExt.Columns.RemoveAt(11)
                M_DGV_DisplayExt.Columns.RemoveAt(10)
                M_DGV_DisplayExt.Columns.RemoveAt(9)
                M_DGV_DisplayExt.Columns.RemoveAt(8)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
