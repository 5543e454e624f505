' Fills the form's ledger checklist from a local ODBC data source, with one loader per account
' category. Each loader clears the list, queries ledgers by primary group, name or closing
' balance, and adds each distinct non-null name. Every loader runs between STartProgressBar and
' EndProgressBar and turns any failure into a warning box, so the list is left empty or partly
' filled instead of the error escaping the form. The other helpers write an XML string to a file
' under pfFolderPath with its UDF-tagged lines removed, turn two-digit month numbers into short
' names, release COM objects, and delete blank rows from the active Excel sheet.
Imports System.Data.Odbc
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists ledgers whose primary group is Direct Expenses or Indirect Expenses. The list is
    ''' cleared first, so each call replaces whatever an earlier loader put there.
    ''' </summary>
    Private Sub LoadLedgerNamesAsPerExpenses()
        Chk_SelectLedger.Items.Clear()
        STartProgressBar()
        Try
            Dim TallyConnection As New OdbcConnection()
            Dim table0 As New DataTable
            Try
                ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit process and 8
                ' in a 64-bit one, and each gets its own DSN. Any other size leaves the connection
                ' with no connection string, so Open below throws into the outer handler.
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sql_remote As String = ""
            sql_remote = ""
            sql_remote = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""Direct Expenses"" Or $_PrimaryGroup = ""Indirect Expenses"""
            ' Open sits outside the inner Try, so a failed open skips Close and goes straight to
            ' the warning. Once the connection is open, the Finally closes it even if Fill throws.
            TallyConnection.Open()
            Try
                Dim Command0 As New OdbcDataAdapter(sql_remote, TallyConnection)
                Command0.Fill(table0)
            Finally
                TallyConnection.Close()
            End Try
            ' Items.Contains drops names already added, and null or Nothing-equal values are
            ' skipped, so a name returned twice appears once in the checklist.
            For Each row As DataRow In table0.Rows
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                ElseIf IsDBNull(row(0)) OrElse row(0) = Nothing Then
                Else
                    Chk_SelectLedger.Items.Add(row(0))
                End If
            Next

        Catch ex As Exception
            ' After the message is shown, EndProgressBar below still runs because it sits after
            ' the handler.
            MessageBox.Show("Could not load the ledger names: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Follows the same flow as the expense loader, filtered to the Direct Incomes and Indirect
    ''' Incomes primary groups.
    ''' </summary>
    Private Sub LoadLedgerNamesAsPerIncomes()
        Chk_SelectLedger.Items.Clear()
        STartProgressBar()
        Try
            Dim TallyConnection As New OdbcConnection()
            Dim table0 As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sql_remote As String = ""
            sql_remote = ""
            sql_remote = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""Direct Incomes"" Or $_PrimaryGroup = ""Indirect Incomes"""
            TallyConnection.Open()
            Try
                Dim Command0 As New OdbcDataAdapter(sql_remote, TallyConnection)
                Command0.Fill(table0)
            Finally
                TallyConnection.Close()
            End Try
            For Each row As DataRow In table0.Rows
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                ElseIf IsDBNull(row(0)) OrElse row(0) = Nothing Then
                Else
                    Chk_SelectLedger.Items.Add(row(0))
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Could not load the ledger names: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Lists Sundry Debtors ledgers that pass two balance checks: the query's $_ClosingBalance &gt;
    ''' 0 condition and the text test in the loop below.
    ''' </summary>
    Private Sub LoadLedgerNamesAsPerAdvancesForCustomer()
        Chk_SelectLedger.Items.Clear()
        STartProgressBar()
        Try
            Dim TallyConnection As New OdbcConnection()
            Dim table0 As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sql_remote As String = ""
            sql_remote = ""
            ' Two columns are selected so that row(1) carries the closing balance for the second
            ' filter in the loop.
            sql_remote = "Select $Name as [Name], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And $_ClosingBalance > 0"
            TallyConnection.Open()
            Try
                Dim Command0 As New OdbcDataAdapter(sql_remote, TallyConnection)
                Command0.Fill(table0)
            Finally
                TallyConnection.Close()
            End Try
            For Each row As DataRow In table0.Rows
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                ElseIf IsDBNull(row(0)) OrElse row(0) = Nothing Then
                Else
                    ' A name is added only when the balance text has no minus sign. A balance
                    ' reading "1500.00" is added, while a row whose text reads "-1500.00" is
                    ' skipped even though the query returned it.
                    If row(1).ToString.Contains("-") Then
                    Else
                        Chk_SelectLedger.Items.Add(row(0))
                    End If

                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Could not load the ledger names: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Mirrors the debtor loader for Sundry Creditors, with the query keeping only closing balances
    ''' below zero.
    ''' </summary>
    Private Sub LoadLedgerNamesAsPerAdvancesForSuppliers()
        Chk_SelectLedger.Items.Clear()
        STartProgressBar()
        Try
            Dim TallyConnection As New OdbcConnection()
            Dim table0 As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sql_remote As String = ""
            sql_remote = ""
            sql_remote = "Select $Name as [Name], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Creditors' And $_ClosingBalance < 0"
            TallyConnection.Open()
            Try
                Dim Command0 As New OdbcDataAdapter(sql_remote, TallyConnection)
                Command0.Fill(table0)
            Finally
                TallyConnection.Close()
            End Try
            For Each row As DataRow In table0.Rows
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                ElseIf IsDBNull(row(0)) OrElse row(0) = Nothing Then
                Else
                    ' Here the test is inverted: a name is added only when the balance text
                    ' contains a minus sign. So "-2000.00" is kept and "2000.00" is dropped.
                    If row(1).ToString.Contains("-") Then
                        Chk_SelectLedger.Items.Add(row(0))
                    End If
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Could not load the ledger names: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Selects by name rather than by group. A ledger qualifies only when its name contains both
    ''' "staff" and "advance" and its closing balance is above zero.
    ''' </summary>
    Private Sub LoadLedgerNamesAsStaffAdvances()
        Chk_SelectLedger.Items.Clear()
        STartProgressBar()
        Try
            Dim TallyConnection As New OdbcConnection()
            Dim table0 As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sql_remote As String = ""
            sql_remote = ""
            sql_remote = "Select $Name As [Name] From ListofAllLedgers Where ($Name Contains 'staff' And $Name Contains 'advance') And $_ClosingBalance > 0"
            TallyConnection.Open()
            Try
                Dim Command0 As New OdbcDataAdapter(sql_remote, TallyConnection)
                Command0.Fill(table0)
            Finally
                TallyConnection.Close()
            End Try
            For Each row As DataRow In table0.Rows
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                ElseIf IsDBNull(row(0)) OrElse row(0) = Nothing Then
                Else
                    Chk_SelectLedger.Items.Add(row(0))
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Could not load the ledger names: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Lists ledgers in the Sales Accounts primary group, using the same connection, duplicate
    ''' filtering and error handling as the other loaders.
    ''' </summary>
    Private Sub LoadLedgerNamesAsPerSalesAccount()
        Chk_SelectLedger.Items.Clear()
        STartProgressBar()
        Try
            Dim TallyConnection As New OdbcConnection()
            Dim table0 As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sql_remote As String = ""
            sql_remote = ""
            sql_remote = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""Sales Accounts"""
            TallyConnection.Open()
            Try
                Dim Command0 As New OdbcDataAdapter(sql_remote, TallyConnection)
                Command0.Fill(table0)
            Finally
                TallyConnection.Close()
            End Try
            For Each row As DataRow In table0.Rows
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                ElseIf IsDBNull(row(0)) OrElse row(0) = Nothing Then
                Else
                    Chk_SelectLedger.Items.Add(row(0))
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Could not load the ledger names: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Lists ledgers in the Purchase Accounts primary group with the shared loader flow.
    ''' </summary>
    Private Sub LoadLedgerNamesAsPerPurchaseAccount()
        Chk_SelectLedger.Items.Clear()
        STartProgressBar()
        Try
            Dim TallyConnection As New OdbcConnection()
            Dim table0 As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sql_remote As String = ""
            sql_remote = ""
            sql_remote = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""Purchase Accounts"""
            TallyConnection.Open()
            Try
                Dim Command0 As New OdbcDataAdapter(sql_remote, TallyConnection)
                Command0.Fill(table0)
            Finally
                TallyConnection.Close()
            End Try
            For Each row As DataRow In table0.Rows
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                ElseIf IsDBNull(row(0)) OrElse row(0) = Nothing Then
                Else
                    Chk_SelectLedger.Items.Add(row(0))
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Could not load the ledger names: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()
    End Sub

    Private Sub LoadLedgerNamesAsPerCashInHand()
        Chk_SelectLedger.Items.Clear()
        STartProgressBar()
        Try
            Dim TallyConnection As New OdbcConnection()
            Dim table0 As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sql_remote As String = ""
            sql_remote = ""
            ' Both spellings of the cash group are matched, so its ledgers appear whichever form
            ' the data source stores.
            sql_remote = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""CashInHand"" Or $_PrimaryGroup = ""Cash-In-Hand"""
            TallyConnection.Open()
            Try
                Dim Command0 As New OdbcDataAdapter(sql_remote, TallyConnection)
                Command0.Fill(table0)
            Finally
                TallyConnection.Close()
            End Try
            For Each row As DataRow In table0.Rows
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                ElseIf IsDBNull(row(0)) OrElse row(0) = Nothing Then
                Else
                    Chk_SelectLedger.Items.Add(row(0))
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Could not load the ledger names: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Writes XmlStr to test_Db.XML under pfFolderPath, dropping every line that contains an
    ''' opening or closing UDF: tag. All failures are swallowed, so the caller gets no signal and
    ''' the file may be missing or left over from an earlier run.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try

            Try
                ' Any existing file is deleted first and a failure here is ignored. WriteAllLines
                ' below also overwrites an existing file.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            ' vbCrLf is listed first so that a CR LF pair counts as one break. Matching vbCr or
            ' vbLf alone first would leave an extra empty line between every pair of lines.
            Dim lines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            ' Blocks the calling thread for three seconds before the cleanup. If this runs on the
            ' UI thread, the form stops responding for that time.
            System.Threading.Thread.Sleep(3000)

            Try
                ' Create a list to hold the lines that do not contain the words
                Dim cleanedLines As List(Of String) = New List(Of String)(lines)

                ' The loop walks from the end so that RemoveAt shifts only lines already checked.
                ' Walking forward, the line after each removed one would be skipped.
                For i As Integer = cleanedLines.Count - 1 To 0 Step -1

                    ' The whole line is dropped, not just the tag, so a line like
                    ' "<UDF:X>5</UDF:X>" disappears along with any other markup on it.
                    If cleanedLines(i).Contains("<UDF:") Or cleanedLines(i).Contains("</UDF:") Then
                        cleanedLines.RemoveAt(i)
                    End If
                Next
                ' Write the cleaned lines back to the file
                System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", cleanedLines)
            Catch ex As Exception

            End Try




        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps a two-character month string to its three-letter name, so "03" gives "Mar". Anything
    ''' else, such as "3" without the leading zero or "13", falls through and is returned unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Releases a COM wrapper through Marshal.ReleaseComObject, then forces a garbage collection in
    ''' Finally, which runs whether or not the release threw.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so setting it to Nothing clears only this method's copy; the
            ' caller's variable keeps its reference.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every row with no non-empty cells from the active sheet of the add-in's Excel
    ''' application. It then calls EndPrb on both the success and the failure path.
    ''' </summary>
    Private Sub EmpRow()
        Try
            Dim r As Long
            Dim r1 As Long
            ' The used range's last row is read once, before any row is deleted.
            r = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            ' Rows are checked from the bottom up so that a deletion moves up only rows already
            ' checked. For example, a used range starting at row 3 with 10 rows gives r = 3 + 10 -
            ' 1 = 12, and the loop runs from 12 down to 1.
            For r1 = r To 1 Step -1
                With Globals.ThisAddIn.Application.WorksheetFunction
                    ' CountA counts non-empty cells, so a row is deleted only when it has none.
                    ' Rows above the used range are empty too and are removed, which moves the
                    ' data up toward row 1.
                    If .CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(r1)) = 0 Then
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(r1).EntireRow.Delete
                    End If
                End With
            Next r1
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
        Catch ex As Exception
            EndPrb()
        End Try
    End Sub

End Class
