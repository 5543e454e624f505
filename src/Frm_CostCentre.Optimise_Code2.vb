' Post-processes the rows already loaded into the M_DGV_DisplayExt grid, in a single routine whose
' steps run in a fixed order and address cells and columns by fixed index. It first reduces the
' amount text in cells 4 and 5 to digits and dots. It then reads ledger and cost-centre lists
' through the Tally ODBC driver and copies each matching entry's parent data into columns 24 to
' 29. Unless results are shown column-wise, it then deletes rows that have nothing in cells 8, 12
' and 16, and finally removes the detail columns when M_Chk_CostCentre1 is unchecked. Each stage
' sits in its own Try that swallows errors, so a failing stage leaves its cells unchanged and the
' next stage still runs.
Imports System.Runtime.InteropServices
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports Microsoft.Office.Interop


Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must run after the grid has been filled, because every step reads cells by number. Column
    ''' removal is kept last because it shifts the indexes that the lookups and the row-removal test
    ''' depend on.
    ''' </summary>
    Private Sub Optimise_Code2()
        ' One Try spans the whole cleaning loop. An exception on any row, such as a cell value
        ' that cannot convert to String, stops cleaning for that row and every row after it.
        Try
            Dim M_RowCntr As Integer
            ''removing - in credit and debit

            For M_RowCntr = 0 To M_DGV_DisplayExt.Rows.Count - 1
                If M_DGV_DisplayExt.Rows(M_RowCntr).Cells(4).Value IsNot Nothing Then
                    ' The minus sign is stripped first, so the amount is stored unsigned. For
                    ' example, "-1,250.00" becomes "1,250.00", and the character filter below then
                    ' turns it into "1250.00".
                    M_DGV_DisplayExt.Rows(M_RowCntr).Cells(4).Value = M_DGV_DisplayExt.Rows(M_RowCntr).Cells(4).Value.ToString.Replace("-", "")
                    Dim stringText As String = M_DGV_DisplayExt.Rows(M_RowCntr).Cells(4).Value
                    If stringText <> vbNullString Then
                        ' For Each walks the string as it was before the loop, so reassigning
                        ' stringText inside it is allowed. Each Replace removes every copy of an
                        ' offending character at once, so later visits to the same character
                        ' change nothing.
                        For Each ch As Char In stringText
                            ' Check if the character is not a digit
                            If Not (ch >= "0"c AndAlso ch <= "9"c) AndAlso ch <> "."c Then
                                ' Remove the character if it's not a digit
                                stringText = stringText.Replace(ch, String.Empty)
                            End If
                        Next
                    End If
                    M_DGV_DisplayExt.Rows(M_RowCntr).Cells(4).Value = stringText
                End If
                ' Cell 5 has no separate minus-sign step, but the filter still drops "-" because
                ' it is neither a digit nor a dot.
                If M_DGV_DisplayExt.Rows(M_RowCntr).Cells(5).Value IsNot Nothing Then
                    Dim stringText1 As String = M_DGV_DisplayExt.Rows(M_RowCntr).Cells(5).Value
                    If stringText1 <> vbNullString Then
                        For Each ch As Char In stringText1
                            ' Check if the character is not a digit
                            If Not (ch >= "0"c AndAlso ch <= "9"c) AndAlso ch <> "."c Then
                                ' Remove the character if it's not a digit
                                stringText1 = stringText1.Replace(ch, String.Empty)
                            End If
                        Next
                    End If
                    M_DGV_DisplayExt.Rows(M_RowCntr).Cells(5).Value = stringText1
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            ' A fresh connection is built for this block. The DSN is picked by process bitness:
            ' IntPtr.Size 4 means a 32-bit process and 8 a 64-bit one, and both use port 9000 on
            ' the local machine.
            Dim M_COM_DATACmd As New Odbc.OdbcConnection
            Dim M_COM_DATADt As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    M_COM_DATACmd = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    M_COM_DATACmd = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim M_COM_DATAQue As String = ""
            M_COM_DATAQue = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
            Try
                ' Finally closes the connection even when Open or Fill throws. The error then
                ' falls to the outer Catch, and no ledger data is applied.
                M_COM_DATACmd.Open()
                Dim M_COM_DATADa As New Odbc.OdbcDataAdapter(M_COM_DATAQue, M_COM_DATACmd)
                M_COM_DATADa.Fill(M_COM_DATADt)
            Finally
                M_COM_DATACmd.Close()
            End Try

            Dim iEN2 As System.Collections.IEnumerator
            Dim iDR2 As System.Data.DataRow
            iEN2 = M_COM_DATADt.Rows.GetEnumerator
            Dim iRW2 As Integer
            ' Every ledger is compared with every grid row, so the work grows with ledgers times
            ' rows. The match on cell 1 ignores case. Column 1 of the result (parent) goes to cell
            ' 24 and column 2 (primary group) to cell 25. If two ledgers match the same row, the
            ' later one's values are kept.
            While (iEN2.MoveNext())
                iDR2 = iEN2.Current
                For iRW2 = 0 To M_DGV_DisplayExt.RowCount - 1
                    If LCase(iDR2.Item(0)) = LCase(M_DGV_DisplayExt.Rows(iRW2).Cells(1).Value) Then
                        M_DGV_DisplayExt.Rows(iRW2).Cells(24).Value = iDR2.Item(1)
                        M_DGV_DisplayExt.Rows(iRW2).Cells(25).Value = iDR2.Item(2)
                    End If
                Next
            End While
        Catch ex As Exception
        End Try
        'Optimise Cost Center
        Try
            Dim M_COM_DATACmd As New Odbc.OdbcConnection
            Try
                If IntPtr.Size = 4 Then
                    M_COM_DATACmd = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    M_COM_DATACmd = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' The cost-centre list of names and parents is fetched once and reused by all four
            ' lookup passes below.
            Dim M_CC_DataTbl As New DataTable
            Dim M_QuryCc As String = ""
            M_QuryCc = "Select $Name,$Parent from AllCostCentre"
            Try
                M_COM_DATACmd.Open()
                Dim M_COM_DATADa As New Odbc.OdbcDataAdapter(M_QuryCc, M_COM_DATACmd)
                M_COM_DATADa.Fill(M_CC_DataTbl)
            Finally
                M_COM_DATACmd.Close()
            End Try

            ' Four passes follow, pairing source cells 9, 13, 17 and 21 with target cells 26, 27,
            ' 28 and 29. Each pass has its own Try, so an error in one pass does not stop the
            ' others.
            Try
                Dim iEN2 As System.Collections.IEnumerator
                Dim iDR2 As System.Data.DataRow
                iEN2 = M_CC_DataTbl.Rows.GetEnumerator
                Dim iRW2 As Integer
                While (iEN2.MoveNext())
                    iDR2 = iEN2.Current
                    For iRW2 = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(iDR2.Item(0)) = LCase(M_DGV_DisplayExt.Rows(iRW2).Cells(9).Value) Then
                            M_DGV_DisplayExt.Rows(iRW2).Cells(26).Value = iDR2.Item(1)
                        End If
                    Next
                End While
            Catch ex As Exception
            End Try
            Try
                Dim iEN22 As System.Collections.IEnumerator
                Dim iDR22 As System.Data.DataRow
                iEN22 = M_CC_DataTbl.Rows.GetEnumerator
                Dim iRW22 As Integer
                While (iEN22.MoveNext())
                    iDR22 = iEN22.Current
                    For iRW22 = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(iDR22.Item(0)) = LCase(M_DGV_DisplayExt.Rows(iRW22).Cells(13).Value) Then
                            M_DGV_DisplayExt.Rows(iRW22).Cells(27).Value = iDR22.Item(1)
                        End If
                    Next
                End While
            Catch ex As Exception
            End Try
            Try
                Dim iEN222 As System.Collections.IEnumerator
                Dim iDR222 As System.Data.DataRow
                iEN222 = M_CC_DataTbl.Rows.GetEnumerator
                Dim iRW222 As Integer
                While (iEN222.MoveNext())
                    iDR222 = iEN222.Current
                    For iRW222 = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(iDR222.Item(0)) = LCase(M_DGV_DisplayExt.Rows(iRW222).Cells(17).Value) Then
                            M_DGV_DisplayExt.Rows(iRW222).Cells(28).Value = iDR222.Item(1)
                        End If
                    Next
                End While
            Catch ex As Exception
            End Try
            Try
                Dim iEN2222 As System.Collections.IEnumerator
                Dim iDR2222 As System.Data.DataRow
                iEN2222 = M_CC_DataTbl.Rows.GetEnumerator
                Dim iRW2222 As Integer
                While (iEN2222.MoveNext())
                    iDR2222 = iEN2222.Current
                    For iRW2222 = 0 To M_DGV_DisplayExt.RowCount - 1
                        If LCase(iDR2222.Item(0)) = LCase(M_DGV_DisplayExt.Rows(iRW2222).Cells(21).Value) Then
                            M_DGV_DisplayExt.Rows(iRW2222).Cells(29).Value = iDR2222.Item(1)
                        End If
                    Next
                End While
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        ''REMOVING BILL-WISE WHERE PARTICULAR AND AMOUNT IS EMPTY 
        Try
            ' Rows are removed only when the display mode is not "Column-Wise". In that mode every
            ' row is kept.
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
            Else
                Dim M_RowCntrRemov As Integer
                ' Walking from the last row to the first keeps the indexes of rows not yet visited
                ' valid after each RemoveAt. A row is removed only if cells 8, 12 and 16 are all
                ' Nothing, so an empty string counts as content.
                For M_RowCntrRemov = M_DGV_DisplayExt.Rows.Count - 1 To 0 Step -1
                    If (M_DGV_DisplayExt.Rows(M_RowCntrRemov).Cells(8).Value Is Nothing) And (M_DGV_DisplayExt.Rows(M_RowCntrRemov).Cells(12).Value Is Nothing) And (M_DGV_DisplayExt.Rows(M_RowCntrRemov).Cells(16).Value Is Nothing) Then
                        M_DGV_DisplayExt.Rows.RemoveAt(M_RowCntrRemov)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        ' Columns 4 and 5 now hold the cleaned numeric text, so they are right-aligned like
        ' numbers.
        M_DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        M_DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Try
            Try
                ' When the box is checked, every column stays, including the cost-centre parents
                ' written to 26 to 29. Columns are removed only when it is unchecked.
                If M_Chk_CostCentre1.Checked = True Then
                Else
                    ' Columns are removed from the highest index down, so each index still points
                    ' at the original column. This removes 8 through 23 and 26 through 29, which is
                    ' 20 columns. Columns 24 and 25 shift down to 8 and 9. If one removal throws, the
                    ' rest are skipped.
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
