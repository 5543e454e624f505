' Reads cost category names over ODBC into Ary_ListOfCC, then uses them to tidy the active Excel
' worksheet. Columns headed Category1 to Category4 are deleted, and the placeholder text
' CostCentre1 to CostCentre4 is replaced with the fetched names. ListOfCostCategory must run
' before DB_RenameAndDelete, because the second only reads the list the first fills. Both methods
' discard every exception, so a failed query or a missing name leaves part of the sheet unchanged
' instead of raising an error.
Imports System.Data.Odbc
Imports System.Reflection
Imports Microsoft.Office.Interop
Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    Private Sub ListOfCostCategory()
        ' Clearing first means a failed query leaves the list empty rather than holding names from
        ' an earlier run.
        Ary_ListOfCC.Clear()
        Dim objCmd_SelectOdbc As OdbcConnection
        Dim objTable As DataTable
        Dim objAdapter1 As OdbcDataAdapter
        Dim strSQLQuery As String


        Try
            objCmd_SelectOdbc = New OdbcConnection
            objTable = New DataTable()
            Try
                ' The DSN is chosen to match the process bitness, since 32-bit and 64-bit
                ' processes see separate ODBC data sources.
                If IntPtr.Size = 4 Then 'checks for IntPtr (Pointer) Size, 32 bit it is 4, 64 bit it is 8
                    objCmd_SelectOdbc = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    objCmd_SelectOdbc = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If

            Catch ex As Exception
            End Try

            strSQLQuery = ""

            strSQLQuery = "Select $Name From CostCategory"

            objCmd_SelectOdbc.Open()

            Try
                ' The connection is closed in Finally even when Fill throws; the outer Catch then
                ' discards the error.
                objAdapter1 = New OdbcDataAdapter(strSQLQuery, objCmd_SelectOdbc)
                objAdapter1.Fill(objTable)
            Finally
                objCmd_SelectOdbc.Close()
            End Try

            ' Only the first column of each row is kept, in the order the driver returns the rows.
            ' That order decides which name replaces CostCentre1, which replaces CostCentre2, and
            ' so on.
            For Each pRow As DataRow In objTable.Rows
                Ary_ListOfCC.Add(pRow.Item(0))
            Next

        Catch ex As Exception
        End Try
    End Sub
    Private Sub DB_RenameAndDelete()

        ' Alerts and screen updating are switched off so that deleting columns shows no prompts
        ' and the sheet is not redrawn at each step. This method does not switch them back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Dim i As Integer
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            ' Walking from column 40 down to 1 means a deletion only shifts columns that were
            ' already checked. For example, with Category4 in column 6 and Category3 in column 7,
            ' i=7 removes column 7 and i=6 removes column 6. Headers beyond column 40 are never
            ' examined.
            For i = 40 To 1 Step -1
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Category4" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If
                ' After a deletion, these later checks read whatever header moved into column i
                ' from the right.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Category3" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Category2" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Category1" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If
            Next
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        Try
            Dim CC1 As String = Nothing
            Dim CC2 As String = Nothing
            Dim CC3 As String = Nothing
            Dim CC4 As String = Nothing
            ' Each replacement has its own Try, so a list with fewer than four names fails only at
            ' the missing index. With two names, CostCentre3 and CostCentre4 stay in the sheet
            ' unchanged.
            Try
                CC1 = Ary_ListOfCC(0)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
                ' xlPart replaces the placeholder wherever it appears inside a cell's text, across
                ' every cell of the active sheet, ignoring case.
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre1", Replacement:="" & CC1 & "", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                CC2 = Ary_ListOfCC(1)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre2", Replacement:="" & CC2 & "", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                CC3 = Ary_ListOfCC(2)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre3", Replacement:="" & CC3 & "", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                CC4 = Ary_ListOfCC(3)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre4", Replacement:="" & CC4 & "", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

    End Sub
End Class
