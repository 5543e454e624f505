' Runs the ribbon command that opens the purchase conversion dialog on the active worksheet, but
' first it checks whether the workbook is stored in OneDrive, whether Excel has multiple instances
' open, and whether the workbook is read-only. If the duplicate-column flag reads "Yes" after the
' sheet preparation calls, the handler does not open the dialog. It adds a report sheet that lists
' each duplicate header with its column letter and number, shows a message and stops. Otherwise it
' relabels the shared sales form with purchase wording, shows it modally, records usage and fires
' an analytics event. Shared module-level values connect this handler to the helpers it calls: the
' pro status flag, the duplicate lists, the activity-log fields and the return-value string.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
Imports System.Management
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Windows.Forms
Imports System.Data
Imports System.Net.Http
Imports Newtonsoft
Imports System.Threading
Imports Mixpanel
Imports System.Drawing
Imports System.Net.Mail
Imports WINCER_GRD
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic.Logging
Imports itextsharp
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' The pro flag is raised only when the clicked button's Id equals
    ''' "Mnu_PurchaseDataConvert_Pro". Each early exit and the normal end of the handler set it back
    ''' to False.
    ''' </summary>
    Private Sub Mnu_PurchaseDataConvert_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_PurchaseReturns.Click
        Dim Control_Name As Microsoft.Office.Tools.Ribbon.RibbonButton = TryCast(sender, Microsoft.Office.Tools.Ribbon.RibbonButton)
        ' Any other button Id leaves the flag at whatever value it already held.
        If Control_Name.Id = "Mnu_PurchaseDataConvert_Pro" Then
            syviTorPro_Status = True
        End If

        ' The flag is reset before the preparation calls below. Only code that runs after this
        ' point can turn it to "Yes", so a value left over from an earlier run cannot trigger the
        ' duplicate report.
        Duplicate_ColumnAvailable_Purc = "No"
        Dim Frm As Frm_SalesData
        Try
            ' The verification call sets File_StoredInOneDrive, and Multiple_InstanceStatus is
            ' read on the next line. Any exception in this block is swallowed, so a failing check
            ' lets the command continue instead of blocking it.
            Verify_WhetherFileSavedInOneDrive()
            ' The condition uses Or, so either a OneDrive-stored file or a second Excel instance
            ' is enough to cancel the command.
            If File_StoredInOneDrive = "Yes" Or Multiple_InstanceStatus = "Yes" Then
                syviTorPro_Status = False
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' This call sits outside the Try, so an exception from it propagates. Only the read of
        ' File_ReadOnlyStatus below is protected.
        VerifyWhetherExcelReadOnly()
        Try
            If File_ReadOnlyStatus = "Yes" Then
                syviTorPro_Status = False
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' These statements clear the final sheet name, the extra ledger values and the
        ' activity-log workbook, sheet and path before the form opens, so none of them carries
        ' over from an earlier conversion.
        finalsheetname = Nothing
        ClearAdditionalLedgerValues()
        ActLogWorkbookName = ""
        ActLogWorkSheetName = ""
        ActLogFilePath = ""
        ' Sheet preparation runs before the duplicate check below. The duplicate decision
        ' therefore reflects the worksheet as it stands after this call.
        IdentifyAndRemove_SpecialCharactersFromWorkSheet()
        Frm = New Frm_SalesData
        ' CheckReturnvalue is shared state and is set to "purchase" before the form opens. The
        ' form is created as Frm_SalesData, and the dialog is also switched to the active-sheet
        ' option.
        CheckReturnvalue = "purchase"
        Frm.rb_Activesheet.Checked = True
        Try
            If Duplicate_ColumnAvailable_Purc = "Yes" Then
                ' Adding the sheet after the current active sheet makes the new sheet active.
                ' Every following ActiveSheet and ActiveCell reference therefore writes to this
                ' report sheet and not to the user's data.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Try
                    ' Excel raises an error if a sheet already has this name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InPurc"
                Catch ex As Exception
                    ' On a name clash, the current millisecond (0 to 999) is appended, giving for
                    ' example "DuplicateColumns_InPurc_417".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InPurc_" & Now.Millisecond
                End Try
                ' The header row gets three titles: the duplicate header text, its column letter,
                ' and its column number.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "DuplicateColumns"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnRange"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnNo"
                ' The header cells are bold and centred, with a solid fill. The Color value 65535
                ' is red 255 and green 255 in Excel's RGB encoding, which gives a yellow fill.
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
                    .Color = 65535
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With
                ' Data rows start at row 2, so index 0 lands directly under the headers.
                ' Ary_ListOfDuplicateColumnsNo_Purc is read at the same index as the header list,
                ' so the two lists must stay in step and have matching counts.
                For AS1 As Integer = 0 To Ary_ListOfDuplicateColumns_Purc.Count - 1
                    ' The header name goes in column A. Appending an empty string turns the list
                    ' item into plain text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & AS1 + 2 & "").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumns_Purc.Item(AS1).ToString & ""
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B" & AS1 + 2 & "").Select()
                    Try
                        ' The column number, held as text, is converted to an Excel column letter.
                        ' For example, "1" gives "A", "26" gives "Z", "27" gives "AA" and "28"
                        ' gives "AB". Numbers above 52, or text that matches none of the branches,
                        ' leave column B empty.
                        If Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "1" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "A"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "2" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "B"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "3" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "C"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "4" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "D"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "5" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "E"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "6" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "F"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "7" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "G"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "8" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "H"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "9" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "I"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "10" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "J"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "11" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "K"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "12" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "L"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "13" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "M"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "14" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "N"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "15" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "O"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "16" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "P"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "17" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Q"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "18" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "R"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "19" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "S"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "20" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "T"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "21" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "U"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "22" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "V"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "23" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "W"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "24" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "X"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "25" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Y"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "26" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Z"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "27" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AA"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "28" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AB"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "29" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AC"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "30" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AD"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "31" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AE"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "32" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AF"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "33" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AG"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "34" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AH"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "35" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AI"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "36" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AJ"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "37" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AK"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "38" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AL"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "39" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AM"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "40" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AN"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "41" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AO"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "42" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AP"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "43" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AQ"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "44" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AR"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "45" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AS"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "46" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AT"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "47" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AU"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "48" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AV"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "49" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AW"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "50" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AX"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "51" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AY"
                        ElseIf Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString = "52" Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AZ"
                        End If
                    Catch ex As Exception
                    End Try
                    ' Column C receives the raw column number exactly as stored, whether or not a
                    ' letter was found for it.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C" & AS1 + 2 & "").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Ary_ListOfDuplicateColumnsNo_Purc.Item(AS1).ToString & ""
                Next
                ' After the loop, the columns are autofitted and A1 is selected so the report
                ' opens at its top.
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The message tells the user to delete the duplicate columns and run the command
                ' again. The dialog form is never shown on this path.
                MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' DisplayAlerts and ScreenUpdating are turned back on here because the handler
                ' returns before reaching the normal end.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                syviTorPro_Status = False
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' The form is the sales form, so these three labels are rewritten with purchase wording
        ' before it is displayed: the discount caption, the sales option and the sales-return
        ' option.
        Frm.Label74.Text = "Discount " & vbNewLine & "Received :"
        Frm.rb_Sales.Text = "Purchase"
        Frm.RB_SalesReturn.Text = "Purchase Return"

        ' ShowDialog blocks this handler until the user closes the form. Dispose then releases the
        ' form's resources, because a modal form is not disposed when it closes.
        Frm.ShowDialog()
        Frm.Dispose()

        Try
            ' AppActivate uses the Excel window caption to bring Excel back to the foreground
            ' after the modal form. A failure here is ignored.
            AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
        Catch ex As Exception
        End Try
        ' The pro flag is cleared only after the dialog has closed, so code that runs while the
        ' form is open still sees its value.
        syviTorPro_Status = False
        ' Usage is recorded under "Purchases" with the "Convert2Vouchers" tag, with an empty
        ' second argument.
        lanraVik_UpdateMostUsedFunctions("Purchases", "", "Convert2Vouchers")
        Try
            ' Task.Run starts the Mixpanel call on a thread-pool thread and does not wait for it,
            ' and t is never awaited. The Try therefore catches only errors raised while starting
            ' the task. Exceptions thrown inside Add_MixPanel itself stay in the task.
            Dim t = System.Threading.Tasks.Task.Run(Function() Add_MixPanel(Mnu_TCAAT_PurchaseReturns.Label, Group_TCAAT_DataConversionTool.Label, ""))
        Catch ex As Exception

        End Try

    End Sub

End Class
