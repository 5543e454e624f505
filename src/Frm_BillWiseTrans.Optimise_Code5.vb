' Looks up each grid row's ledger in a ledger list read over ODBC and writes its parent and
' primary group into grid columns 68 and 69, when either month-wise group checkbox is ticked. It
' then strips the amount text in columns 4 and 5 down to digits and dots and right-aligns both
' columns. The lookup runs first, and each part has its own error handler, so a failed query still
' leaves the amounts cleaned.
Imports System.Data.Odbc


Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_Mon_PriGrp As CheckBox
    Friend WithEvents DGV_DisplayMonthWise As DataGridView

    Private Sub Optimise_Code5()

        ''''' Code to Fill Parent & Primary group.
        If Chk_Mon_Parent.Checked = True Or Chk_Mon_PriGrp.Checked = True Then
            Try
                Dim Con As OdbcConnection = New OdbcConnection
                Dim TScripts As String
                Dim tbl_Company As New DataTable
                Try
                    ' The data source name is picked by process bitness; if the pointer size were
                    ' neither 4 nor 8, the connection would have no connection string, Open would
                    ' throw, and the outer handler would silently skip the group fill.
                    If IntPtr.Size = 4 Then ''32bit
                        Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then ''64bit
                        Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try
                TScripts = ""
                TScripts = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                Con.Open()
                Try
                    Dim Tadaptr As OdbcDataAdapter = New OdbcDataAdapter(TScripts, Con)
                    Tadaptr.Fill(tbl_Company)
                Finally
                    Con.Close()
                End Try

                ' Every ledger is compared with every grid row, case-insensitively, on the name in
                ' column 1; both group columns are written whichever checkbox is ticked, and a
                ' later ledger with the same name overwrites an earlier match.
                For Each rows As DataRow In tbl_Company.Rows
                    For i As Integer = 0 To DGV_DisplayMonthWise.RowCount - 1
                        If LCase(rows(0)) = LCase(DGV_DisplayMonthWise.Rows(i).Cells(1).Value) Then
                            DGV_DisplayMonthWise.Rows(i).Cells(68).Value = rows(1)
                            DGV_DisplayMonthWise.Rows(i).Cells(69).Value = rows(2)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try
        End If

        Try
            For i As Integer = 0 To DGV_DisplayMonthWise.Rows.Count - 1

                If DGV_DisplayMonthWise.Rows(i).Cells(4).Value Is Nothing Then
                Else
                    DGV_DisplayMonthWise.Rows(i).Cells(4).Value = DGV_DisplayMonthWise.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                    Dim Str As String = DGV_DisplayMonthWise.Rows(i).Cells(4).Value
                    ' In Visual Basic an empty string also equals Nothing, so empty cells are
                    ' written back unchanged.
                    If Str = Nothing Then
                    Else
                        ' For Each walks the original string while Replace drops every copy of
                        ' each unwanted character, so "1,234.50 Dr" becomes "1234.50"; minus signs
                        ' are removed too, leaving only the magnitude.
                        For Each c As Char In Str
                            Select Case c
                                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."

                                Case Else
                                    Str = Str.Replace(c, String.Empty)

                            End Select
                        Next
                    End If
                    DGV_DisplayMonthWise.Rows(i).Cells(4).Value = Str
                End If


                If DGV_DisplayMonthWise.Rows(i).Cells(5).Value Is Nothing Then
                Else
                    Dim Str As String = DGV_DisplayMonthWise.Rows(i).Cells(5).Value
                    If Str = Nothing Then
                    Else
                        For Each c As Char In Str
                            Select Case c
                                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."

                                Case Else
                                    Str = Str.Replace(c, String.Empty)

                            End Select
                        Next
                    End If
                    DGV_DisplayMonthWise.Rows(i).Cells(5).Value = Str
                End If

            Next
        Catch ex As Exception

        End Try
        ' Alignment is set even if the cleanup loop stopped on an error.
        DGV_DisplayMonthWise.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DGV_DisplayMonthWise.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

    End Sub

End Class
