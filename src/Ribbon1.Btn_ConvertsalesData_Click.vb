' Handles the sales-and-returns ribbon command: it checks whether the workbook can be used, then
' either opens the sales data conversion dialog or reports duplicate columns on a new sheet.
' Shared class fields carry state between steps. The OneDrive, multiple-instance and read-only
' checks set status strings that this handler reads right after each call.
' Duplicate_ColumnAvailable is reset here and read again after the worksheet preparation. When
' duplicates are flagged, a report sheet is built and the command ends without showing the dialog.
' Otherwise the dialog runs modally, then usage is logged and an analytics call is started in the
' background.
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits RibbonBase

#Region "Sales Returns"
    Private Sub Btn_ConvertsalesData_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_SalesReturns.Click
        ' The sender is cast so its Id can be read. The Pro flag set below is a class field, not a
        ' local, so it stays set for everything this run calls until the Finally block resets it.
        Dim ribctrl As RibbonButton = TryCast(sender, RibbonButton)
        ' Pro mode is chosen by the button Id. It is cleared again when the command ends.
        If ribctrl.Id = "btn_ConvertsalesData_Pro" Then
            syviTorPro_Status = True
        End If
        ' The flag is reset at the start of every run, so a "Yes" read further down can only come
        ' from a call made during this command, not from an earlier one.
        Duplicate_ColumnAvailable = "No"
        ' The form is declared outside the Try so the Finally block can reach it and dispose it,
        ' whichever path the handler leaves by.
        Dim frm_SalesData As Frm_SalesData = Nothing
        Try

            'Check whether the file is stored in OneDrive
            Verify_WhetherFileSavedInOneDrive()
            ' The inner Try/Catch swallows any error raised while reading the status fields.
            ' Either status being "Yes" ends the command, and the Finally block still runs. VB's
            ' Or evaluates both comparisons.
            Try
                If File_StoredInOneDrive = "Yes" Or Multiple_InstanceStatus = "Yes" Then
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            ' This runs only after the OneDrive and instance checks have passed. It sets
            ' File_ReadOnlyStatus, which is read immediately afterwards.
            VerifyWhetherExcelReadOnly()
            Try
                If File_ReadOnlyStatus = "Yes" Then
                    Exit Sub
                End If
            Catch ex As Exception
            End Try


            ' The output sheet name, the ledger values and the activity-log workbook, sheet and
            ' path are cleared before each run, so values from a previous command do not carry
            ' into this one.
            finalsheetname = Nothing
            ClearAdditionalLedgerValues()
            ActLogWorkbookName = ""
            ActLogWorkSheetName = ""
            ActLogFilePath = ""
            ' Special characters are removed from the worksheet before the form is created and
            ' before the duplicate-column flag is examined.
            Call IdentifyAndRemove_SpecialCharactersFromWorkSheet() ''Remove the special characters
            ' The form is built before the duplicate check. Both exits below therefore happen with
            ' a live instance, which the Finally block disposes.
            frm_SalesData = New Frm_SalesData
            ' CheckReturnvalue is a shared field, set to "sales" to mark which conversion this run
            ' belongs to.
            CheckReturnvalue = "sales"
            ' The dialog opens with the active-sheet option already selected.
            frm_SalesData.rb_Activesheet.Checked = True
            Try
                If Duplicate_ColumnAvailable = "Yes" Then
                    ' Excel activates a newly added sheet. From here on, every ActiveSheet
                    ' reference points to this report sheet, placed just after the sheet the user
                    ' was on.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))

                    Try
                        ' The first attempt uses the plain report name. The catch below supplies a
                        ' fallback name.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InSales"
                    Catch ex As Exception
                        ' Excel sheet names must be unique, so the rename above throws when a
                        ' sheet of that name already exists. The suffix is the current
                        ' millisecond, 0 to 999. For example, "DuplicateColumns_InSales_437" is 28
                        ' characters, within Excel's 31-character limit. If this name also
                        ' clashes, the catch around the whole block ends the command without
                        ' opening the dialog.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InSales_" & Now.Millisecond
                    End Try

                    ' Each cell is selected first and then written through ActiveCell. Text
                    ' assigned through FormulaR1C1 is stored as a plain value. Row 1 receives the
                    ' three headers: name, letter, number.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "DuplicateColumns"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnRange"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnNo"
                    'Highlight the RangeColumns
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:C1").Select()
                    With Globals.ThisAddIn.Application.Selection.Font
                        .Bold = True
                    End With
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
                        .Pattern = Excel.Constants.xlBoth
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        ' This fill colour applies only to the header row. Data rows keep the
                        ' default format.
                        .Color = 65535
                        .TintAndShade = 0
                        .PatternTintAndShade = 0

                    End With
                    ' The two duplicate arrays are read in parallel by the same index, so the
                    ' number array must be at least as long as the name array. Index a goes to row
                    ' a+2. For example, a=0 writes its name, letter and number into A2, B2 and C2.
                    For a As Integer = 0 To Ary_ListOfDuplicateColumns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & (a + 2) & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumns(a).ToString & ""
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" & (a + 2) & "").Select()
                        ' Each row has its own Try. If one letter lookup fails, that B cell stays
                        ' empty and the loop still writes column C and moves on to the next row.
                        Try

                            ' Turns the 1-based column number into its letter, listing A to AZ directly.
                            ' For example, 27 gives "AA" and 52 gives "AZ". A number above 52
                            ' takes its letters from the cell address, and column C gets the number.
                            If Ary_ListOfDuplicateColumnsNo(a).ToString = "1" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "A"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "2" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "B"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "3" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "C"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "4" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "D"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "5" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "E"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "6" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "F"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "7" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "G"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "8" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "H"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "9" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "I"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "10" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "J"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "11" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "K"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "12" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "L"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "13" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "M"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "14" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "N"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "15" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "O"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "16" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "P"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "17" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Q"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "18" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "R"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "19" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "S"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "20" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "T"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "21" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "U"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "22" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "V"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "23" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "W"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "24" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "X"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "25" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Y"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "26" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Z"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "27" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AA"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "28" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AB"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "29" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AC"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "30" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AD"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "31" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AE"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "32" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AF"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "33" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AG"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "34" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AH"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "35" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AI"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "36" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AJ"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "37" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AK"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "38" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AL"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "39" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AM"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "40" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AN"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "41" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AO"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "42" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AP"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "43" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AQ"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "44" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AR"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "45" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AS"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "46" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AT"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "47" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AU"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "48" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AV"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "49" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AW"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "50" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AX"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "51" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AY"
                            ElseIf Ary_ListOfDuplicateColumnsNo(a).ToString = "52" Then
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AZ"
                            Else
                                ' Column 53 shows how this works: Cells(1,53).Address(False,False)
                                ' gives "BA1", and Replace("1","") gives "BA". Column letters
                                ' contain no digits, so only the row number "1" is removed. A
                                ' non-numeric entry makes CInt throw, which the row's Catch
                                ' absorbs.
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, CInt(Ary_ListOfDuplicateColumnsNo(a).ToString)).Address(False, False)).Replace("1", "")
                            End If
                        Catch ex As Exception
                        End Try

                        ' Column C receives the raw column number as text, even when the letter in
                        ' column B could not be produced.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C" & (a + 2) & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumnsNo(a).ToString & ""
                    Next a
                    ' The columns are sized to fit their contents, and A1 is selected so the
                    ' report opens at its top-left corner.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    ' After the report is built, the user is told to remove the duplicates and run
                    ' the command again. Alerts and screen updating are set back on before
                    ' leaving, and the dialog is never shown on this path.
                    System.Windows.Forms.MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
                ' An error anywhere in building the report gives the same message and settings, so
                ' the command still ends without the dialog. The report sheet may be left partly
                ' filled.
                System.Windows.Forms.MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
TryagainSales:
            ' The label text is set just before showing the form. vbCrLf splits it over two lines.
            frm_SalesData.Label74.Text = "Discount " & vbCrLf & "Allowed :"
            ' ShowDialog blocks until the user closes the form. All conversion work for this
            ' command happens inside the dialog, before execution continues here.
            frm_SalesData.ShowDialog()

            Try
                ' Activating the window by the Excel caption brings Excel back to the front after
                ' the modal dialog closes. Any failure is ignored.
                AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
            Catch
            End Try
            ' Pro mode is turned off as soon as the dialog returns, before logging. The Finally
            ' block clears it again for the paths that exit early.
            syviTorPro_Status = False
            ' The usage counter is updated only on the normal path. None of the early exits above
            ' reach this line.
            lanraVik_UpdateMostUsedFunctions("Sales", "", "Convert2Vouchers")
            ' Task.Run starts the analytics call on a thread-pool thread and does not wait for it.
            ' The handler returns immediately, and any exception thrown inside that task is not
            ' seen here.
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_SalesReturns.Label, Group_TCAAT_DataConversionTool.Label, ""))

        Catch ex As Exception
        Finally
            ' Clears Pro mode and releases the dialog on every exit path.
            syviTorPro_Status = False
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
            ' The null check covers exits taken before the form was created.
            If frm_SalesData IsNot Nothing Then frm_SalesData.Dispose()
        End Try

    End Sub

#End Region


End Class
