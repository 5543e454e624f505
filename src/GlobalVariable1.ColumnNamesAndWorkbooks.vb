' Excel add-in helpers that act on the active sheet, window and workbooks through
' Globals.ThisAddIn.Application: they clean or fill the header row, freeze and format it, add
' AutoFilter, and save and close every open workbook. Delete_SavedTemplate_SelectedRow reads the
' shared SavedTemplate_* and Modify_SavedTemplate* fields as match keys and removes matching rows
' from two tables in a local Access database. CheckIfTallyOpen runs a probe query over ODBC, shows
' progress while it waits, and leaves the outcome in the shared TallyNtOpen flag as "Yes" (not
' reachable) or "No" (reachable).
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Text
Imports System.Reflection
Imports Microsoft.Win32.TaskScheduler
Imports System.IO.Compression
Imports PRISAREX_PF

Partial Public Class GlobalVariable1


    ''' <summary>
    ''' Strips every character other than letters, digits and underscore from row 1 of each used
    ''' column, so "Net Amount (Rs)" becomes "NetAmountRs". The Try sits inside the alert and
    ''' screen-updating switches, so both are turned back on even when an exception is swallowed.
    ''' </summary>
    Public Sub Hormonise_ColName()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim lColumns As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' The counter is zero-based and Cells is one-based, hence lColCount + 1 for the column
            ' index.
            For lColCount As Long = 0 To lColumns - 1
                Dim columnName As String = CType(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lColCount + 1).Value, String)
                ' In VB a String compared with Nothing also equals "", so both empty and null
                ' header cells are skipped.
                If (Not columnName = Nothing) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lColCount + 1).value = Regex.Replace(columnName, "[^A-Za-z0-9_]", "")
                End If
            Next
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Same pass as Hormonise_ColName but keeps spaces, so "Net Amount (Rs)" becomes "Net Amount
    ''' Rs".
    ''' </summary>
    Public Shared Sub RemoveSpecialCharFromColumns()

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim lColumns As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For lColCount As Long = 0 To lColumns - 1
                Dim columnName As String = CType(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lColCount + 1).Value, String)
                If (Not columnName = Nothing) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lColCount + 1).value = Regex.Replace(columnName, "[^A-Za-z0-9_ ]", "")
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Gives blank header cells a placeholder built from the one-based column position, then
    ''' autofits all columns.
    ''' </summary>
    Public Shared Sub AddingColumnName()

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim lColumns As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For lColCount As Long = 0 To lColumns - 1
                Dim columnName As String = CType(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lColCount + 1).value, String)
                ' True for null and "" cells; the ElseIf also catches whitespace-only headers such
                ' as "   ".
                If (columnName = Nothing) Then
                    ' & binds more loosely than +, so the sum is computed first: lColCount 2 gives
                    ' "Header_3".
                    Globals.ThisAddIn.Application.ActiveSheet.Cells((1), (lColCount + 1)).value = ("Header_" & lColCount + 1)
                ElseIf (Len(columnName.Trim()) = 0) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells((1), (lColCount + 1)).value = ("Header_" & lColCount + 1)
                End If
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected saved template from two tables. Each delete has its own connection and
    ''' Try block, so a failure on the first table does not stop the second. If(x, "") replaces null
    ''' fields with empty strings so no parameter is bound as null.
    ''' </summary>
    Public Shared Sub Delete_SavedTemplate_SelectedRow()
        Try
            Dim con As New OleDbConnection
            con.ConnectionString =
            "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
            con.Open()
            Try
                Dim strsql As String = Nothing
                ' OleDb binds ? placeholders by position, not name, so the AddWithValue calls must
                ' stay in the same order as the Where clause columns.
                strsql = "Delete * From [ECE_Save_Template] Where [Filepath] = ? And [TableName] = ? And [FunctionName] = ? And [Results] = ? And [SavedTemplate] = ? And [Menu_Name] = ?"
                Using e As OleDbCommand = New OleDbCommand(strsql, con)
                    e.Parameters.AddWithValue("?", If(SavedTemplate_UpdateFilePath, ""))
                    e.Parameters.AddWithValue("?", If(SavedTemplate_UpdateTblName, ""))
                    e.Parameters.AddWithValue("?", If(SavedTemplate_UpdateFuncName, ""))
                    e.Parameters.AddWithValue("?", If(SavedTemplate_UpdateResults, ""))
                    e.Parameters.AddWithValue("?", If(Modify_SavedTemplateName, ""))
                    e.Parameters.AddWithValue("?", If(Modify_SavedTemplateFunctionName, ""))
                    e.ExecuteNonQuery()
                End Using
            Catch ex As Exception

            End Try
            con.Close()
        Catch ex As Exception

        End Try
        Try

            Dim con As New OleDbConnection
            con.ConnectionString =
            "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
            con.Open()
            Try
                Dim strsql As String = Nothing
                ' This table matches on four keys only; Results and Menu_Name are not part of the
                ' condition here. The table name field is compared against TblNo.
                strsql = "Delete * From [Auto_SaveTemplate] Where [FilePath] = ? And [TblNo] = ? And [Template_FuncName] = ? And [SavedTemplateName] = ?"
                Using cmd As OleDbCommand = New OleDbCommand(strsql, con)
                    cmd.Parameters.AddWithValue("?", If(SavedTemplate_UpdateFilePath, ""))
                    cmd.Parameters.AddWithValue("?", If(SavedTemplate_UpdateTblName, ""))
                    cmd.Parameters.AddWithValue("?", If(SavedTemplate_UpdateFuncName, ""))
                    cmd.Parameters.AddWithValue("?", If(Modify_SavedTemplateName, ""))
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception

            End Try
            con.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Calls AutoFilter with no arguments on the region around A1, which toggles the filter arrows,
    ''' so a second call removes them. A2 is then selected so the header is not left highlighted.
    ''' </summary>
    Public Shared Sub Add_Filter()

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.Range("A2").Select()

    End Sub

    ''' <summary>
    ''' Splits the window below row 1 with no column split and freezes it, so the header stays
    ''' visible while scrolling. The formatting block has its own Try, so it still runs if freezing
    ''' fails.
    ''' </summary>
    Public Shared Sub FreezeHeaderRow()
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            With Globals.ThisAddIn.Application.ActiveWindow
                .SplitColumn = 0
                .SplitRow = 1
            End With
            Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' End(xlToRight) stops before the first blank cell, so only headers contiguous from A1
            ' receive the formatting.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets TallyNtOpen to "Yes" when the ODBC connection or the probe query fails, and to "No"
    ''' only after the query succeeds. It stays Nothing if an outer exception occurs before either
    ''' outcome.
    ''' </summary>
    Public Shared Sub CheckIfTallyOpen()
        TallyNtOpen = Nothing
        Dim strStartingFrom As String = Nothing
        Dim strCmpGids As String = Nothing
        strStartingFrom = "$StartingFrom as [Starting From]"
        strCmpGids = "StatCompanyOperations"
        Try
            processThread.Show("Checking if Tally is opened...Please wait")
            Dim objConnectAdo As Object = New Object()
            Dim objRecordSet As Object = New Object()

            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is chosen. With any other size no connection is opened and
                ' the later query fails into the "Yes" path.
                If IntPtr.Size = 4 Then
                    objConnectAdo = CreateObject("ADODB.Connection")
                    objConnectAdo.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objConnectAdo = CreateObject("ADODB.Connection")
                    objConnectAdo.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                HttpReplace()
                EndProgressBar()
                TallyNtOpen = "Yes"
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' These values are passed to Recordset.Open as the cursor type and lock type.
            Const adOpenDynamic As Integer = 1
            Const adLockOptimistic As Integer = 3
            Try
                objRecordSet = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 requests a client-side cursor.
                objRecordSet.CursorLocation = 3
                ' A successful select from the company operations table shows that a company is
                ' loaded, not just that the DSN answered.
                objRecordSet.Open("Select " & strStartingFrom & " from  " & strCmpGids & " ", objConnectAdo, adOpenDynamic, adLockOptimistic)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                TallyNtOpen = "No"
            Catch ex As Exception
                Try
                    ' Close can itself fail on a half-open connection, so it is wrapped and
                    ' ignored before reporting "Yes".
                    objConnectAdo.Close()
                Catch
                End Try
                HttpReplace()
                EndProgressBar()
                TallyNtOpen = "Yes"
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            objRecordSet.Close()
            objConnectAdo.Close()

        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' Runs on normal completion and after the outer catch; the early Exit Sub paths have
        ' already called EndProgressBar before leaving.
        EndProgressBar()
    End Sub
    ''' <summary>
    ''' Names are collected first because closing workbooks while indexing Workbooks would shift the
    ''' remaining indexes.
    ''' </summary>
    Public Shared Sub Close_all_opened_Excel_workbooks()
        Dim alist As New ArrayList
        Dim workBookCount As Integer = Globals.ThisAddIn.Application.Workbooks.Count
        For i As Integer = 1 To workBookCount
            Dim workBookname As String = Globals.ThisAddIn.Application.Workbooks.Item(i).Name
            alist.Add(workBookname)
        Next

        For j As Integer = 0 To alist.Count - 1
            Dim workBookname1 As String = alist(j).ToString
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The "xls" check matches .xls, .xlsx and .xlsm names, so those are saved before
            ' closing; unsaved books such as "Book1" are not.
            If workBookname1.Contains("xls") Then
                Globals.ThisAddIn.Application.Workbooks(workBookname1).Save()
            End If
            Try


                ' Missing.Value leaves SaveChanges, Filename and RouteWorkbook at their defaults,
                ' and DisplayAlerts is off, so no prompt appears.
                CType(Globals.ThisAddIn.Application.Workbooks(workBookname1), Excel._Workbook).Close(Missing.Value, Missing.Value, Missing.Value)
            Catch exp As Exception
                ' If closing by the bare name fails, the active workbook is saved and the name is
                ' retried with .xlsx appended, then with .xls appended.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Try


                    CType(Globals.ThisAddIn.Application.Workbooks(workBookname1 & ".xlsx"),
Excel._Workbook).Close(Missing.Value, Missing.Value, Missing.Value)

                Catch exc As Exception
                    CType(Globals.ThisAddIn.Application.Workbooks(workBookname1 & ".xls"), Excel._Workbook).Close(Missing.Value, Missing.Value, Missing.Value)
                End Try
            End Try

        Next
    End Sub



End Class
