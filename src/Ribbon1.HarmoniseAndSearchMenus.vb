' Ribbon click handlers for an Excel add-in. The harmonise handler first saves an unsaved workbook
' to a per-user temporary folder. It then rewrites the active sheet so that column A keeps the
' original ledger names and column B holds a trimmed and cleaned copy, and removes the rows where
' cleaning changed nothing. The other two handlers open forms, and the search handler first sets
' shared string flags to "True" or "False". Each handler sends a usage event through Add_MixPanel
' on a background task.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports PRISAREX_GRD.DataGridViewControl
Imports PRISAREX_PF
Imports EXCEP = T_CAAT.Excep_Windows_Class

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Private Sub Mnu_HarmoniseLedgernames_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_TrimMasters.Click
        ' Screen updating and alerts are switched off for the whole run. The outer Catch handles
        ' every exception, so the restore lines after it always run.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            TallyCrush()
            ' When TallyCrush leaves CrushTally as "Yes", all the harmonising work is skipped and
            ' only the closing and restoring steps below run.
            If CrushTally = "Yes" Then
            Else
                Try
                    Dim DCheck As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    ' A path separator in FullName means the workbook already has a file on disk.
                    ' Only a never-saved workbook is given a SaveAs, so the Save at the end has a
                    ' real file to write to. Any failure here is ignored.
                    If DCheck.Contains("\") Or DCheck.Contains("/") Then
                    Else
                        ' The date and time to the millisecond make the name unique, e.g. Book1
                        ' on 5 Jan 2024 at 15:42:31.317 becomes "Book1_20240105154231317.xlsx".
                        Dim validFileName = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMddHHmmssfff")
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" _
                                                                               & System.Environment.UserName & "\TemporaryFiles\" _
                                                                               & validFileName & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook)
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.ListOfLedgers()
                Try
                    processThread.Show("Harmonising LedgerNames...Please Wait")
                    ' The row count comes from UsedRange, so the fill ranges assume the data
                    ' starts in row 1 with a header. For example, a used range of 50 rows fills
                    ' B2:B50.
                    Dim DateRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' AutoFilter on a selection toggles, so any existing filter is removed before
                    ' the helper columns are written.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Trim_LedgerNames"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Clean_LedgerNames"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Difference"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=TRIM(RC[-1])"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFill(
                        Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & DateRows & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & DateRows & "").Select()
                    ' Each helper column is filled with a formula, then copied and pasted as
                    ' values over itself. This is needed because column B is deleted later, and
                    ' CLEAN formulas in column C that point at it would otherwise break.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(
                        Paste:=Excel.XlPasteType.xlPasteValues,
                        Operation:=Excel.Constants.xlNone,
                        SkipBlanks:=False,
                        Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CLEAN(RC[-1])"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFill(
                    Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & DateRows & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & DateRows & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues,
                    Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.AutoFit()
                    ' Deleting column B shifts the cleaned names into B and the "Difference"
                    ' header into C. The next formula compares A with B through relative offsets.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Harmonise_LedgerNames"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    ' The formula gives TRUE when the original name in A already equals its
                    ' cleaned form in B.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]=RC[-1]"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFill(
                        Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & DateRows & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & DateRows & "").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                    ' The selection runs from row 2 down to the last contiguous row. It is made
                    ' before filtering, and the delete below acts on it while only the TRUE rows
                    ' are shown.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                    Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$C$" & DateRows & "").AutoFilter(Field:=3,
                                                                Criteria1:="TRUE")
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    ' The two AutoFilter calls toggle the filter off and back on.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Column C held only the comparison results, so removing it leaves just the
                    ' original and harmonised name columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Catch ex As Exception
                    ' The progress window is closed before the rethrow so it does not stay open
                    ' while the outer handler shows the error message.
                    processThread.Close()
                    Throw
                End Try
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Close runs on every path, including the skipped path and the error path, where it was
        ' already closed once.
        processThread.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            ' Task.Run does not wait for Add_MixPanel, so this Catch only sees errors raised while
            ' the task is being started. Exceptions thrown inside Add_MixPanel stay on the task.
            Task.Run(Function() Add_MixPanel("Validate - " & Mnu_TCAAT_TrimMasters.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Mnu_TCAAT_ByPanel_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_HideUnhideByPanels.Click
        Try
            ' ShowDialog is modal, so the usage event is sent only after the panel settings form
            ' is closed.
            Dim Frml_Setting As New Frm_PanelSettingOptions_TCAAT
            Frml_Setting.ShowDialog()
            Try
                Task.Run(Function() Add_MixPanel(Mnu_TCAAT_HideUnhideByPanels.Label, Group_TCAAT_Tools.Label, Mnu_TCAAT_HideUnhide.Label))
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Mnu_TCAAT_SearchRun_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_SearchAndRun.Click
        Dim Ribbtn = TryCast(sender, Microsoft.Office.Tools.Ribbon.RibbonButton)
        ' The clicked button's Id decides which of the two search flags below becomes "True". If
        ' the Id is "Mnu_TCAATPro_SearchAndRun", the Pro flag is set to "True".
        If Ribbtn.Id = "Mnu_TCAATPro_SearchAndRun" Then
            TCAAT_Pro_SelectState = True
        End If
        Try
            ' All the flags are plain strings. Every other search-run flag is set to "False"
            ' before the form is created, so only one TCAAT flag is "True" at that point.
            SCAAT_SearchRun = "False"
            eCPro_SearchRun = "False"
            If TCAAT_Pro_SelectState = True Then
                TCAATPro_SearchBtn = "True"
                TCAAT_SearchBtn = "False"
            Else
                TCAAT_SearchBtn = "True"
                TCAATPro_SearchBtn = "False"
            End If

            eCAATBI_SearchRun = "False"
            eCAATTS_SearchRun = "False"
            Dim Frml_Setting As New Frm_Search_and_Run_eCAAT_BI_TS
            ' Show is modeless, so the handler carries on straight away while the form stays open.
            Frml_Setting.Show()
        Catch ex As Exception
        End Try
        ' The Pro selection is cleared after each click, so the next click starts in non-Pro mode
        ' unless its Id sets it again.
        TCAAT_Pro_SelectState = False
        TCAAT_Pro_SelectState = False
        Try
            ' The empty third argument stands in for the parent menu label, which the other two
            ' handlers pass.
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_SearchAndRun.Label, Group_TCAAT_Tools.Label, ""))
        Catch ex As Exception
        End Try
    End Sub

End Class
