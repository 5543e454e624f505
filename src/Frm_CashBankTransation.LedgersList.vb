' Reads every ledger's name, parent and primary group from an ODBC source through late-bound ADO
' and writes them to a new sheet of the active workbook through an Excel QueryTable, then lays out
' that sheet. The order is: open the connection, open the recordset, add and name the sheet, bind
' the QueryTable to the recordset and refresh it, close the connection, then format. The method
' sets LedgersListName, cDs and RCnt and reads msoffice, all declared outside it. Failures in the
' helper calls are ignored, while failures in the main steps reach the outer Catch.
Imports System.Management
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Security.Policy
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_CashBankTransation
    Inherits Form
    Private Sub LedgersList()
        Dim ADOcn As Object = Nothing
        Dim RecordSet As Object = Nothing
        Try
            Dim querytable As Excel.QueryTable
            Dim tbl As String, j As Integer
            Dim tbColl As String
            tbl = "ListofAllLedgers"
            ' Each $-prefixed source field gets a bracketed alias, so the SQL becomes "Select
            ' <these columns> From  ListofAllLedgers ".
            tbColl = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group]"
            Try
                ' Pick the DSN by process bitness, since a 32-bit process can only use a 32-bit
                ' ODBC driver. If Open fails, the error goes to the outer Catch. If neither branch
                ' runs, ADOcn stays Nothing and the later Close throws into the outer Catch.
                If IntPtr.Size = 4 Then
                    ADOcn = CreateObject("ADODB.Connection")
                    ADOcn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ADOcn = CreateObject("ADODB.Connection")
                    ADOcn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Rethrowing keeps the original exception, so the outer Catch shows the driver's
                ' own message.
                Throw
            End Try
            Try
                ' HttpReplace is called three times, and any failure from it is ignored so the
                ' import continues.
                HttpReplace()
            Catch ex As Exception
            End Try
            j = 1
            Try
                RecordSet = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, which gives a client-side cursor. The Open arguments 1 and 3
                ' are adOpenKeyset and adLockOptimistic.
                RecordSet.CursorLocation = 3
                RecordSet.Open("Select " & tbColl & " From  " & tbl & " ", ADOcn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                Throw
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if a sheet already has this name, so the fallback adds the
                ' current millisecond, e.g. "All_ListofLedgers_457".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers_" & Now.Millisecond
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable reads straight from the open recordset into A1 of the new sheet. No
            ' data arrives until Refresh runs, and Refresh is called before the connection is
            ' closed.
            querytable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' This creates a new, empty DataSet, and nothing in this method fills it.
            cDs = New Data.DataSet
            querytable.Refresh()
            ADOcn.Close()
            ADOcn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The selection runs from A1 right to the last filled cell of the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Try
                    ' The dollar signs are stripped from the header cells only for this Office
                    ' version string. The next three lines overwrite the first three headers in
                    ' every case.
                    If msoffice = "Excel.Application.14" Then Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                                    SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary_Group"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes the header row above it.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' When columns A to E of row 2 are all blank, the query returned no ledgers.
                    ' Because And is used rather than AndAlso, all five cells are read.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        ' A1:XFD1048576 is the whole grid, so only the message is left on the
                        ' sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select() : Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                ' The count includes the header row. For example, 250 ledgers give 251, and the
                ' "No Records Found" sheet gives 1.
                RCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' This Catch handles errors from the connection, the recordset, adding the sheet and
            ' the refresh. Errors in the formatting steps are swallowed by the inner Try.
            EndProgressBar()
            MessageBox.Show(ex.Message)
        Finally
            Try
                ' State 0 is adStateClosed. ADOcn is already Nothing on the normal path, so this
                ' cleanup closes objects mainly after a failure.
                If RecordSet IsNot Nothing AndAlso RecordSet.State <> 0 Then RecordSet.Close()
            Catch ex As Exception
            End Try
            Try
                If ADOcn IsNot Nothing AndAlso ADOcn.State <> 0 Then ADOcn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
End Class
