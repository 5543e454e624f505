' Cleans up and enriches the rows already in M_DGV_DisplayExt, working in five stages. It strips
' non-numeric characters from columns 4 and 5 and fills columns 24 to 29 with parent data looked
' up by name through ODBC. Unless the display mode is "Column-Wise", it then drops rows that have
' nothing in columns 8, 12 and 16, and it drops the cost-centre columns when M_Chk_CostCentre1 is
' unchecked. Each stage sits in its own Try with an empty Catch, so an error ends only that stage
' and the later stages still run. The order matters: the lookups read columns 1, 9, 13, 17 and 21
' before the final stage can remove them.
Imports System.Management
Imports System.Data.Odbc
Imports System.Net.NetworkInformation
Imports Microsoft.Win32
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code11()
        Try
            For j = 0 To M_DGV_DisplayExt.Rows.Count - 1
                If M_DGV_DisplayExt.Rows(j).Cells(4).Value IsNot Nothing Then
                    ' The minus sign is removed here, before the character filter runs. For
                    ' example, "-1,234.50" becomes "1,234.50" here and "1234.50" after the filter.
                    M_DGV_DisplayExt.Rows(j).Cells(4).Value = M_DGV_DisplayExt.Rows(j).Cells(4).Value.ToString().Replace("-", "")
                    Dim x As String = M_DGV_DisplayExt.Rows(j).Cells(4).Value

                    ' In Visual Basic a String compared with Nothing treats Nothing as "", so an
                    ' empty value also skips the filter and is written back unchanged.
                    If Not x = Nothing Then
                        'For Numbers with decimal point
                        For Each num As Char In x
                            ' For Each walks the string x held when the loop began, so reassigning
                            ' x inside the loop does not disturb the iteration. Replace removes
                            ' every occurrence of the offending character at once, and later
                            ' visits to the same character change nothing.
                            If (num < "0"c OrElse num > "9"c) AndAlso Not num = "."c Then '"." added for decimal point
                                x = x.Replace(num, String.Empty)
                            End If
                        Next
                    End If
                    M_DGV_DisplayExt.Rows(j).Cells(4).Value = x
                End If

                ' Column 5 gets no separate "-" removal, but the filter below drops minus signs
                ' anyway because they are neither digits nor ".".
                If M_DGV_DisplayExt.Rows(j).Cells(5).Value IsNot Nothing Then
                    Dim x As String = M_DGV_DisplayExt.Rows(j).Cells(5).Value

                    If Not x = Nothing Then
                        'For Numbers with decimal point
                        For Each num As Char In x
                            If (num < "0"c OrElse num > "9"c) AndAlso Not num = "."c Then '"." added for decimal point
                                x = x.Replace(num, String.Empty)
                            End If
                        Next
                    End If
                    M_DGV_DisplayExt.Rows(j).Cells(5).Value = x
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            Dim Conn_STR As OdbcConnection = New OdbcConnection
            Dim Rs As DataTable = New DataTable

            Try
                ' If IntPtr.Size is neither 4 nor 8, Conn_STR stays an empty connection and Open
                ' below throws, which the outer Catch turns into skipping the ledger lookup.
                If IntPtr.Size = 4 Then ' Check if the size of an integer pointer is 4 bytes (32 bits) , then it will be a 32-bit application , otherwise , size will be 8 in 64 bit application (in C# It is checked by 8)
                    Conn_STR = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Conn_STR = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim MyQ1 As String = ""
            MyQ1 = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

            ' Open sits outside the inner Try. The Finally closes the connection even when Fill
            ' throws, and that error then passes to the outer Catch, so no grid rows are updated.
            Conn_STR.Open()
            Try
                Dim adp As OdbcDataAdapter = New OdbcDataAdapter(MyQ1, Conn_STR)
                adp.Fill(Rs)
            Finally
                Conn_STR.Close()
            End Try

            ' Each ledger is compared against every grid row by name in column 1, ignoring case.
            ' Every grid row with a matching name receives the ledger's parent in column 24 and
            ' its primary group in column 25.
            For Each dtRow As DataRow In Rs.Rows
                For i As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                    If LCase(dtRow(0)) = LCase(M_DGV_DisplayExt.Rows(i).Cells(1).Value) Then
                        M_DGV_DisplayExt.Rows(i).Cells(24).Value = dtRow(1)
                        M_DGV_DisplayExt.Rows(i).Cells(25).Value = dtRow(2)

                    End If
                Next
            Next
        Catch ex As Exception
        End Try

        Try

            Dim Conn_STR As OdbcConnection = New OdbcConnection

            Try
                If IntPtr.Size = 4 Then ' Check if the size of an integer pointer is 4 bytes (32 bits) , then it will be a 32-bit application , otherwise , size will be 8 in 64 bit application (in C# It is checked by 8)
                    Conn_STR = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Conn_STR = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim Rs As DataTable = New DataTable
            Dim MyQ1 As String = ""
            ' This one cost-centre table serves four separate passes. Names in columns 9, 13, 17
            ' and 21 are matched, and the parent is written to columns 26, 27, 28 and 29
            ' respectively.
            MyQ1 = "Select $Name,$Parent from AllCostCentre"

            Conn_STR.Open()

            Try
                Dim adp As OdbcDataAdapter = New OdbcDataAdapter(MyQ1, Conn_STR)
                adp.Fill(Rs)
            Finally
                Conn_STR.Close()
            End Try

            Try
                For Each dtRow As DataRow In Rs.Rows
                    For i As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(dtRow(0)) = LCase(M_DGV_DisplayExt.Rows(i).Cells(9).Value) Then
                            M_DGV_DisplayExt.Rows(i).Cells(26).Value = dtRow(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            ' Each pass has its own Try, so an error in one pass still lets the next pass run.
            Try
                For Each dtRow As DataRow In Rs.Rows
                    For i As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(dtRow(0)) = LCase(M_DGV_DisplayExt.Rows(i).Cells(13).Value) Then
                            M_DGV_DisplayExt.Rows(i).Cells(27).Value = dtRow(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            Try
                For Each dtRow As DataRow In Rs.Rows
                    For i As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(dtRow(0)) = LCase(M_DGV_DisplayExt.Rows(i).Cells(17).Value) Then
                            M_DGV_DisplayExt.Rows(i).Cells(28).Value = dtRow(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
            Try
                For Each dtRow As DataRow In Rs.Rows
                    For i As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(dtRow(0)) = LCase(M_DGV_DisplayExt.Rows(i).Cells(21).Value) Then
                            M_DGV_DisplayExt.Rows(i).Cells(29).Value = dtRow(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        Try
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then

            Else
                ' Rows are walked from the last to the first, so removing row k does not shift the
                ' rows still to be visited. A cell holding "" is not Nothing, so such a row is
                ' kept.
                For k As Integer = M_DGV_DisplayExt.Rows.Count - 1 To 0 Step -1
                    If (M_DGV_DisplayExt.Rows(k).Cells(8).Value Is Nothing) And (M_DGV_DisplayExt.Rows(k).Cells(12).Value Is Nothing) And (M_DGV_DisplayExt.Rows(k).Cells(16).Value Is Nothing) Then
                        M_DGV_DisplayExt.Rows.RemoveAt(k)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        ' Unlike the other stages, these alignment calls are not wrapped in a Try.
        M_DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        M_DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Try
            ' A checked box keeps every column. If the grid has fewer than 30 columns,
            ' RemoveAt(29) throws and the Catch skips all of the removals.
            If M_Chk_CostCentre1.Checked = True Then

            Else
                ' Removes columns 29 down to 8 but for 25 and 24, highest first, so each lower index
                ' still points at its original column. Columns 24 and 25 survive and shift to 8 and 9.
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
