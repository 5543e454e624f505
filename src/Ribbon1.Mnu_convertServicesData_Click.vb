' Runs the ribbon command that opens the Frm_ServicesConvertData dialog, after a chain of checks
' that can stop it first. It sets the shared e2TallySoftPro_Status flag from the clicked button's
' Id. It then runs the OneDrive/multiple-instance check and the read-only check, and exits when
' their global result strings equal "Yes". After clearing the log and ledger state, loading
' globals and running the special-character step, it either writes a sheet listing duplicate
' columns and stops, or shows the dialog modally. The order matters because each check writes a
' global string that a later step reads, and each early exit puts the Pro flag back to False.
Imports System.Net.Http
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports WINCERGRDFIX
Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

#Region "TAB - T-CAAT"

#Region "TCAAT - Group Services"


#Region "Form Services Convert Data"


    ''' <summary>
    ''' Wired only to Mnu_TCAAT_ServicesJVs.Click, yet it reads the sender's Id below, so one
    ''' handler serves any button whose Id is compared there.
    ''' </summary>
    Private Sub Mnu_convertServicesData_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ServicesJVs.Click
        ' TryCast yields Nothing instead of throwing when the sender is not a RibbonButton.
        Dim rbntPro As RibbonButton = TryCast(sender, RibbonButton)
        ' The Pro flag is set only when the Id matches exactly. It is reset to False after the
        ' dialog closes and before each early exit.
        If rbntPro.Id = "Mnu_convertServicesData_Pro" Then
            ' A shared flag, not a local one, so code called later in this run can read it while
            ' it stays True.
            e2TallySoftPro_Status = True
        End If

        ' Reset before the checks so a "Yes" left over from an earlier run cannot trigger the
        ' duplicate report. This method never sets it to "Yes", so the report below runs only when
        ' one of the calls between here and the check does.
        Duplicate_ColumnAvailable_JVs = "No"

        Try
            Verify_WhetherFileSavedInOneDrive()
            ' The decision reads the globals set by the check. Only the exact string "Yes" stops
            ' the run. If the check throws, the exception is
            ' swallowed and the run continues.
            If File_StoredInOneDrive = "Yes" Or Multiple_InstanceStatus = "Yes" Then
                ' Cleared before leaving so the Pro state does not carry over into the next
                ' command.
                e2TallySoftPro_Status = False
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' Unlike the OneDrive check, this call is not wrapped in a Try, so an exception it raises
        ' leaves the handler at once.
        VerifyWhetherExcelReadOnly()

        Try
            ' As above, the global flag decides. Only "Yes" exits.
            If File_ReadOnlyStatus = "Yes" Then
                e2TallySoftPro_Status = False
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        ''Clear variables------------Start
        finalsheetname = Nothing
        ' Clears the additional-ledger state and the three ActLog names, so values from a previous
        ' conversion are not reused in this run.
        ClearAdditionalLedgerValues()
        ActLogWorkbookName = ""
        ActLogWorkSheetName = ""
        ActLogFilePath = ""
        ''Clear variables------------End

        ''Load Global Variable
        LoadGlobalVariables()

        ' Runs after LoadGlobalVariables and before the duplicate-column check that reads
        ' Duplicate_ColumnAvailable_JVs.
        IdentifyAndRemove_SpecialCharactersFromWorkSheet()

        ' Created before the duplicate check so that both the report path and the normal path can
        ' dispose of the same instance.
        Dim Frm_ServicesConvertData As New Frm_ServicesConvertData

        ' Sets the active-sheet option as the default choice before the dialog can be shown.
        Frm_ServicesConvertData.rb_Activesheet.Checked = True

        ' If an exception occurs while building the report, the report is cut short and the
        ' code still exits without opening the dialog below.
        Try
            ' Only the exact string "Yes" builds the report; any other value goes straight on to
            ' the dialog.
            If Duplicate_ColumnAvailable_JVs = "Yes" Then


                ' The first argument (Before) is omitted and the second is After, so the new sheet
                ' goes right after the current active sheet and becomes the active sheet. The
                ' cells written below therefore land on it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Try
                    ' Renaming fails if the workbook already has a sheet with this name, for
                    ' example from an earlier run. The catch then appends the current millisecond
                    ' (0 to 999), giving a name such as DuplicateColumns_InJVs_437.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InJVs"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InJVs_" & Now.Millisecond
                End Try
                ' Each header is written by selecting the cell and setting ActiveCell, so the
                ' active sheet must still be the new one.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "DuplicateColumns"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnRange"

                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnNo"

                ' The three header cells are selected together so the With blocks below format
                ' them through Selection.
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


                ' Fills the selected header cells with a solid colour; only A1:C1 is still
                ' selected at this point.
                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlBoth
                    .PatternColorIndex = Excel.Constants.xlAutomatic
                    .Color = 65535
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With

                ' Reads the name list and the number list by the same index i, so the two lists
                ' must be in step. Row i + 2 skips the header row, so i = 0 writes row 2. An empty
                ' list leaves only the headers.
                For i = 0 To Ary_ListOfDuplicateColumns_JVs.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i + 2 & "").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumns_JVs(i).ToString()


                    ' Column B receives the letter form of the column number. An error while
                    ' converting it is swallowed, which leaves this B cell empty while the row
                    ' still gets its A and C values.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B" & i + 2 & "").Select()

                    Try
                        ' Maps column numbers 1 to 52 to letters. 1 to 26 give A to Z, and 28
                        ' gives AB (26 + 2). A higher number takes its letters from the cell address.
                        ' Column C still gets the raw value.
                        If Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "1" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "A"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "2" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "B"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "3" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "C"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "4" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "D"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "5" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "E"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "6" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "F"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "7" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "G"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "8" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "H"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "9" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "I"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "10" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "J"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "11" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "K"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "12" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "L"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "13" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "M"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "14" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "N"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "15" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "O"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "16" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "P"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "17" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Q"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "18" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "R"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "19" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "S"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "20" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "T"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "21" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "U"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "22" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "V"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "23" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "W"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "24" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "X"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "25" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Y"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "26" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Z"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "27" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AA"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "28" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AB"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "29" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AC"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "30" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AD"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "31" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AE"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "32" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AF"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "33" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AG"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "34" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AH"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "35" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AI"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "36" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AJ"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "37" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AK"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "38" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AL"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "39" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AM"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "40" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AN"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "41" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AO"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "42" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AP"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "43" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AQ"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "44" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AR"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "45" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AS"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "46" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AT"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "47" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AU"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "48" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AV"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "49" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AW"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "50" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AX"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "51" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AY"
                        ElseIf Ary_ListOfDuplicateColumnsNo_JVs(i).ToString() = "52" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AZ"
                        Else
                            ' For numbers above 52, row 1 of that column gives a relative address
                            ' without "$", such as "BA1" for 53, and removing "1" leaves "BA".
                            ' Column letters contain no digits, so only the row number is removed.
                            ' A value that CInt cannot convert throws and is caught below.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, CInt(Ary_ListOfDuplicateColumnsNo_JVs(i).ToString())).Address(False, False)).Replace("1", "")
                        End If
                    Catch ex As Exception

                    End Try


                    Globals.ThisAddIn.Application.ActiveSheet.Range("C" & i + 2 & "").Select()
                    ' This write is outside the inner Try, so an error here goes to the outer
                    ' catch, which shows the message and exits.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumnsNo_JVs(i).ToString()
                Next

                ' The progress bar is closed before the message box so that it does not stay on
                ' screen behind the modal message.
                EndProgressBar()

                ' Columns are autofitted after all rows are written, so the widths match the
                ' longest name and letter entries.
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                System.Windows.Forms.MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Both settings are forced to True on this exit path, whatever their earlier
                ' state, so Excel shows alerts and redraws the screen again once the handler
                ' returns.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The form was never shown on this path, yet it is still disposed before the
                ' handler returns.
                Frm_ServicesConvertData.Dispose()
                e2TallySoftPro_Status = False
                Exit Sub
            End If
        Catch ex As Exception
            ' Same clean-up and message as the normal report exit, so even a part-built report
            ' ends with the user told to remove the duplicate columns.
            EndProgressBar()
            System.Windows.Forms.MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Frm_ServicesConvertData.Dispose()
            e2TallySoftPro_Status = False
            Exit Sub
        End Try


        ' ShowDialog blocks until the form closes. The conversion work chosen in the form
        ' therefore finishes before the Dispose and the flag reset below.
        Frm_ServicesConvertData.ShowDialog()
        Frm_ServicesConvertData.Dispose()

        Try
            ' Brings the Excel window, found by its caption, back to the front after the modal
            ' dialog closes. A failure, for example when no workbook is active, is ignored.
            AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
        Catch ex As Exception

        End Try

        'Reset e2TallySoftPro_Status Variable
        e2TallySoftPro_Status = False

        'Update Most Used Function
        e2TSoft_UpdateMostUsedFunctions("Services/JV(s)", "", "Convert2Vouchers")

        Try
            ' Task.Run starts the call in the background without waiting for it. The Try only
            ' catches errors raised while starting the task; an exception thrown inside
            ' Add_MixPanel stays in the returned task and does not reach this catch. The labels of
            ' the button and its group are passed as they currently read on the ribbon.
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_ServicesJVs.Label, Me.Group_TCAAT_DataConversionTool.Label, ""))
        Catch ex As Exception
        End Try
    End Sub
#End Region


#End Region

#End Region
End Class
