' Fills the ledger checklist and the ledger combo box from an ODBC data source by staging the
' query result on a temporary worksheet. ListOfLedger opens an ADO connection and recordset and
' loads the recordset into a new sheet through an Excel QueryTable. It then copies the name column
' to the clipboard and splits that text into one list item per ledger. The staging sheet is
' deleted afterwards, and screen updating and alerts stay suppressed while the work runs.
Imports Microsoft.Office.Interop

Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

#Region " Code for open List of Account ledger in Filer Window "

    Public Sub ListOfLedger()
        ' Suppressing screen updates hides the temporary sheet being created and removed, and
        ' turning alerts off lets that sheet be deleted without a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        ' The checklist is emptied and select-all unchecked first, so a repeated call starts from
        ' an empty list.
        Chk_SelectLedger.Items.Clear()
        Chk_GrpSelectAll.CheckState = CheckState.Unchecked
        Try
            Dim fields As String = Nothing
            Dim Where As String = Nothing
            Dim collection_name As String = Nothing
            fields = "$Name as [Name]"
            ' Only ledgers with a positive current-year balance or a positive opening balance are
            ' listed.
            Where = "$_ThisYearBalance > 0 Or $OpeningBalance > 0"
            collection_name = "ListofAllLedgers"

            Dim qt As Excel.QueryTable
            Dim con As Object = Nothing
            Dim rs As Object = Nothing
            Dim k As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running process.
                If IntPtr.Size = 4 Then
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection is reported to the user as the source
                ' application not being open.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            k = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 selects a client-side cursor, and in Open the arguments 1 and 3 request a
                ' keyset cursor and optimistic locking.
                rs.CursorLocation = 3

                rs.Open(("Select " _
                                & (fields & (" from  " _
                                & (collection_name & (" where " _
                                & (Where & "")))))), con, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Adding a sheet makes it the active sheet, so each ActiveSheet reference below points
            ' at it; if a sheet named Ledger already exists, the rename raises an error that is
            ' ignored.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception

            End Try
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            With qt
                ' Refresh writes the recordset into the sheet from A1, with a header row above the
                ' data, and only after that is the connection closed.
                .Refresh()
            End With
            con.Close()
            con = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                ' Dollar signs are stripped from the header row, and A1 is then set to Name
                ' regardless.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                fields = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                ' Copying from A2 down to the last contiguous filled cell puts the names on the
                ' clipboard as newline-separated text, one row per line.
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim result As String = Clipboard.GetText()
                Dim lines() As String
                Try
                    ' Quote characters are removed, and Trim drops the trailing newline, so
                    ' "Cash\r\nBank\r\n" becomes "Cash\r\nBank" and splits into two names instead
                    ' of two plus an empty one.
                    result = result.Replace(Chr(34), "").Trim()
                Catch ex As Exception

                End Try
                lines = result.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                If result = Nothing Then

                Else
                    For Each Line As String In lines
                        Chk_SelectLedger.Items.Add(Line)
                        lst.Add(Line)
                    Next
                    Try
                        For k = 0 To lst.Count - 1
                            Cbo_LedgerName.Items.Add(lst(k))
                        Next
                        ' The names feed both the combo items and its autocomplete source, so
                        ' typing suggests and appends matching ledger names.
                        MySource.AddRange(lst.ToArray)
                        Cbo_LedgerName.AutoCompleteCustomSource = MySource
                        Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Catch ex As Exception

                    End Try

                    Cbo_LedgerName.SelectedIndex = 0
                End If

                Globals.ThisAddIn.Application.Sheets("Ledger").Select
                ' With alerts off, the staging sheet is deleted without a prompt, leaving the
                ' names only in the form controls.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()


                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

#End Region

End Class
