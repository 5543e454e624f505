' Adds rounding to payroll columns on the active Excel sheet and keeps the form's round-off and
' GST settings in step with its controls. RoundingOff first saves the workbook with a duplicate of
' the active sheet. It then gathers the checked earnings, the checked deductions and the
' salary-payable column into Ary_RoundingOff_NumCol. Each gathered name that also appears in
' gCFNum has its data column, from row 2 down, replaced in place by ROUND values.
Imports System.Data.OleDb
Imports Microsoft.Office
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools


Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GSTRegistrationType is True only when a real column is chosen; an empty entry or the
    ''' placeholder text counts as no choice.
    ''' </summary>
    Private Sub cb_GSTRegType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_GSTRegType.SelectedIndexChanged

        If cb_GSTRegType.SelectedItem = "" Or cb_GSTRegType.SelectedItem = "----Select the column----" Then

            GSTRegistrationType = False

        Else

            GSTRegistrationType = True

        End If


    End Sub

    ''' <summary>
    ''' The digits box is usable only while rounding is ticked; unticking also clears it, so stale
    ''' digits are not reused later.
    ''' </summary>
    Private Sub Chk_RoundOff_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_RoundOff.CheckedChanged

        If Chk_RoundOff.Checked = True Then

            Txt_RoundOff.Enabled = True


        ElseIf Chk_RoundOff.Checked = False Then

            Txt_RoundOff.Enabled = False

            Txt_RoundOff.Text = ""

        End If

    End Sub

    ''' <summary>
    ''' Failures after the backup copy are swallowed per block, so one bad column or selection never
    ''' stops the rest of the steps before it.
    ''' </summary>
    Private Sub RoundingOff()


        Dim ActiveSheet As String
        Dim copied As Boolean = False
        Dim prevAlerts As Boolean = Globals.ThisAddIn.Application.DisplayAlerts

        Try

            ActiveSheet = Globals.ThisAddIn.Application.ActiveSheet.Name

            ' Copy places the duplicate after the current sheet and makes it active, so every
            ' later ActiveSheet call works on the duplicate.
            Globals.ThisAddIn.Application.Sheets(ActiveSheet).Select

            Globals.ThisAddIn.Application.Sheets(ActiveSheet).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            copied = True
            ' If a sheet with this name already exists, Excel refuses the rename, and the copy
            ' keeps its default name; the save below still runs.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = (ActiveSheet & "_Copy")
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Excel alerts are off only for the save; the Finally below restores them.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        Catch ex As Exception
            ' Once the copy exists, a failed rename or save does not stop the rounding; only a
            ' failure before copying aborts with a message.
            If Not copied Then
                MsgBox(ex.Message)
                Exit Sub
            End If
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = prevAlerts
        End Try

        Try

            ' Names are added only if absent, so a column ticked in both lists is rounded once.
            For i As Integer = 0 To chkl_SelectEarnings.CheckedItems.Count - 1

                Dim ArItem As String = chkl_SelectEarnings.CheckedItems(i).ToString

                If Ary_RoundingOff_NumCol.Contains(ArItem) Then

                Else

                    Ary_RoundingOff_NumCol.Add(chkl_SelectEarnings.CheckedItems(i).ToString)
                End If

            Next

        Catch ex As Exception

        End Try

        Try

            For i As Integer = 0 To chkl_SelectDeductions.CheckedItems.Count - 1

                Dim ArItem As String = chkl_SelectDeductions.CheckedItems(i).ToString

                If Ary_RoundingOff_NumCol.Contains(ArItem) Then

                Else

                    Ary_RoundingOff_NumCol.Add(chkl_SelectDeductions.CheckedItems(i).ToString)
                End If

            Next

        Catch ex As Exception

        End Try

        Try

            ' With nothing selected, ToString throws and the catch just skips the salary-payable
            ' column.
            Dim ArItem As String = cb_SalaryPayable.SelectedItem.ToString

            If Ary_RoundingOff_NumCol.Contains(ArItem) Then

            Else

                Ary_RoundingOff_NumCol.Add(ArItem)

            End If

        Catch ex As Exception

        End Try


        Try

            Dim Val_RoundOff As String = Trim(Txt_RoundOff.Text)

            ' n is the last row that fill, paste and replace reach; it is read once, before any
            ' columns are inserted.
            Dim n As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            For i As Integer = 0 To Ary_RoundingOff_NumCol.Count - 1

                Dim Item As String = Ary_RoundingOff_NumCol(i).ToString


                For j As Integer = 0 To gCFNum.Count - 1

                    Dim Item1 As String = gCFNum(j).ToString

                    ' Only names that also appear in gCFNum are processed; every other pairing
                    ' jumps straight to NextItem.
                    If Item1 = Item Then

                    Else
                        GoTo NextItem
                    End If


                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select

                    ' Whole-cell, case-insensitive match on the header row gives the data column's
                    ' header cell.
                    Globals.ThisAddIn.Application.Selection.Find(What:=Item1, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas,
                                                     LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                                                     SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select

                    Dim Str_Cell As String = Globals.ThisAddIn.Application.Selection.Address

                    Str_Cell = REMOVEALPHA(Str_Cell)

                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_Cell & ":" & Str_Cell & "").Select()

                    ' Inserting at the header's column pushes the data one column right, so the
                    ' new empty column sits directly left of it.
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "General"

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Str_Cell & "1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "RoundOff"

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Str_Cell & "2").Select()

                    ' RC[1] points at the shifted data cell in the same row; with digits 2, a
                    ' value of 1234.567 becomes 1234.57, and with 0 it becomes 1235.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=ROUND(RC[1]," & Val_RoundOff & ")"

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Str_Cell & "2").Select()

                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(Str_Cell & "2:" & Str_Cell & n))
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Str_Cell & "2:" & Str_Cell & n & "").Select()

                    Globals.ThisAddIn.Application.Selection.Copy

                    Dim Str_What As String = ""
                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select

                        ' The header is searched again because the insert moved it one column
                        ' right, so Str_Cell no longer names the data column.
                        Globals.ThisAddIn.Application.Selection.Find(What:=Item1, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas,
                                                         LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                                                         SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select

                        Str_What = Globals.ThisAddIn.Application.Selection.Address

                        Str_What = REMOVEALPHA(Str_What)
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Str_What & "2").Select()

                    ' Pasting values, not formulas, overwrites the originals with the rounded
                    ' numbers, so the helper column can be deleted without losing them.
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone,
                                                             SkipBlanks:=False, Transpose:=False)

                    Globals.ThisAddIn.Application.CutCopyMode = False


                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Str_What & "2:" & Str_What & n & "").Select

                        ' Cells where ROUND produced #VALUE! end up as 0 rather than an error.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="#VALUE!", Replacement:="0", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole,
                                                                SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                                                ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try


                    ' Deleting the helper column restores the sheet's original column layout for
                    ' the next name.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_Cell & ":" & Str_Cell & "").Delete

NextItem:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Next
            Next

        Catch ex As Exception

        End Try

    End Sub
End Class
