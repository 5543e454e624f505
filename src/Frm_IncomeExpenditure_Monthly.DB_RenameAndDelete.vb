' Removes helper columns from the active worksheet and then swaps placeholder headings for cost
' category names read over ODBC. ListOfCostCategory fills the shared Ary_ListOfCC list, and
' DB_RenameAndDelete reads its first four entries, so the list must be filled before the rename
' runs. DB_RenameAndDelete first deletes any of the first 40 columns whose row-1 header is
' Category1 to Category4. It then replaces the text CostCentre1 to CostCentre4 across the sheet.
' Most errors are swallowed silently, so a failed step leaves the sheet or the list as it was.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Microsoft.Office.Interop.Word
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears Ary_ListOfCC first so repeated calls do not pile up names, then fills it from the
    ''' query; any connection or query failure is swallowed, leaving the list empty or partly
    ''' filled.
    ''' </summary>
    Private Sub ListOfCostCategory()
        Ary_ListOfCC.Clear()
        Try
            Dim Connection As New Odbc.OdbcConnection()
            Dim dt As New DataTable()
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is chosen; for any other size the connection has no
                ' connection string and Open below throws into the outer handler.
                If IntPtr.Size = 4 Then
                    '32 Bit Code
                    Connection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    '64 Bit Code
                    Connection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim strSQL As String = ""
            strSQL = "Select $Name From CostCategory"
            ' The Finally block closes the connection even when Fill fails.
            Connection.Open()
            Try
                Dim da As Odbc.OdbcDataAdapter
                da = New Odbc.OdbcDataAdapter(strSQL, Connection)
                da.Fill(dt)
            Finally
                Connection.Close()
            End Try
            ' The first column of each row ($Name) becomes one entry, in the order the driver
            ' returns rows, and that order decides which name replaces which placeholder later.
            For Each ro As DataRow In dt.Rows
                Ary_ListOfCC.Add(ro(0))
            Next
        Catch ex As Exception

        End Try

    End Sub
    Private Sub DB_RenameAndDelete()
        ' Turning alerts off lets the column deletes run without prompts.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        'Start checking
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            ' The scan runs right to left over columns 40 down to 1, so a deletion only shifts
            ' columns already passed rather than ones still to be checked.
            For intColumnPointer As Integer = 40 To 1 Step -1
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intColumnPointer).Value = "Category4" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(intColumnPointer).Select
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If

                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intColumnPointer).Value = "Category3" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(intColumnPointer).Select
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intColumnPointer).Value = "Category2" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(intColumnPointer).Select
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intColumnPointer).Value = "Category1" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(intColumnPointer).Select
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

        '==================================================================================================================================================
        'Rename Categories to cost centre
        '==================================================================================================================================================
        Try
            Dim strCC1 As String = Nothing
            Dim strCC2 As String = Nothing
            Dim strCC3 As String = Nothing
            Dim strCC4 As String = Nothing
            ' Each placeholder has its own Try block: with fewer list entries, indexing throws and
            ' only that Replace is skipped, so with two names CostCentre3 and CostCentre4 stay as
            ' plain text.
            Try
                strCC1 = Ary_ListOfCC(0)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                ' xlPart replaces the placeholder inside longer cell text and ignores case, so
                ' "CostCentre1 Total" becomes the first category name followed by " Total".
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre1", Replacement:=strCC1 + "", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

            Catch ex As Exception

            End Try
            Try
                strCC2 = Ary_ListOfCC(1)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre2", Replacement:=strCC2 + "", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

            Catch ex As Exception

            End Try
            Try
                strCC3 = Ary_ListOfCC(2)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre3", Replacement:=strCC3 + "", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

            Catch ex As Exception

            End Try
            Try
                strCC4 = Ary_ListOfCC(3)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre4", Replacement:=strCC4 + "", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub
End Class
