' Copies the active worksheet, then works on the copy: it walks the user-entered range two columns
' at a time, storing each pair's row-1 headers in debitCol1 and creditCol1 before calling
' Combine_Multiple_Column for that pair. Afterwards it deletes the source columns and saves the
' workbook. REMOVEALPHA and ColName turn range addresses into column letters. Two sweeps remove
' columns from the used range: one removes empty columns, the other removes columns whose only
' value is in row 1. Form handlers link two checkboxes, open a tip dialog and restart range
' picking.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Sparklines
    Inherits System.Windows.Forms.Form

    Private Sub Multiple_Col2Combine()
        Dim Tablenames As String = Nothing
        Dim t_name2 As Object = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' Excel activates the new copy, so every later ActiveSheet reference, including the rename
        ' and the range lookup, targets the copy and not the original.
        Globals.ThisAddIn.Application.Sheets(t_name2).Copy(After:=Globals.ThisAddIn.Application.Sheets(t_name2))
        'Rename sheet.
        Try
            Tablenames = "Ext_" & t_name2
            Globals.ThisAddIn.Application.ActiveSheet.Name = Tablenames
        Catch ex As Exception
            ' The rename fails when "Ext_" plus the name is not a valid sheet name, for example
            ' when it is taken or too long, so a fixed fallback name is used.
            Tablenames = "ExtractedSheet"
            Globals.ThisAddIn.Application.ActiveSheet.Name = Tablenames
        End Try


        Dim T_Range As String = ""
        Dim rngtemp As Excel.Range
        T_Range = txt_selectRange.Text
        rngtemp = CType(Globals.ThisAddIn.Application.ActiveSheet.Range(T_Range), Excel.Range)
        Dim nColumns As Integer = rngtemp.Columns.Count
        Dim startCol As Integer = rngtemp.Column
        Dim colCounter As Integer = 0
        Dim remainder As Integer
        remainder = nColumns Mod 2
        ' The Mod check below rejects odd widths, so a 6-column selection gives 3 pairs.
        TotColCnt = nColumns / 2 'colCount
        If remainder = 0 Then

        Else
            MessageBox.Show("Selected range columns are not even number.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Deleting the copy and reactivating the original leaves the workbook as it was when
            ' the width is odd.
            Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Globals.ThisAddIn.Application.Sheets(t_name2).Activate()
            Return
        End If

        Dim ColLetter, ColLatter1 As String
        ColLetter = Nothing
        ColLatter1 = Nothing

        Try
            ' Only letters, colons and spaces survive, so "$B$2:$E$10" becomes "B:E", the column
            ' span that is deleted after the loop.
            T_Range = REMOVEALPHA(T_Range)
            ' Split by ":"
            Dim parts As String() = T_Range.Split(":")
            ' Output results
            ColLetter = parts(0)
            ColLatter1 = ColLetter
        Catch ex As Exception

        End Try

        'Combina each two columns and create row count column
        For i As Integer = 1 To TotColCnt
            ' The pair letters are built from the range's first column number, so two-letter
            ' columns are handled too.
            ColLetter = ColName(startCol + (i - 1) * 2)

            ' Pair i covers columns startCol+2(i-1) and the next one; with startCol 2 and i=2 that
            ' is D and E.
            debitCol1 = Globals.ThisAddIn.Application.Range(ColLetter & "1").Value
            ColLatter1 = ColName(startCol + (i - 1) * 2 + 1)
            creditCol1 = Globals.ThisAddIn.Application.Range(ColLatter1 & "1").Value
            Combine_Multiple_Column()
            ColLetter = ColName(startCol + i * 2)

        Next
        'Delete those single columns
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Alerts are off so the column deletion runs without confirmation prompts.
        Globals.ThisAddIn.Application.Columns(T_Range & "").Delete()
        Globals.ThisAddIn.Application.Range("A1").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        'save and select A1
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Globals.ThisAddIn.Application.Range("A1").Select()

    End Sub

    ''' <summary>
    ''' Matching ignores case but keeps the original characters; empty input leaves temp as Nothing.
    ''' </summary>
    Public Shared Function REMOVEALPHA(ByVal text As String) As String
        Dim temp As String = Nothing
        Dim alpha As String = "abcdefghijklmnopqrstuvwxyz: "
        Dim length As Integer = Len(text)
        For x As Integer = 1 To length
            If InStr(alpha, LCase(Mid(text, x, 1))) <> 0 Then
                temp = temp & Mid(text, x, 1)
            End If
        Next
        Return temp
    End Function

    ''' <summary>
    ''' Converts a 1-based column number to letters in base 26 with no zero digit: 28 gives
    ''' remainder "B", then 1 gives "A", so "AB"; zero or less gives "".
    ''' </summary>
    Private Shared Function ColName(ByVal colNum As Integer) As String
        Dim name As String = ""
        While colNum > 0
            name = Chr(65 + (colNum - 1) Mod 26) & name
            colNum = (colNum - 1) \ 26
        End While
        Return name
    End Function
    'delete column if any column has 0 population
    Private Sub TL_DeleteColumn()
        Try
            With Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns
                Dim intLoop As Long
                ' Counting down keeps deletions from shifting columns that have not been checked
                ' yet; any error ends the sweep silently.
                For intLoop = .Count To 1 Step -1
                    If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(intLoop)) = 0 Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(intLoop).EntireColumn.Delete()
                    End If
                Next
            End With
        Catch ex As Exception

        End Try
    End Sub
    'delete columns that have only one filled cell
    Private Sub TL_BlankColumn()
        Try
            With Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns
                Dim intLoop As Long
                For intLoop = .Count To 1 Step -1
                    ' This matches a column that holds a single value located in row 1, so only
                    ' header-only columns are deleted.
                    If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(intLoop)) = 1 Then
                        If Globals.ThisAddIn.Application.ActiveSheet.cells(1, intLoop).value IsNot Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(intLoop).EntireColumn.Delete()
                        End If
                    End If
                Next
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_Variances_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Variances.CheckedChanged
        ' Variances imply occurrence counts, so checking forces that option on; unchecking leaves
        ' it as it is.
        If Chk_Variances.Checked = True Then
            Chk_Count_Occurrence.Checked = True
        End If
    End Sub
    'Quick Tip call
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim QuickTip As New Frm_TCAAT_TipOftheDay
        QuickTip.ShowDialog()
    End Sub

    Private Sub txt_selectRange_Click(sender As Object, e As EventArgs) Handles txt_selectRange.Click
        ' Alerts and screen updating are restored, since earlier steps may have turned them off,
        ' before range picking restarts.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        StartingRangeData()
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
