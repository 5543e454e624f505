' Reads cost category names from an ODBC data source into Ary_ListOfCC, then reshapes the active
' Excel sheet. Columns whose header cell holds Category1 to Category4 are deleted, and the
' placeholders CostCentre1 to CostCentre4 are replaced by the first four names read.
' ListOfCostCategory has to run before DB_RenameAndDelete, because the second method reads the
' shared list by position. Both methods swallow their exceptions, so a failed connection or query
' leaves the list empty and the placeholders unchanged.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic

Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    Private Sub ListOfCostCategory()
        ' The list is cleared before the query so that repeated calls do not append duplicate
        ' names.
        Ary_ListOfCC.Clear()
        Try
            Dim con = New Odbc.OdbcConnection
            Dim dt As System.Data.DataTable = New System.Data.DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so this picks the
                ' DSN registered for the host's bitness. If neither branch matches, con stays
                ' unconfigured and Open throws into the outer Catch.
                If IntPtr.Size = 4 Then
                    con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim sqlstr As String = ""

            sqlstr = "Select $Name From CostCategory"

            ' The Finally closes the connection even when Fill throws, and rows are only copied
            ' out after the connection is closed.
            con.Open()
            Try
                Dim da As Odbc.OdbcDataAdapter = New Odbc.OdbcDataAdapter(sqlstr, con)
                da.Fill(dt)
            Finally
                con.Close()
            End Try

            ' Only the first column is kept, in the order the rows come back. That order decides
            ' which name replaces which placeholder.
            For Each dr As DataRow In dt.Rows
                Ary_ListOfCC.Add(dr(0))
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DB_RenameAndDelete()

        ' Alerts and screen updating are switched off here and are not switched back on in this
        ' method.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select

            ' The header row is scanned from column 40 down to column 1, and columns past 40 are
            ' never checked. Going right to left means a deletion only shifts columns that were
            ' already examined. For example, deleting column 5 moves old column 6 into position 5,
            ' and column 6 had already been checked.
            Dim B As Integer = 40
            Do
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, B).Value = "Category4" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(B).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If

                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, B).Value = "Category3" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(B).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If

                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, B).Value = "Category2" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(B).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If

                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, B).Value = "Category1" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(B).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If

                B = B - 1

            Loop Until B < 1
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

        Try
            Dim stCC1 As String = Nothing
            Dim stCC2 As String = Nothing
            Dim stCC3 As String = Nothing
            Dim stCC4 As String = Nothing
            Try
                ' Each placeholder has its own Try, so a list with fewer than four names only
                ' skips the replacements it cannot fill. For example, with two names, CostCentre3
                ' and CostCentre4 stay as they are.
                stCC1 = Ary_ListOfCC(0)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                ' xlPart also replaces the marker inside longer cell text. For example,
                ' "CostCentre1 Total" becomes the first name followed by " Total".
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre1", Replacement:=stCC1, LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            Catch ex As Exception

            End Try

            Try
                stCC2 = Ary_ListOfCC(1)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre2", Replacement:=stCC2, LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            Catch ex As Exception

            End Try

            Try
                stCC3 = Ary_ListOfCC(2)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre3", Replacement:=stCC3, LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            Catch ex As Exception

            End Try

            Try
                stCC4 = Ary_ListOfCC(3)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre4", Replacement:=stCC4, LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

End Class
