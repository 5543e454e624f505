' Merges the sheets listed in Ary_AppendFileNames into one new sheet in the active Excel workbook,
' then deletes those source sheets. The new sheet is named by looking up "LedgersWithInventory" in
' ListOfSheetNames. Each source's used range is copied below the rows already pasted. The first
' source keeps its header row; later sources drop row 1. A running row count sets each paste
' target. The result is column-fitted and gets an AutoFilter, even if an error stops the merge
' part way.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Data.Odbc
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub Run_AppendFile_Logic()
        Dim tmp_AryList As New ArrayList
        Try
            Dim ActSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Worksheets.Add makes the new sheet active, so the rename below applies to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ActSheetName))

            Dim KeyText As String = "LedgersWithInventory"
            Dim TmpSheetName As String = ListOfSheetNames(KeyText)

            Globals.ThisAddIn.Application.ActiveSheet.Name = TmpSheetName

            ' Holds the last filled row on the merged sheet, so each paste starts one row below
            ' it.
            Dim LastRowNumber As Integer = 0
            For j As Integer = 0 To Ary_AppendFileNames.Count - 1
                Dim StrSheetNmae As String = Ary_AppendFileNames(j).ToString
                ' The "$" is removed from each list entry before it is used as a sheet name in
                ' Sheets(...).
                StrSheetNmae = StrSheetNmae.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(StrSheetNmae).Select()
                Dim SelectedAddress As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim AddRangeArray() As String = SelectedAddress.Split(New Char() {CChar(":")})
                ' A single-cell used range has no colon, so the cell is repeated to give index 1 a
                ' bottom-right corner.
                If AddRangeArray.Length = 1 Then AddRangeArray = New String() {AddRangeArray(0), AddRangeArray(0)}
                AddRangeArray(1) = AddRangeArray(1).Replace("$", "")
                ' Example: the first sheet's used range is $A$1:$F$10, so A1:F10 is copied to A1
                ' and LastRowNumber becomes 10; a second sheet with $A$1:$F$5 copies A2:F5 to A11,
                ' making it 14.
                If j = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & AddRangeArray(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & AddRangeArray(1) & "").Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(TmpSheetName).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRowNumber + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' The used range row count works as the last row because pasting began at A1.
                LastRowNumber = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.Sheets(StrSheetNmae).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try
            Next

            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Dim PrevDisplayAlerts As Boolean = True
            Try
                PrevDisplayAlerts = Globals.ThisAddIn.Application.DisplayAlerts
                ' Alerts are off so Delete runs without a confirmation prompt. Finally restores
                ' the earlier setting, even when a failed delete skips the remaining sheets.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                For j As Integer = 0 To Ary_AppendFileNames.Count - 1
                    Dim StrSheetNmae As String = Ary_AppendFileNames(j).ToString
                    StrSheetNmae = StrSheetNmae.Replace("$", "")
                    Globals.ThisAddIn.Application.Sheets(StrSheetNmae).Delete()
                Next
            Catch ex As Exception

            Finally
                Globals.ThisAddIn.Application.DisplayAlerts = PrevDisplayAlerts
            End Try
            Globals.ThisAddIn.Application.Sheets(TmpSheetName).Select()
        Catch ex As Exception
            ' On failure the active sheet is still tidied, and the message is shown.
            Globals.ThisAddIn.Application.ActiveSheet.Columns().AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Columns().AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' With A1 selected, AutoFilter applies to the region around it. This runs whether or not
        ' the merge succeeded.
        Globals.ThisAddIn.Application.Selection.AutoFilter()
    End Sub
End Class
