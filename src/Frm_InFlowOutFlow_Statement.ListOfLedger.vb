' Fills the ledger checklist and the ledger combo box with the names of ledgers whose opening or
' current-year balance is above zero. It opens an ADODB connection to an ODBC data source chosen
' by process bitness and runs the query into a recordset. An Excel query table writes that
' recordset onto a temporary worksheet, and the name column is read back through the clipboard.
' The names go into Chk_SelectLedger, lst, Cbo_LedgerName and MySource, and the temporary sheet is
' then deleted. Screen updating and alerts are switched off at the start and switched back on
' before each return.
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO.Compression
Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    Public Sub ListOfLedger()
        Dim objRS As Object
        Dim NameText, WhereCondition, Opttext As String
        ' Alerts stay off so the later sheet delete runs without a confirmation prompt, and each
        ' early exit below turns both settings back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        ' All four name collections are cleared first so a repeated call does not append the same
        ' ledgers again.
        Chk_SelectLedger.Items.Clear()
        Cbo_LedgerName.Items.Clear()
        lst.Clear()
        MySource.Clear()

        Chk_GrpSelectAll.CheckState = CheckState.Unchecked

        Dim TempSheet As Object = Nothing
        Try

            NameText = Nothing
            WhereCondition = Nothing
            Opttext = Nothing

            NameText = "$Name as [Name]"
            WhereCondition = "$_ThisYearBalance > 0 Or $OpeningBalance > 0"
            Opttext = "ListofAllLedgers"

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim objConn As Object = Nothing
            Dim intPos As Integer

            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching the
            ' host's bitness is the one opened.
            If IntPtr.Size = 4 Then
                Try
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

            ElseIf IntPtr.Size = 8 Then
                Try
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
            End If

            intPos = 1

            Try
                objRS = CreateObject("ADODB.Recordset")
                ' A value of 3 is ADO's client-side cursor, and the 1 and 3 passed to Open are a
                ' keyset cursor with optimistic locking.
                objRS.CursorLocation = 3

                ' The resulting text is "Select $Name as [Name] from  ListofAllLedgers where
                ' $_ThisYearBalance > 0 Or $OpeningBalance > 0", so ledgers with both balances
                ' zero or below are left out.
                objRS.Open("Select " & NameText & " from  " & Opttext & " where " & WhereCondition & "", objConn, 1, 3)

            Catch ex As Exception
                objConn.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ''''' Query Table Add to Ledger Sheet ''''

            TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' If a sheet named Ledger already exists the rename fails and is ignored, which is
                ' harmless because later steps use ActiveSheet and TempSheet rather than the name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception

            End Try

            ' The new sheet is still active here, so the recordset is written starting at A1 of
            ' TempSheet.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' The query table reads the recordset during this refresh, so the connection is closed
            ' only afterwards, also when it fails.
            Try
                qt.Refresh()
            Finally
                'Close and clean all the object  
                objConn.Close()
            End Try
            objConn = Nothing

            '' Remove Extra char ($) From Cell Value ''' 

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                End With
                ' This strips "$" from the header cells across row 1, up to the last contiguous
                ' filled cell, and A1 is then set to "Name" explicitly.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                NameText = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                With Globals.ThisAddIn.Application.ActiveSheet
                    ' The selection runs from A2 down to the last contiguous non-empty cell, so
                    ' only the ledger names are copied, without the header.
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                End With
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim LedgerData As String = Clipboard.GetText()
                Try
                    ' Clipboard text holds one cell per line. All double quotes are removed and
                    ' Trim drops the trailing line break. For example, cells Cash and Bank give
                    ' "Cash", CRLF, "Bank", which the split turns into two items.
                    LedgerData = LedgerData.Replace("""", "").Trim()
                Catch ex As Exception
                End Try
                Dim sslines As String() = LedgerData.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                ' When nothing was copied, the lists stay empty and SelectedIndex is not set,
                ' since index 0 does not exist in an empty combo box.
                If LedgerData = vbNullString Then
                Else
                    For Each cl As String In sslines
                        Chk_SelectLedger.Items.Add(cl)
                        lst.Add(cl)
                    Next
                    Try
                        For I As Integer = 0 To lst.Count - 1
                            Cbo_LedgerName.Items.Add(lst(I))
                        Next
                        MySource.AddRange(lst.ToArray())
                        Cbo_LedgerName.AutoCompleteCustomSource = MySource
                        Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Catch ex As Exception
                    End Try
                    ' This preselects the first ledger in the combo box.
                    Cbo_LedgerName.SelectedIndex = 0
                End If

                ''''''''' Ledger Sheet Delete '''''' 
                TempSheet.Select()
                ' Selecting TempSheet first makes it the only selected sheet, so only that sheet
                ' is deleted.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Errors while reading the names back are swallowed here without a message, and
                ' the method continues to EndProgressBar.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            ' The temporary sheet is removed only if it was created before the failure, and the
            ' error text is then shown.
            If TempSheet IsNot Nothing Then TempSheet.Delete()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This runs after both the success path and the outer catch, so Excel is never left with
        ' updating or alerts turned off.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
