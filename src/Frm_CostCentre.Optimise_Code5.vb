' Cleans the amount text in columns 4 and 5 of the grid, then fills extra columns from two ODBC
' queries: the parent and primary group of each ledger named in column 1, and the parent of each
' cost centre named in columns 9, 13, 17 and 21. After that it may drop rows with no values in
' cells 8, 12 and 16, right-aligns the amounts, and may remove the cost centre columns. The steps
' must run in this order, because the lookups and the row filter address cells by their original
' column indexes, and the final column removal changes those indexes. Errors in the cleanup,
' lookup, filter and column stages are caught and ignored, so later stages still run.
Imports System.Data.Odbc

Partial Public Class Frm_CostCentre

    Private Sub Optimise_Code5()
        For J = 0 To (M_DGV_DisplayExt.Rows.Count - 1)
            ' A failure on one row abandons only that row's cleanup, and the loop goes on with the
            ' next row.
            Try
                If M_DGV_DisplayExt.Rows(J).Cells(4).Value IsNot Nothing Then
                    ' Hyphens are removed first, so a value such as "-1,250.00 Dr" loses its sign
                    ' and ends up as "1250.00" once the loop below drops the comma, space and
                    ' letters.
                    M_DGV_DisplayExt.Rows(J).Cells(4).Value = M_DGV_DisplayExt.Rows(J).Cells(4).Value.ToString.Replace("-", "")

                    Dim stringToReplace As String = M_DGV_DisplayExt.Rows(J).Cells(4).Value
                    ' Comparing a String to Nothing in VB treats Nothing as empty, so an empty
                    ' cell skips the loop and is written back as it was.
                    If stringToReplace <> Nothing Then
                        ' The loop walks the original text while each Replace builds a new string,
                        ' so every character other than a digit or a dot is removed wherever it
                        ' occurs.
                        For Each c As Char In stringToReplace
                            Select Case c
                                Case "."c, "0"c To "9"c
                                Case Else
                                    stringToReplace = stringToReplace.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    M_DGV_DisplayExt.Rows(J).Cells(4).Value = stringToReplace
                End If

                If M_DGV_DisplayExt.Rows(J).Cells(5).Value IsNot Nothing Then
                    ' Column 5 gets the same digit-and-dot filter, and its hyphens are removed by
                    ' the loop rather than by a separate Replace.
                    Dim stringToReplace1 As String = M_DGV_DisplayExt.Rows(J).Cells(5).Value
                    If stringToReplace1 <> Nothing Then
                        For Each c As Char In stringToReplace1
                            Select Case c
                                Case "."c, "0"c To "9"c
                                Case Else
                                    stringToReplace1 = stringToReplace1.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    M_DGV_DisplayExt.Rows(J).Cells(5).Value = stringToReplace1
                End If
            Catch ex As Exception

            End Try
        Next
        Try
            Dim cn As New OdbcConnection
            Dim dt1 As New DataTable()
            Dim query1 As String

            Try
                ' The data source name is chosen by process bitness. If neither size matches, cn
                ' keeps no connection string, Open below throws, and the outer Catch skips the
                ' whole ledger lookup.
                If (IntPtr.Size = 4) Then '32 bit process 
                    cn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then '64bit process
                    cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            query1 = ""
            query1 = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
            ' Open sits outside the inner Try, so the Finally only closes a connection that
            ' actually opened.
            cn.Open()
            Try
                Dim da1 As New OdbcDataAdapter(query1, cn)
                da1.Fill(dt1)
            Finally
                cn.Close()
            End Try

            ' Every matching grid row is updated, not only the first. Names are compared
            ' case-insensitively, and the grid is scanned in full for each ledger.
            For Each dr As DataRow In dt1.Rows
                ' Ledgers with a null name are skipped.
                If IsDBNull(dr(0)) Then Continue For
                For d = 0 To (M_DGV_DisplayExt.RowCount - 1)
                    If LCase(dr(0)) = LCase(M_DGV_DisplayExt.Rows(d).Cells(1).Value) Then
                        M_DGV_DisplayExt.Rows(d).Cells(24).Value = dr(1)
                        M_DGV_DisplayExt.Rows(d).Cells(25).Value = dr(2)
                    End If
                Next
            Next
        Catch ex As Exception

        End Try

        Try
            Dim cn1 As New OdbcConnection
            Try
                If (IntPtr.Size = 4) Then '32 bit process 
                    cn1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then '64bit process
                    cn1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            ' The cost centre list is read once and reused for four lookups.
            Dim dt5 As New DataTable
            Dim query4 As String
            query4 = ""
            query4 = "Select $Name,$Parent from AllCostCentre"
            cn1.Open()
            Try
                Dim da4 As New OdbcDataAdapter(query4, cn1)
                da4.Fill(dt5)
            Finally
                cn1.Close()
            End Try

            Try
                ' Each pass has its own Try, so an error ends only that pass and the remaining
                ' passes still run. This pass writes the parent of the cost centre in column 9
                ' into column 26, and the next passes map 13 to 27, 17 to 28 and 21 to 29.
                For Each dr1 As DataRow In dt5.Rows
                    For d = 0 To (M_DGV_DisplayExt.RowCount - 1)
                        If LCase(dr1(0)) = LCase(M_DGV_DisplayExt.Rows(d).Cells(9).Value) Then
                            M_DGV_DisplayExt.Rows(d).Cells(26).Value = dr1(1)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try

            Try
                For Each dr1 As DataRow In dt5.Rows
                    For d = 0 To (M_DGV_DisplayExt.RowCount - 1)
                        If LCase(dr1(0)) = LCase(M_DGV_DisplayExt.Rows(d).Cells(13).Value) Then
                            M_DGV_DisplayExt.Rows(d).Cells(27).Value = dr1(1)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try

            Try
                For Each dr1 As DataRow In dt5.Rows
                    For d = 0 To (M_DGV_DisplayExt.RowCount - 1)
                        If LCase(dr1(0)) = LCase(M_DGV_DisplayExt.Rows(d).Cells(17).Value) Then
                            M_DGV_DisplayExt.Rows(d).Cells(28).Value = dr1(1)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try

            Try
                For Each dr1 As DataRow In dt5.Rows
                    For d = 0 To (M_DGV_DisplayExt.RowCount - 1)
                        If LCase(dr1(0)) = LCase(M_DGV_DisplayExt.Rows(d).Cells(21).Value) Then
                            M_DGV_DisplayExt.Rows(d).Cells(29).Value = dr1(1)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try
            ' In Column-Wise mode every row stays; otherwise rows whose cells 8, 12 and 16 are all
            ' empty are dropped.
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
            Else
                ' Walking from the last index down means RemoveAt only shifts rows that were
                ' already checked.
                For i As Integer = M_DGV_DisplayExt.Rows.Count - 1 To 0 Step -1
                    If M_DGV_DisplayExt.Rows(i).Cells(8).Value Is Nothing And
                            M_DGV_DisplayExt.Rows(i).Cells(12).Value Is Nothing And
                            M_DGV_DisplayExt.Rows(i).Cells(16).Value Is Nothing Then
                        M_DGV_DisplayExt.Rows.RemoveAt(i)
                    End If
                Next
            End If

        Catch ex As Exception

        End Try

        ' These columns hold the numeric text produced by the cleanup at the start.
        M_DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        M_DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Try
            ' A ticked box leaves every column in place, including the parents written to columns
            ' 26 to 29.
            If M_Chk_CostCentre1.Checked = True Then
            Else
                ' Columns go from the highest index down so that each remaining index still points
                ' at its intended column. Columns 8 to 23 and 26 to 29 are removed, so old columns 24 and 25
                ' become 8 and 9. This must run after the row filter and the lookups, which read
                ' and write cells by their original indexes.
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
