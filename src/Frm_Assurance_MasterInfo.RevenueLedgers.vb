' Pulls every ledger with a non-zero opening balance under six income, expense, purchase and sales
' primary groups from Tally through an ADO connection on an ODBC DSN, then loads the rows into a
' new Excel worksheet through a QueryTable bound to the recordset. The rest of RevenueLedgers
' shapes that sheet: it renames the headers, applies number styles, alignment, frozen panes and an
' AutoFilter, and sorts by parent group. It then drops the group columns the user left unticked.
' The order matters: the connection must be open before the recordset, and the QueryTable must
' refresh before the connection is closed. GFilterCriteria, GFName and CurrentSheetName are shared
' with the rest of the form.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports System.Management
Imports Newtonsoft.Json
Imports System.Net.Http
Imports WINCER_PF

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>The filter line of the revenue ledger extract: the period it covers.</summary>
    Dim GFilterCriteria As String = Nothing

    ''' <summary>A period date as dd-MMM-yyyy; text that is not a date comes back as it is.</summary>
    Private Function CatalystDateFormat(ByVal DateText As String) As String
        ' CDate parses with the current culture, and any input it cannot read lands in the Catch,
        ' so the caller gets its original text back.
        Try
            Return Strings.Format(CDate(DateText), "dd-MMM-yyyy")
        Catch ex As Exception
            Return DateText
        End Try
    End Function

    ''' <summary>
    ''' Any error is swallowed at one of three nested levels, so the caller never sees an exception;
    ''' failures show up only as a message box or a half-formatted sheet.
    ''' </summary>
    Private Sub RevenueLedgers()
        Try
            ' Declared outside the inner Try so that the outer Catch can still pass the connection
            ' to CloseAdoObject.
            Dim TallyRunningObj = Nothing
            Try
                Dim xyFindQry As String = Nothing
                Dim xyFalseIsAtTheEndOftheList As String = Nothing
                Dim xyBooleanValue As String = Nothing
                processThread.Show("Loading Revenue Ledgers Results...Please Wait")
                Dim MyQt2 As Excel.QueryTable

                Dim MyRs As Object = Nothing

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN is
                    ' chosen to match because an ODBC driver must have the same bitness as the
                    ' process that loads it.
                    If IntPtr.Size = 4 Then
                        TallyRunningObj = CreateObject("ADODB.Connection")
                        TallyRunningObj.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        TallyRunningObj = CreateObject("ADODB.Connection")
                        TallyRunningObj.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to open the DSN is reported as Tally not running, and screen
                    ' updating is restored before the early exit.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' The period text is built from StartDate1 and EndDate1 before the query runs, and
                ' it is rebuilt in the same way at the end of formatting.
                GFilterCriteria = "to date from " & CatalystDateFormat(StartDate1) & " to " & CatalystDateFormat(EndDate1)
                Dim abell As Integer = 1

                Try
                    MyRs = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient; in Open, 1 is adOpenKeyset and 3 is adLockOptimistic.
                    MyRs.CursorLocation = 3
                    ' Ledgers with a zero opening balance are left out even when their closing
                    ' balance is non-zero.
                    MyRs.Open("Select $Name,$Parent,$_PrimaryGroup,$OpeningBalance,$_ClosingBalance From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $OpeningBalance <> 0", TallyRunningObj, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Try
                        ' The close sits in its own empty Try so that a failing close cannot stop
                        ' the message and exit that follow.
                        TallyRunningObj.Close()
                    Catch
                    End Try
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                GFName = "Revenue Ledgers"

                ' Sheets.Add activates the new sheet, so every later ActiveSheet reference points
                ' at it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' Excel rejects a sheet name already used in the workbook; the fallback
                    ' appends the current millisecond (0–999), giving for example
                    ' LL_RevenueLedgersWithOB_417.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_RevenueLedgersWithOB"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_RevenueLedgersWithOB_" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try


                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The recordset's field names become row 1 and its data starts in row 2, with the
                ' output anchored at A1 of the new sheet.
                MyQt2 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=MyRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet
                ' The connection is closed only after Refresh, because the QueryTable reads its
                ' rows through the open recordset.
                MyQt2.Refresh()

                TallyRunningObj.Close()

                TallyRunningObj = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ' The replace covers only row 1, from A1 across to the last contiguous filled
                    ' cell, where the Tally field names appear with their "$" prefixes.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                            :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' The five captions follow the order of the SELECT list: name, parent, primary
                    ' group, opening and closing balance.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent Group"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Closing Balance"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    'Changing style of value
                    Try
                        ' Columns D and E hold the two balances, so only they get the Comma number
                        ' style and right alignment.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Catch ex As Exception

                    End Try
                    GFilterCriteria = "to date from " & CatalystDateFormat(StartDate1) & " to " & CatalystDateFormat(EndDate1)

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()

                        ' Calling AutoFilter on A1 applies a filter to the contiguous data region
                        ' around that cell.
                        With Globals.ThisAddIn.Application.Selection
                            .AutoFilter()
                        End With

                    Catch ex As Exception

                    End Try

                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()

                    Catch ex As Exception

                    End Try

                    FreezeHeaderRow()

                    Try
                        ' A row 2 with all five cells empty means the query returned nothing; the
                        ' whole sheet is then cleared and only the "No Records Found" note is left
                        ' in A1.
                        If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        Dim FirstColVal As String = Nothing
                        'Sorting -- Start

                        FirstColVal = "B"

                        ' B is the Parent Group column at this point, so ledgers are grouped by
                        ' parent after the sort.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(FirstColVal & "2").Select

                        ' The sort goes through the first QueryTable on the sheet named
                        ' CurrentSheetName, which is the table added above; Header = xlYes keeps
                        ' row 1 out of the sort.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName).QueryTables(1).Sort.SortFields.Clear()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName).QueryTables(1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(FirstColVal & "2"), _
                            SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                            Excel.XlSortDataOption.xlSortNormal)
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName).QueryTables(1).Sort
                            .Header = Excel.XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Excel.Constants.xlBoth
                            .SortMethod = Excel.XlSortMethod.xlPinYin
                            .Apply()
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select


                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        ' C is deleted before B on purpose. Deleting B first would shift Primary
                        ' Group into B, and C would then remove Opening Balance instead.
                        If Chk_PrimaryGroup.Checked = False Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                        End If

                        If Chk_Parent.Checked = False Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                        End If

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    ' Alerts stay turned off on the success path; only the inner Catch sets
                    ' DisplayAlerts back to True.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    ' A formatting failure stops the progress display and leaves the sheet as far
                    ' as it got.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

            Catch ex As Exception
                EndProgressBar()
                ' The connection may already be closed and set to Nothing if the failure came
                ' after the refresh.
                CloseAdoObject(TallyRunningObj)
            End Try
        Catch ex As Exception

        End Try

        ' This line runs after success and after any caught failure, but not after the two Exit
        ' Sub paths, which return before reaching it.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub
End Class
