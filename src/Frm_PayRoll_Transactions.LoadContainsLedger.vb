' Searches Tally ledger names over ODBC for the text the user typed and lists the matches in a
' checklist; it also tidies the active Excel sheet by deleting empty rows and header-only columns.
' LoadContainsLedger picks the ODBC data source by process bitness and builds a query from the
' search text and an optional primary group. It then loads the results into a DataTable and copies
' qualifying names into Chk_Containing, keeping the trimmed text in the form-level field
' ContainsLedger. The sheet routines call EndPrb or leave progress handling to their callers.
Imports System.Data.Odbc
Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes every wholly empty row of the active sheet, walking upward from the last used row so
    ''' that deleting a row never shifts an unchecked row into an index already passed.
    ''' </summary>
    Private Sub EmpRow()
        Try
            Dim rno, Columnnumber As Long

            ' The last used row is the used range's first row plus its row count minus one; a used
            ' range starting at row 3 with 10 rows gives 12.
            rno = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            For Columnnumber = rno To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(Columnnumber)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(Columnnumber).entirerow.delete
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' EndPrb runs whether the loop finishes or throws, so the progress display always
            ' ends.
            EndPrb()
        Catch ex As Exception
            EndPrb()
        End Try
    End Sub
    Private Sub LoadContainsLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Blank or whitespace-only input stops here before the progress bar starts and before the
        ' checklist is cleared.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        STartProgressBar()
        ' Old matches are removed first; if neither radio button is checked, the list stays empty.
        Chk_Containing.Items.Clear()
        If Rb_All_Ledgers.Checked Then
            Try
                Dim Con As New OdbcConnection
                Dim Table As New DataTable
                Dim PrimaryGroup As String
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which selects
                    ' the matching Tally DSN.
                    If IntPtr.Size = 4 Then Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") Else If IntPtr.Size = 8 Then Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                Catch ex As Exception
                End Try

                Dim Str As String = ""

                ContainsLedger = Trim(Txt_Containing.Text)

                If Chk_PrimaryGroup.Checked Then
                    PrimaryGroup = Nothing
                    ' A group must be selected here, or the outer Catch reports the error and ends
                    ' the search.
                    PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString
                    If PrimaryGroup = "All" Then
                        ' Single quotes in the search text are doubled so that a name such as an
                        ' apostrophe-bearing ledger stays inside the literal; "All" drops the
                        ' group filter.
                        Str = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "'"
                    Else
                        Str = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "' And $_PrimaryGroup = '" & PrimaryGroup & "'"
                    End If
                Else
                    Str = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "'"
                End If

                Dim Adp As OdbcDataAdapter

                ' Finally closes the connection even when Fill throws; the exception then reaches
                ' the outer Catch and is shown to the user.
                Con.Open()
                Try
                    Adp = New OdbcDataAdapter(Str, Con)
                    Adp.Fill(Table)
                Finally
                    Con.Close()
                End Try
                ' Each name is added once, skipping names already listed, empty values and any
                ' name containing "Profit & Loss A/c".
                For Each row As DataRow In Table.Rows
                    If Chk_Containing.Items.Contains(row(0)) Then
                    ElseIf row(0) = Nothing Then
                    Else
                        If row(0).ToString.Contains("Profit & Loss A/c") Then
                        Else
                            Chk_Containing.Items.Add(row(0))
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        ElseIf Rb_Exp_Ledgers.Checked Then
            Try
                Dim Con As New OdbcConnection
                Dim Table As New DataTable
                Dim PrimaryGroup As String
                Try
                    If IntPtr.Size = 4 Then Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") Else If IntPtr.Size = 8 Then Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                Catch ex As Exception
                End Try

                Dim Str As String = ""

                ContainsLedger = Trim(Txt_Containing.Text)

                If Chk_PrimaryGroup.Checked Then
                    PrimaryGroup = Nothing
                    PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString
                    If PrimaryGroup = "All" Then
                        Str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "'"
                    Else
                        Str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "' And $_PrimaryGroup = '" & PrimaryGroup & "'"
                    End If
                Else
                    Str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "'"
                End If

                Dim Adp As OdbcDataAdapter

                Con.Open()
                Try
                    Adp = New OdbcDataAdapter(Str, Con)
                    Adp.Fill(Table)
                Finally
                    Con.Close()
                End Try
                For Each row As DataRow In Table.Rows
                    If Chk_Containing.Items.Contains(row(0)) Then
                    ElseIf row(0) = Nothing Then
                    Else
                        If row(0).ToString.Contains("Profit & Loss A/c") Then
                        Else
                            Chk_Containing.Items.Add(row(0))
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
        ' Both branches catch their own errors, so the progress bar is ended even after an error
        ' message.
        EndProgressBar()
    End Sub
    ''' <summary>
    ''' Deletes columns whose only non-empty cell is in row 1, working right to left so that
    ''' deletions do not shift unchecked columns; any error is silently ignored.
    ''' </summary>
    Private Sub Delete_EmpCol()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim rno, Columnnumber As Long

            ' The loop treats the used range's column count as the last column index; with 8 used
            ' columns it checks columns 8 down to 1.
            rno = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For Columnnumber = rno To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Columnnumber)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, Columnnumber).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Columnnumber).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
