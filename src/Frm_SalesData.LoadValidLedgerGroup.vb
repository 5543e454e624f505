' Fetches from the local Tally ODBC server the names of ledgers whose parent is any group in
' DB_PriGrp_List, then loads those names as dropdown choices into one column of a tax grid. Type
' picks the grid: "CGST" for the CGST/SGST grid, "IGST" for the IGST grid. The column of that
' grid's current cell picks which column is refilled and which form-level list gets a copy of the
' names. The progress bar is started first and ended on both the success and the error path.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    Private Sub LoadValidLedgerGroup(Type As String)

        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Builds an OR chain with one test per parent group. For the groups A and O'Neil it gives
        ' "$Parent = 'A' Or $Parent = 'O''Neil' Or ". Quotes are doubled so that an apostrophe in
        ' a name does not end the literal. If the list is empty the string stays Nothing, and the
        ' TrimEnd calls below throw into the Catch.
        Dim strQuerryCriteria As String = Nothing
        For i = 0 To DB_PriGrp_List.Count - 1
            Dim strParent As String = Nothing
            strParent = DB_PriGrp_List.Item(i).ToString()
            strQuerryCriteria = strQuerryCriteria & "$Parent = '" & strParent.Replace("'", "''") & "' Or "
        Next

        Try

            Dim StrQuerry As String = Nothing
            Dim strCols As String = Nothing
            strCols = "$Name as [Name]"
            StrQuerry = "ListofAllLedgers"
            ' Strips the trailing " Or " one character class at a time: space, then r, then O,
            ' then space. Each group test ends in a closing quote, so the trims stop there, for
            ' example "...'A' Or " becomes "...'A'".
            strQuerryCriteria = strQuerryCriteria.TrimEnd(" ")
            strQuerryCriteria = strQuerryCriteria.TrimEnd("r")
            strQuerryCriteria = strQuerryCriteria.TrimEnd("O")
            strQuerryCriteria = strQuerryCriteria.TrimEnd(" ")


            Dim ODCon As OdbcConnection = Nothing
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching the
            ' process bitness is used.
            If IntPtr.Size = 4 Then
                '32-bit 
                ODCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                '64-bit
                ODCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If

            Dim ResultLedger As New List(Of String)

            Dim Str As String = "Select $Name From ListofAllLedgers where " & strQuerryCriteria & ""
            Dim CMD As OdbcCommand = New OdbcCommand(Str)

            Dim RDR As OdbcDataReader = Nothing
            ' Finally closes the reader and the connection even when opening or reading fails. The
            ' exception still reaches the outer Catch, which shows its message.
            Try
                ODCon.Open()
                CMD.Connection = ODCon
                RDR = CMD.ExecuteReader()
                While (RDR.Read())
                    ResultLedger.Add(RDR(0).ToString())
                End While
            Finally
                If RDR IsNot Nothing Then RDR.Close()
                ODCon.Close()
            End Try
            ' For the CGST grid, current column 1 fills lstGST, 2 fills lstCGST, 3 fills lstSGST
            ' and 4 fills lstCess. Column 0 or any other column changes nothing.
            If Type = "CGST" Then
                Dim ColIndex As Integer = 1
                ColIndex = dgv_SegrgatedDataCGSTSGST.CurrentCell.ColumnIndex
                If ColIndex = 0 Then

                ElseIf ColIndex = 1 Then
                    Dim col As New DataGridViewComboBoxCell
                    lstGST.Clear()
                    ' The items of each row's combo cell in the column are replaced with the query
                    ' result. The form list is filled only while j is 0, so it holds one copy of
                    ' the names instead of one per row. A cell that is not a
                    ' DataGridViewComboBoxCell makes CType throw into the Catch.
                    For j = 0 To dgv_SegrgatedDataCGSTSGST.Rows.Count - 1
                        col = CType(dgv_SegrgatedDataCGSTSGST.Rows(j).Cells(ColIndex), DataGridViewComboBoxCell)
                        col.Items.Clear()
                        For x = 0 To ResultLedger.Count - 1
                            col.Items.Add(ResultLedger.Item(x))
                            If j = 0 Then lstGST.Add(ResultLedger.Item(x))
                        Next
                    Next
                ElseIf ColIndex = 2 Then
                    Dim col As New DataGridViewComboBoxCell
                    lstCGST.Clear()
                    For j = 0 To dgv_SegrgatedDataCGSTSGST.Rows.Count - 1
                        col = CType(dgv_SegrgatedDataCGSTSGST.Rows(j).Cells(ColIndex), DataGridViewComboBoxCell)
                        col.Items.Clear()
                        For x = 0 To ResultLedger.Count - 1
                            col.Items.Add(ResultLedger.Item(x))
                            If j = 0 Then lstCGST.Add(ResultLedger.Item(x))
                        Next
                    Next
                ElseIf ColIndex = 3 Then
                    Dim col As New DataGridViewComboBoxCell
                    lstSGST.Clear()
                    For j = 0 To dgv_SegrgatedDataCGSTSGST.Rows.Count - 1
                        col = CType(dgv_SegrgatedDataCGSTSGST.Rows(j).Cells(ColIndex), DataGridViewComboBoxCell)
                        col.Items.Clear()
                        For x = 0 To ResultLedger.Count - 1
                            col.Items.Add(ResultLedger.Item(x))
                            If j = 0 Then lstSGST.Add(ResultLedger.Item(x))
                        Next
                    Next
                ElseIf ColIndex = 4 Then
                    Dim col As New DataGridViewComboBoxCell
                    lstCess.Clear()
                    For j = 0 To dgv_SegrgatedDataCGSTSGST.Rows.Count - 1
                        col = CType(dgv_SegrgatedDataCGSTSGST.Rows(j).Cells(ColIndex), DataGridViewComboBoxCell)
                        col.Items.Clear()
                        For x = 0 To ResultLedger.Count - 1
                            col.Items.Add(ResultLedger.Item(x))
                            If j = 0 Then lstCess.Add(ResultLedger.Item(x))
                        Next
                    Next
                End If
            End If

            ' For the IGST grid, current column 1 fills lstGSTIGST, 2 fills lstIGST and 3 fills
            ' lstIGSTCess. Any other column, or a Type other than "CGST" or "IGST", leaves both
            ' grids unchanged after the query.
            If Type = "IGST" Then
                Dim ColIndex As Integer = 1
                ColIndex = dgv_SegrgatedDataIGST.CurrentCell.ColumnIndex
                If ColIndex = 0 Then

                ElseIf ColIndex = 1 Then
                    Dim col As New DataGridViewComboBoxCell
                    lstGSTIGST.Clear()
                    For j = 0 To dgv_SegrgatedDataIGST.Rows.Count - 1
                        col = CType(dgv_SegrgatedDataIGST.Rows(j).Cells(ColIndex), DataGridViewComboBoxCell)
                        col.Items.Clear()
                        For x = 0 To ResultLedger.Count - 1
                            col.Items.Add(ResultLedger.Item(x))
                            If j = 0 Then lstGSTIGST.Add(ResultLedger.Item(x))
                        Next
                    Next
                ElseIf ColIndex = 2 Then
                    Dim col As New DataGridViewComboBoxCell
                    lstIGST.Clear()
                    For j = 0 To dgv_SegrgatedDataIGST.Rows.Count - 1
                        col = CType(dgv_SegrgatedDataIGST.Rows(j).Cells(ColIndex), DataGridViewComboBoxCell)
                        col.Items.Clear()
                        For x = 0 To ResultLedger.Count - 1
                            col.Items.Add(ResultLedger.Item(x))
                            If j = 0 Then lstIGST.Add(ResultLedger.Item(x))
                        Next
                    Next
                ElseIf ColIndex = 3 Then
                    Dim col As New DataGridViewComboBoxCell
                    lstIGSTCess.Clear()
                    For j = 0 To dgv_SegrgatedDataIGST.Rows.Count - 1
                        col = CType(dgv_SegrgatedDataIGST.Rows(j).Cells(ColIndex), DataGridViewComboBoxCell)
                        col.Items.Clear()
                        For x = 0 To ResultLedger.Count - 1
                            col.Items.Add(ResultLedger.Item(x))
                            If j = 0 Then lstIGSTCess.Add(ResultLedger.Item(x))
                        Next
                    Next
                End If
            End If

            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

        ' This call runs after both the success path and the Catch path, so EndProgressBar is
        ' reached twice whenever the method returns.
        EndProgressBar()
    End Sub

End Class
