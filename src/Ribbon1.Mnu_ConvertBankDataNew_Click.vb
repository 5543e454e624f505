' Runs the bank and cash conversion from the ribbon. It resets shared flags and stops early when
' File_StoredInOneDrive, Multiple_InstanceStatus or File_ReadOnlyStatus reads "Yes" after the
' check that sets it. It then scans the global column-order list for repeated names. If any name
' repeats, it builds a new sheet listing each repeat's name, column letter and one-based position,
' shows a message and returns without opening the form. Otherwise it shows the form modally,
' returns focus to Excel, records usage and sends telemetry on a background task. Most state lives
' in module-level globals filled by helper calls, so the order of calls matters here.
Imports System.Data.OleDb
Imports System.Globalization.CultureInfo
Imports System.Threading
Imports System.Windows.Forms.Ribbon.TabMargin
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports T_CAAT.GlobalFunctions
Imports T_CAAT.GlobalVariable1
Imports T_CAAT.Ribbon1
Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Private Sub Mnu_ConvertBankDataNew_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Mnu_TCAAT_BankCash.Click
        Dim rb As Microsoft.Office.Tools.Ribbon.RibbonButton = TryCast(sender, Microsoft.Office.Tools.Ribbon.RibbonButton)
        ' The flag is set to True only when the sender's Id matches, and to False otherwise. It is
        ' set back to False after the dialog closes. The sender must be a RibbonButton: otherwise
        ' TryCast gives Nothing and reading Id throws outside any Try.
        If CType(rb, Microsoft.Office.Tools.Ribbon.RibbonControl).Id = "Mnu_ConvertBankDataNew_Pro" Then
            syviTorPro_Status = True
        Else
            syviTorPro_Status = False
        End If

        ' Reset on every click so a "Yes" left by an earlier run cannot send this run straight
        ' into the duplicate-sheet branch below the label.
        Duplicate_ColumnAvailable_Bank = "No"

        ' Reset to "No" at the start of each click so no earlier value carries into this run.
        CashAndBankWithValueDate = "No"

        ' An exception from the OneDrive check is swallowed and the handler carries on. It exits
        ' only when one of the two flags already reads "Yes".
        Try
            Verify_WhetherFileSavedInOneDrive()
            If File_StoredInOneDrive = "Yes" Or Multiple_InstanceStatus = "Yes" Then Exit Sub
        Catch ex As Exception

        End Try

        ' The read-only check sits outside any Try, so an exception it raises leaves the handler.
        ' Only the read of the flag is guarded.
        VerifyWhetherExcelReadOnly()
        Try
            If File_ReadOnlyStatus = "Yes" Then Exit Sub
        Catch ex As Exception
        End Try

        ' The activity-log names are emptied here so nothing from an earlier run carries over.
        ActLogWorkbookName = ""
        ActLogWorkSheetName = ""
        ActLogFilePath = ""

        Call IdentifyAndRemove_SpecialCharactersFromWorkSheet()

        ' The form is created before the duplicate scan, so each early exit below must dispose it
        ' without showing it. The active-sheet option is pre-checked.
        Dim frm As New Frm_ConvertRcptAndPymtData
        frm.rb_Activesheet.Checked = True
        ' The three lists are shared globals. Clearing them on each click keeps names and
        ' positions from a previous scan out of this one.
        Ary_DuplicateColumnAvailable_Bank.Clear()
        Ary_ListOfDuplicateColumns_Bank.Clear()
        Ary_ListOfDuplicateColumnsNo_Bank.Clear()
        ' This call must come before the loop, because the loop reads gCFOrderFields.
        Call LoadGlobalVariables()
        ' The first occurrence of a name goes into the seen list, and each later occurrence adds
        ' the name and its one-based position to the two duplicate lists. For example, Date,
        ' Amount, Date gives a seen list of Date and Amount, and one duplicate entry, Date at
        ' position 3. A name that appears three times produces two duplicate entries.
        For i As Integer = 0 To gCFOrderFields.Count - 1
            ' An exception for one field skips only that field, and the scan goes on.
            Try
                If Ary_DuplicateColumnAvailable_Bank.Contains(gCFOrderFields(i).ToString) = True Then
                    Ary_ListOfDuplicateColumns_Bank.Add(gCFOrderFields(i).ToString)
                    ' i + 1 turns the zero-based index into the one-based number that column C
                    ' shows and that the letter lookup uses as a column.
                    Ary_ListOfDuplicateColumnsNo_Bank.Add(i + 1)
                Else
                    Ary_DuplicateColumnAvailable_Bank.Add(gCFOrderFields(i).ToString)
                End If
            Catch ex As Exception

            End Try
        Next
        Try
            ' The empty Then branch leaves the flag at "No" when nothing repeats. The GoTo targets
            ' the label directly below, so control reaches the same place either way.
            If Ary_ListOfDuplicateColumns_Bank.Count = 0 Then
            Else
                Duplicate_ColumnAvailable_Bank = "Yes"
                GoTo LOAD_DUPLICATECOLUMNS_FORM
            End If
        Catch ex As Exception

        End Try
LOAD_DUPLICATECOLUMNS_FORM:
        Try
            If Duplicate_ColumnAvailable_Bank = "Yes" Then
                ' The new sheet is inserted after the active sheet and becomes active. Every later
                ' write goes through ActiveSheet and ActiveCell, so the cell selections in this
                ' branch decide where values land.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Try
                    ' Renaming throws when a sheet already has this name. The fallback appends the
                    ' current millisecond (0 to 999). If that name also clashes, the exception
                    ' reaches the outer Catch, which shows the same message and exits.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InBankCash"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InBankCash_" & Now.Millisecond()
                End Try
                ' Row 1 gets the three headers, and rows below get one duplicate each.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "DuplicateColumns"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnRange"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnNo"

                ' The header cells are made bold and centered and get a solid fill.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:C1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlCenter
                    .VerticalAlignment = Excel.Constants.xlBottom
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlSolid
                    .PatternColorIndex = Excel.Constants.xlAutomatic
                    .Color = 65535
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With

                ' Duplicate i is written to row i + 2, so the first duplicate lands in row 2 just
                ' under the headers.
                For i As Integer = 0 To Ary_ListOfDuplicateColumns_Bank.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i + 2 & "").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumns_Bank(i).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B" & i + 2 & "").Select()
                    ' If the letter lookup fails, column B stays blank for that row, while column
                    ' C is still filled below.
                    Try
                        ' Turns the one-based position into a column letter, for example 1 to A,
                        ' 27 to AA and 52 to AZ. Positions above 52 take their letters from the
                        ' cell address, and column C still shows the number.
                        If Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "1" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "A"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "2" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "B"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "3" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "C"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "4" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "D"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "5" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "E"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "6" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "F"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "7" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "G"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "8" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "H"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "9" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "I"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "10" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "J"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "11" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "K"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "12" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "L"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "13" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "M"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "14" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "N"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "15" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "O"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "16" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "P"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "17" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Q"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "18" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "R"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "19" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "S"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "20" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "T"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "21" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "U"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "22" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "V"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "23" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "W"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "24" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "X"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "25" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Y"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "26" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Z"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "27" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AA"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "28" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AB"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "29" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AC"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "30" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AD"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "31" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AE"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "32" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AF"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "33" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AG"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "34" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AH"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "35" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AI"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "36" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AJ"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "37" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AK"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "38" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AL"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "39" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AM"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "40" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AN"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "41" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AO"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "42" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AP"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "43" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AQ"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "44" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AR"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "45" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AS"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "46" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AT"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "47" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AU"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "48" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AV"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "49" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AW"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "50" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AX"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "51" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AY"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Bank(i).ToString = "52" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AZ"
                        Else
                            ' The letter is taken from the row-1 cell address without dollar
                            ' signs, with "1" stripped out. For example, position 53 gives "BA1",
                            ' which becomes "BA". Column letters contain no digits, so only the
                            ' row number is removed.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, CInt(Ary_ListOfDuplicateColumnsNo_Bank(i).ToString)).Address(False, False)).Replace("1", "")
                        End If

                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("C" & i + 2 & "").Select()
                    ' Column C always gets the raw position, even when the letter could not be
                    ' produced.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumnsNo_Bank(i).ToString
                Next
                EndProgressBar()
                ' Column widths are fitted to the new contents, and A1 is selected so the list is
                ' seen from the top.
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' On this path the handler returns here, so the usage record and telemetry at the
                ' end are skipped.
                MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' DisplayAlerts and ScreenUpdating are set back to True before returning.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                frm.Dispose()
                Exit Sub
            End If
        Catch ex As Exception
            ' Any exception while building the sheet lands here. The user sees the same message,
            ' and any part of the sheet already written stays in the workbook.
            MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            frm.Dispose()
            Exit Sub
        End Try

        ' ShowDialog blocks until the form closes, so whatever the form does finishes before the
        ' lines below run.
        frm.ShowDialog()
        frm.Dispose()

        Try
            ' Excel is brought back to the foreground by its window caption after the modal form.
            ' A failure here is ignored.
            AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
        Catch ex As Exception

        End Try

        syviTorPro_Status = False
        ' A usage entry is recorded with fixed labels, but only when the form was actually shown.
        lanraVik_UpdateMostUsedFunctions("Bank Stmt", "", "Convert2Vouchers")
        Try
            ' Add_MixPanel runs on a thread-pool task that is not awaited. The labels are read
            ' inside the lambda on that thread. The Try catches only a failure to start the task,
            ' not errors raised inside Add_MixPanel.
            System.Threading.Tasks.Task.Run(Function() Add_MixPanel(Mnu_TCAAT_BankCash.Label, Group_TCAAT_DataConversionTool.Label, ""))
        Catch ex As Exception

        End Try

    End Sub
End Class
