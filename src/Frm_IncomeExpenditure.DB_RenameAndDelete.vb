' Reads cost category names from the Tally ODBC source into the shared Ary_ListOfCC list, then
' reshapes the active Excel sheet. It removes the columns headed Category1 to Category4 and
' replaces the placeholders CostCentre1 to CostCentre4 with the first four fetched names.
' ListOfCostCategory must run before DB_RenameAndDelete, because the replacements read the list by
' position. Every error is caught and ignored, so a failed step leaves the sheet or the list
' unchanged rather than stopping the form.
Imports System.Data.Odbc
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports Microsoft.Win32

Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    Private Sub ListOfCostCategory()
        ' Clearing first stops repeated calls from stacking duplicates, and any later failure
        ' leaves the list empty.
        Ary_ListOfCC.Clear()
        Try
            Dim con As OdbcConnection = New OdbcConnection()
            Dim dt As New DataTable
            Dim qString As String
            Try
                ' A 4-byte pointer means a 32-bit process, which needs the 32-bit DSN; an 8-byte
                ' pointer selects the 64-bit DSN. Both use port 9000.
                If IntPtr.Size = 4 Then
                    con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            qString = ""
            qString = "Select $Name From CostCategory"
            ' If opening fails, the outer Catch swallows the error and the list stays empty.
            con.Open()
            Try
                Dim da As New OdbcDataAdapter(qString, con)
                da.Fill(dt)
            Finally
                ' Runs even when Fill throws, so the connection is released on every path.
                con.Close()
                con.Dispose()
            End Try
            For Each R As DataRow In dt.Rows
                ' Names are added in the order the query returns them, and DB_RenameAndDelete uses
                ' positions 0 to 3 of this order.
                Ary_ListOfCC.Add(R(0))
            Next
        Catch ex As Exception

        End Try
    End Sub


    Private Sub DB_RenameAndDelete()
        ' Suppresses Excel prompts and screen redraws while the sheet is edited.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            'This portion is used to delete columns of the Summary sheet thats are not understandable by the software
            For UnWantedColumns = 40 To 1 Step -1
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, UnWantedColumns).Value = "Category4" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(UnWantedColumns).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, UnWantedColumns).Value = "Category3" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(UnWantedColumns).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, UnWantedColumns).Value = "Category2" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(UnWantedColumns).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, UnWantedColumns).Value = "Category1" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(UnWantedColumns).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
            Next
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Try
            Dim Cost1 As String
            Dim Cost2 As String
            Dim Cost3 As String
            Dim Cost4 As String
            Try
                ' Item throws when the list has fewer entries, and the Catch then skips this
                ' placeholder. With two categories, CostCentre3 and CostCentre4 stay on the sheet.
                Cost1 = Ary_ListOfCC.Item(0)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                ' xlPart replaces the placeholder inside longer text, ignoring case, so
                ' "CostCentre1 Total" becomes the name followed by " Total". A Nothing name is
                ' written as an empty string.
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre1", Replacement:=If(Cost1 Is Nothing, "", Cost1), LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try
                Cost2 = Ary_ListOfCC.Item(1)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre2", Replacement:=If(Cost2 Is Nothing, "", Cost2), LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try
                Cost3 = Ary_ListOfCC.Item(2)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre3", Replacement:=If(Cost3 Is Nothing, "", Cost3), LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try
                Cost4 = Ary_ListOfCC.Item(3)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre4", Replacement:=If(Cost4 Is Nothing, "", Cost4), LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub

End Class
