' Runs the receipt/payment conversion command from the ribbon, but only after a series of checks
' on the active workbook. The handler first resets shared module-level flags. It then returns
' early if the file is in OneDrive, if another instance is flagged, or if the workbook is
' read-only. Next it cleans the sheet and reads the shared duplicate-column lists; when duplicates
' are flagged, it writes them to a new report sheet and stops. Otherwise it shows the conversion
' form modally, records the command in the most-used list, and starts an analytics call in the
' background. e2TallySoftPro_Status is set back to False before each Exit Sub and again after the
' form closes.
Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Only the Mnu_TCAAT_ReceiptPayment click is wired here, and the sender is cast to a
    ''' RibbonButton to read its Id. The Pro flag is switched on only when that Id equals
    ''' "mnu_ConvertPaymentsData_Pro"; for any other Id the flag keeps its previous value.
    ''' </summary>
    Private Sub Mnu_ConvertPaymentsData_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_ReceiptPayment.Click
        Dim CtrlID As RibbonButton = TryCast(sender, RibbonButton)
        If CtrlID.Id = "mnu_ConvertPaymentsData_Pro" Then
            e2TallySoftPro_Status = True
        End If
        ' Both shared flags are reset on every click, so a "Yes" left over from an earlier run
        ' cannot trigger the duplicate report. Nothing in this handler sets the flag to "Yes", so
        ' only the calls made before the duplicate check can change it.
        Duplicate_ColumnAvailable_Rct = "No"
        RctPymtFunctionSelectedStatus = "False"
        Dim Frm_OutStanding As Frm_ConvertRcptAndPymtData = Nothing
        Try
            ' This call fills the OneDrive and multiple-instance flags that are tested next. Any
            ' exception from the call or the test is swallowed, so a failed check lets the command
            ' carry on instead of stopping it.
            Verify_WhetherFileSavedInOneDrive()
            If File_StoredInOneDrive = "Yes" Or Multiple_InstanceStatus = "Yes" Then
                e2TallySoftPro_Status = False
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        ' Unlike the OneDrive check, this call sits outside a Try, so an exception raised here
        ' leaves the handler entirely. Only the test of the flag it sets is guarded.
        VerifyWhetherExcelReadOnly()
        Try
            If File_ReadOnlyStatus = "Yes" Then
                e2TallySoftPro_Status = False
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        ' The three activity-log names are cleared before any sheet work starts, so values from a
        ' previous command are not carried into this one.
        ActLogWorkbookName = ""
        ActLogWorkSheetName = ""
        ActLogFilePath = ""
        IdentifyAndRemove_SpecialCharactersFromWorkSheet()
        ' The form is created before the duplicate check so that both the report path and the
        ' failure path can dispose it before leaving. Its active-sheet option is preselected by
        ' default.
        Frm_OutStanding = New Frm_ConvertRcptAndPymtData
        Frm_OutStanding.rb_Activesheet.Checked = True
        Try
            If Duplicate_ColumnAvailable_Rct = "Yes" Then
                With Globals.ThisAddIn.Application
                    ' Sheets.Add takes (Before, After); passing Missing.Value for Before and the
                    ' active sheet for After places the new sheet directly after the current one.
                    ' The new sheet then becomes the active sheet that the following lines write
                    ' to.
                    .ActiveWorkbook.Sheets.Add(Missing.Value, .Sheets(.ActiveSheet.Name))
                    Try
                        ' Renaming fails if a sheet with this name already exists, so the fallback
                        ' appends the current millisecond (0 to 999). If that name also clashes,
                        ' the exception reaches the outer Catch, which shows the same message.
                        .ActiveSheet.Name = "DuplicateColumns_InRctPymt"
                    Catch ex As Exception
                        .ActiveSheet.Name = "DuplicateColumns_InRctPymt" & "_" & Now.Millisecond
                    End Try

                    ' Row 1 holds three headers: the column name, its letter, and its number. Each
                    ' header is written by selecting the cell and setting the active cell.
                    .ActiveSheet.Range("A1").Select()
                    .ActiveCell.FormulaR1C1 = "DuplicateColumns"
                    .ActiveSheet.Range("B1").Select()
                    .ActiveCell.FormulaR1C1 = "ColumnRange"
                    .ActiveSheet.Range("C1").Select()
                    .ActiveCell.FormulaR1C1 = "ColumnNo"
                    .ActiveSheet.Range("A1:C1").Select()
                    With .Selection
                        .Font.Bold = True
                        .HorizontalAlignment = XlHAlign.xlCenter
                        .VerticalAlignment = XlVAlign.xlBottom
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = XlReadingOrder.xlContext
                        .MergeCells = False
                    End With
                    ' The header row gets a solid fill with automatic pattern colour and no tint.
                    With .Selection.Interior
                        .Pattern = XlPattern.xlPatternSolid
                        .PatternColorIndex = XlColorIndex.xlColorIndexAutomatic
                        .Color = 65535
                        .TintAndShade = 0
                        .PatternTintAndShade = 0
                    End With
                    ' Row 1 is the header, so entry i is written to row i + 2; for example, i = 0
                    ' goes to row 2. The name list and the number list are read with the same
                    ' index, so the number list must hold at least as many entries as the name
                    ' list.
                    For i = 0 To Ary_ListOfDuplicateColumns_Rct.Count - 1
                        .ActiveSheet.Range("A" & (i + 2) & "").Select()
                        .ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumns_Rct(i).ToString
                        .ActiveSheet.Range("B" & (i + 2) & "").Select()
                        ' This turns a 1-based column number into its letter, e.g. "28" becomes
                        ' "AB". 1 to 52 (A to AZ) are listed; a higher number takes its letters
                        ' from the cell address, while column C still shows the raw number.
                        Try
                            If Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "1" Then
                                .ActiveCell.FormulaR1C1 = "A"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "2" Then
                                .ActiveCell.FormulaR1C1 = "B"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "3" Then
                                .ActiveCell.FormulaR1C1 = "C"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "4" Then
                                .ActiveCell.FormulaR1C1 = "D"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "5" Then
                                .ActiveCell.FormulaR1C1 = "E"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "6" Then
                                .ActiveCell.FormulaR1C1 = "F"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "7" Then
                                .ActiveCell.FormulaR1C1 = "G"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "8" Then
                                .ActiveCell.FormulaR1C1 = "H"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "9" Then
                                .ActiveCell.FormulaR1C1 = "I"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "10" Then
                                .ActiveCell.FormulaR1C1 = "J"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "11" Then
                                .ActiveCell.FormulaR1C1 = "K"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "12" Then
                                .ActiveCell.FormulaR1C1 = "L"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "13" Then
                                .ActiveCell.FormulaR1C1 = "M"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "14" Then
                                .ActiveCell.FormulaR1C1 = "N"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "15" Then
                                .ActiveCell.FormulaR1C1 = "O"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "16" Then
                                .ActiveCell.FormulaR1C1 = "P"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "17" Then
                                .ActiveCell.FormulaR1C1 = "Q"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "18" Then
                                .ActiveCell.FormulaR1C1 = "R"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "19" Then
                                .ActiveCell.FormulaR1C1 = "S"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "20" Then
                                .ActiveCell.FormulaR1C1 = "T"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "21" Then
                                .ActiveCell.FormulaR1C1 = "U"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "22" Then
                                .ActiveCell.FormulaR1C1 = "V"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "23" Then
                                .ActiveCell.FormulaR1C1 = "W"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "24" Then
                                .ActiveCell.FormulaR1C1 = "X"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "25" Then
                                .ActiveCell.FormulaR1C1 = "Y"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "26" Then
                                .ActiveCell.FormulaR1C1 = "Z"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "27" Then
                                .ActiveCell.FormulaR1C1 = "AA"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "28" Then
                                .ActiveCell.FormulaR1C1 = "AB"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "29" Then
                                .ActiveCell.FormulaR1C1 = "AC"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "30" Then
                                .ActiveCell.FormulaR1C1 = "AD"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "31" Then
                                .ActiveCell.FormulaR1C1 = "AE"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "32" Then
                                .ActiveCell.FormulaR1C1 = "AF"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "33" Then
                                .ActiveCell.FormulaR1C1 = "AG"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "34" Then
                                .ActiveCell.FormulaR1C1 = "AH"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "35" Then
                                .ActiveCell.FormulaR1C1 = "AI"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "36" Then
                                .ActiveCell.FormulaR1C1 = "AJ"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "37" Then
                                .ActiveCell.FormulaR1C1 = "AK"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "38" Then
                                .ActiveCell.FormulaR1C1 = "AL"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "39" Then
                                .ActiveCell.FormulaR1C1 = "AM"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "40" Then
                                .ActiveCell.FormulaR1C1 = "AN"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "41" Then
                                .ActiveCell.FormulaR1C1 = "AO"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "42" Then
                                .ActiveCell.FormulaR1C1 = "AP"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "43" Then
                                .ActiveCell.FormulaR1C1 = "AQ"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "44" Then
                                .ActiveCell.FormulaR1C1 = "AR"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "45" Then
                                .ActiveCell.FormulaR1C1 = "AS"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "46" Then
                                .ActiveCell.FormulaR1C1 = "AT"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "47" Then
                                .ActiveCell.FormulaR1C1 = "AU"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "48" Then
                                .ActiveCell.FormulaR1C1 = "AV"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "49" Then
                                .ActiveCell.FormulaR1C1 = "AW"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "50" Then
                                .ActiveCell.FormulaR1C1 = "AX"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "51" Then
                                .ActiveCell.FormulaR1C1 = "AY"
                            ElseIf Ary_ListOfDuplicateColumnsNo_Rct(i).ToString = "52" Then
                                .ActiveCell.FormulaR1C1 = "AZ"
                            Else
                                ' For numbers above 52, the letter comes from the address of that
                                ' column in row 1. For example, 53 gives Cells(1,
                                ' 53).Address(False, False) = "BA1", and removing "1" leaves "BA".
                                ' Column letters never contain a "1", so only the row digit is
                                ' removed. A value that CInt cannot convert is caught by the inner
                                ' Catch, which leaves column B blank for that row.
                                .ActiveCell.FormulaR1C1 = CStr(.ActiveSheet.Cells(1, CInt(Ary_ListOfDuplicateColumnsNo_Rct(i).ToString)).Address(False, False)).Replace("1", "")
                            End If
                        Catch ex As Exception
                        End Try
                        .ActiveSheet.Range("C" & (i + 2) & "").Select()
                        ' Column C receives the raw number as text. This line is outside the inner
                        ' Try, so an error here falls to the outer Catch.
                        .ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumnsNo_Rct(i).ToString
                    Next
                    ' The progress bar is ended before the columns are autofitted and the message
                    ' box appears.
                    EndProgressBar()
                    .ActiveSheet.Columns.AutoFit()
                    .ActiveSheet.Range("A1").Select()
                    MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' DisplayAlerts and ScreenUpdating are never switched off by this handler;
                    ' they are switched back on here, and also on the failure path, before
                    ' leaving.
                    .DisplayAlerts = True
                    .ScreenUpdating = True
                End With
                e2TallySoftPro_Status = False
                Frm_OutStanding.Dispose()
                Exit Sub
            End If
        Catch ex As Exception
            ' Any error on the report path shows the same duplicate-column message as a successful
            ' report. A partly written report sheet can remain in the workbook.
            MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            e2TallySoftPro_Status = False
            Frm_OutStanding.Dispose()
            Exit Sub
        End Try

        ' The handler waits here until the user closes the form, and only then disposes it and
        ' continues with the remaining steps.
        Frm_OutStanding.ShowDialog()
        Frm_OutStanding.Dispose()
        Try
            ' AppActivate is given the Excel window caption to bring Excel back to the front after
            ' the modal dialog. A failure here is ignored.
            AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
        Catch ex As Exception
        End Try
        e2TallySoftPro_Status = False
        ' The command is recorded in the most-used functions list under the label "Rct / Pymt"
        ' with the action "Convert2Vouchers".
        e2TSoft_UpdateMostUsedFunctions("Rct / Pymt", "", "Convert2Vouchers")
        Try
            ' Task.Run starts the analytics call on a pool thread, and the returned Task is not
            ' awaited, so the handler returns straight away. The Try covers only starting the
            ' task, not exceptions thrown inside Add_MixPanel. The button and group labels are
            ' read inside the lambda when it runs.
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_ReceiptPayment.Label, Group_TCAAT_DataConversionTool.Label, ""))
        Catch ex As Exception
        End Try
    End Sub
End Class
