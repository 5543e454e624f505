' Tidies and enriches the rows already loaded into the M_DGV_DisplayExt grid, addressing every
' cell by a fixed column index. It first reduces the two amount columns to digits and dots. It
' then reads the ledger and cost-centre master lists through ODBC and copies each match's parent
' (and the ledger's primary group) into columns 24 to 29. Unless results are shown column-wise,
' rows with no value in columns 8, 12 and 16 are then dropped. Last, when M_Chk_CostCentre1 is
' unchecked, the cost-centre columns are removed. Each stage sits in its own Try, so a failure in
' one stage does not stop the later ones.
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCERGROUP
Imports ADODB
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects the grid to hold at least 30 columns, because cells 4 to 29 are read or written by
    ''' index, and columns are removed only in the final step.
    ''' </summary>
    Private Sub Optimise_Code8()
        ' Any exception here ends the amount cleanup for the remaining rows and is reported.
        Try
            'start Optimization
            '08.03.2025
            For S As Integer = 0 To M_DGV_DisplayExt.Rows.Count - 1
                If M_DGV_DisplayExt.Rows(S).Cells(4).Value IsNot Nothing Then
                    ' Minus signs are dropped first, so an amount keeps only its magnitude and
                    ' loses any sign.
                    M_DGV_DisplayExt.Rows(S).Cells(4).Value = M_DGV_DisplayExt.Rows(S).Cells(4).Value.ToString().Replace("-", "")
                    Dim F1 As String = M_DGV_DisplayExt.Rows(S).Cells(4).Value
                    If F1 <> vbNullString Then
                        ' For Each walks the string F1 held when the loop began, so reassigning F1
                        ' inside the loop does not disturb the enumeration. Replace removes every
                        ' occurrence of a character at once, so later repeats of that character
                        ' change nothing. For example, "1,234.50 Dr" becomes "1234.50".
                        For Each c As Char In F1
                            Select Case c
                                Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                    Exit Select
                                Case Else
                                    F1 = F1.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    ' The stripped text is written back as a string, even when nothing is left.
                    M_DGV_DisplayExt.Rows(S).Cells(4).Value = F1
                End If

                If M_DGV_DisplayExt.Rows(S).Cells(5).Value IsNot Nothing Then
                    ' Unlike column 4, the value is converted to String without ToString. A DBNull
                    ' value cannot be converted this way and throws, which through the outer Catch
                    ' leaves the remaining rows uncleaned.
                    Dim A1 As String = M_DGV_DisplayExt.Rows(S).Cells(5).Value
                    If A1 <> vbNullString Then
                        ' Uses the same filter as column 4: only digits and dots survive, so '-'
                        ' and ',' are removed here too.
                        For Each c As Char In A1
                            Select Case c
                                Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                    Exit Select
                                Case Else
                                    A1 = A1.Replace(c, String.Empty)
                            End Select
                        Next
                    End If
                    M_DGV_DisplayExt.Rows(S).Cells(5).Value = A1
                End If
            Next
            'End Optimization
            '08.03.2025

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Try
            '-----------------------Parent Adding in Display Pop-up Module.
            Dim ODBC As New OdbcConnection
            Dim dta As Data.DataTable = New Data.DataTable
            Dim Str As String
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN is chosen to
                ' match, because ODBC data sources are registered separately for each bitness.
                If IntPtr.Size = 4 Then
                    ODBC = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ODBC = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Str = ""
            ' Reads the name, parent and primary group of every ledger.
            Str = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
            ' Open is outside the inner Try. If it fails, the outer Catch reports the error and
            ' the whole ledger lookup is skipped. Finally closes the connection even when Fill
            ' throws.
            ODBC.Open()
            Try
                Dim Da As New Odbc.OdbcDataAdapter(Str, ODBC)
                Da.Fill(dta)
            Finally
                ODBC.Close()
            End Try

            ' Every ledger is compared with every grid row, case-insensitively, on the name in
            ' column 1. Each matching row gets the ledger's parent in column 24 and its primary
            ' group in column 25. Rows with no match keep whatever those cells already held.
            For Each ro As DataRow In dta.Rows
                For KO As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                    If LCase(ro.Item(0)) = LCase(M_DGV_DisplayExt.Rows(KO).Cells(1).Value) Then
                        M_DGV_DisplayExt.Rows(KO).Cells(24).Value = ro.Item(1)
                        M_DGV_DisplayExt.Rows(KO).Cells(25).Value = ro.Item(2)
                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Try

            Dim ODBC As New OdbcConnection
            Try
                If IntPtr.Size = 4 Then
                    ODBC = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ODBC = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            'Cost Centre
            Dim dt As Data.DataTable = New Data.DataTable
            Dim Str As String
            Str = ""
            ' Reads the name and parent of every cost centre once; the single table is reused by
            ' the four passes below.
            Str = "Select $Name,$Parent from AllCostCentre"
            ODBC.Open()
            Try
                Dim Da As New Odbc.OdbcDataAdapter(Str, ODBC)
                Da.Fill(dt)
            Finally
                ODBC.Close()
            End Try
            ' Each of the four passes maps one name column to one parent column: 9 to 26, 13 to
            ' 27, 17 to 28 and 21 to 29. Each pass has its own empty Catch, so an error in one
            ' pass is silently skipped and the next pass still runs.
            Try
                For Each row As DataRow In dt.Rows
                    For JJ As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(row.Item(0)) = LCase(M_DGV_DisplayExt.Rows(JJ).Cells(9).Value) Then
                            M_DGV_DisplayExt.Rows(JJ).Cells(26).Value = row.Item(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
            Try
                For Each row As DataRow In dt.Rows
                    For JJ As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(row.Item(0)) = LCase(M_DGV_DisplayExt.Rows(JJ).Cells(13).Value) Then
                            M_DGV_DisplayExt.Rows(JJ).Cells(27).Value = row.Item(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
            Try
                For Each row As DataRow In dt.Rows
                    For JJ As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(row.Item(0)) = LCase(M_DGV_DisplayExt.Rows(JJ).Cells(17).Value) Then
                            M_DGV_DisplayExt.Rows(JJ).Cells(28).Value = row.Item(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
            Try
                For Each row As DataRow In dt.Rows
                    For JJ As Integer = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(row.Item(0)) = LCase(M_DGV_DisplayExt.Rows(JJ).Cells(21).Value) Then
                            M_DGV_DisplayExt.Rows(JJ).Cells(29).Value = row.Item(1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Try
            ' In column-wise mode no rows are removed.
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
            Else
                ' Walks backwards so that RemoveAt does not shift rows that are still to be
                ' checked. A row is dropped only when cells 8, 12 and 16 are all Nothing, so a row
                ' with only cell 16 set stays.
                For J As Integer = M_DGV_DisplayExt.Rows.Count - 1 To 0 Step -1
                    If M_DGV_DisplayExt.Rows(J).Cells(8).Value Is Nothing And M_DGV_DisplayExt.Rows(J).Cells(12).Value Is Nothing And M_DGV_DisplayExt.Rows(J).Cells(16).Value Is Nothing Then
                        M_DGV_DisplayExt.Rows.RemoveAt(J)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        ' Alignment is set after the cleanup, on the two amount columns that now hold only digits
        ' and dots.
        M_DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        M_DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Try
            Try
                ' When the box is checked, all columns stay, including the parent columns 24 to
                ' 29.
                If M_Chk_CostCentre1.Checked = True Then
                Else
                    ' Columns go from the highest index down so each RemoveAt still hits its
                    ' intended column. This drops columns 8 through 23 and 26 through 29 and shifts
                    ' 24 and 25 down to 8 and 9. It must stay last, since every earlier step
                    ' addresses cells by fixed index.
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
        Catch ex As Exception
        End Try
    End Sub
End Class
