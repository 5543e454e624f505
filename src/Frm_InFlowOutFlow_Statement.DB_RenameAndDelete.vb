' Fetches cost category names from a local ODBC data source into the shared list Ary_ListOfCC,
' then rewrites the active Excel sheet through the add-in's application object. Columns headed
' Category1 to Category4 are deleted, and the first four fetched names replace the CostCentre1 to
' CostCentre4 placeholders. ListOfCostCategory has to run before DB_RenameAndDelete, because the
' latter only reads the list the former fills.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    Private Sub ListOfCostCategory()
        ' Clearing first means a repeated call replaces the names rather than appending to them,
        ' and a failed query leaves the list empty.
        Ary_ListOfCC.Clear()
        Try
            Dim conn As New OdbcConnection
            Dim dt As New System.Data.DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name matching the process bitness is chosen. Both use port 9000 on the local
                ' machine.
                If IntPtr.Size = 4 Then
                    '32-bit
                    conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    '64-bit
                    conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim CommandText As String = ""
            CommandText = "Select $Name From CostCategory"
            conn.Open()
            ' Finally closes the connection even when Fill throws. The outer Catch then ends the
            ' method with the list still empty.
            Try
                Dim da = New OdbcDataAdapter(CommandText, conn)
                da.Fill(dt)
            Finally
                conn.Close()
            End Try

            ' Only the first column (the name) is kept, in the order returned. That order matters
            ' because index 0 to 3 later maps to CostCentre1 to CostCentre4.
            For Each Row As DataRow In dt.Rows
                Ary_ListOfCC.Add(Row(0))
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DB_RenameAndDelete()
        ' With alerts off, the column deletions below run without prompting, and with screen
        ' updating off, the sheet is not redrawn after each step.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            ' Only header row 1, columns 40 down to 1, is examined. Scanning right to left means a
            ' deletion shifts only columns already checked. For example, with Category1 in column
            ' 5 and Category2 in column 6, column 6 goes at n=6 and column 5 still holds Category1
            ' at n=5.
            For n = 40 To 1 Step -1
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Category4" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(n).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Category3" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(n).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Category2" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(n).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Category1" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(n).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If

            Next n
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Try
            Dim Currency1 As String = Nothing
            Dim Currency2 As String = Nothing
            Dim Currency3 As String = Nothing
            Dim Currency4 As String = Nothing
            ' Each placeholder has its own Try, so indexing past the end of a short list skips
            ' only that replacement. With two names, CostCentre1 and CostCentre2 are replaced and
            ' CostCentre3 and CostCentre4 remain.
            Try
                Currency1 = Ary_ListOfCC(0)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                ' xlPart with MatchCase False replaces the placeholder wherever it occurs inside
                ' any cell's text on the sheet, ignoring case. A Nothing entry becomes an empty
                ' string.
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre1", Replacement:=If(Currency1 Is Nothing, "", Currency1), LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception
            End Try
            Try
                Currency2 = Ary_ListOfCC(1)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre2", Replacement:=If(Currency2 Is Nothing, "", Currency2), LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception
            End Try
            Try
                Currency3 = Ary_ListOfCC(2)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre3", Replacement:=If(Currency3 Is Nothing, "", Currency3), LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception
            End Try
            Try
                Currency4 = Ary_ListOfCC(3)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre4", Replacement:=If(Currency4 Is Nothing, "", Currency4), LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
    End Sub

End Class
