' Imports attendance masters from the checked worksheets of the active Excel workbook, and reacts
' to the form's option controls. For each checked sheet, ImportAttendanceMasters deletes blank
' rows, runs ValidateMandatoryField and reads row 1 for a known header. It then hands the work to
' a new Frm_ImportCostCategory, choosing import or update from rb_Import and XML output from
' rb_XML. The form fields ShtName, exitsub and processThread carry state between these steps. The
' event handlers reload the lists of sheets when the mode or module options change, and show or
' hide the folder and file controls.
Imports System.Windows
Imports Microsoft.Office.Interop.Excel
Imports System.Xml.XPath
Imports System.Data.Odbc
Imports Microsoft.Office.Tools.Excel
Imports PRISAREX_PF

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each checked item of chkl_ModulesMasters is used as a worksheet name. The first known header
    ''' found in row 1 decides which routine runs, so each sheet runs at most one routine.
    ''' </summary>
    Protected Sub ImportAttendanceMasters()
        processThread.Show("Importing Costcentre Masters...Please wait.")
        Dim rowct As Integer

        For i = 0 To chkl_ModulesMasters.CheckedItems.Count - 1
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_ModulesMasters.CheckedItems(i).ToString).Select()
            rowct = 1
            ' rowct takes the used range's column count and sets the upper bound of the header
            ' scan below.
            rowct = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' ShtName is kept so the sheet can be selected again by name before each header check
            ' and named in the error message.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                Dim SelectedCells As Microsoft.Office.Interop.Excel.Range
                ' Selecting UsedRange and then reading Selection gives the sheet's used cells as
                ' one Range.
                SelectedCells = Globals.ThisAddIn.Application.Selection
                If SelectedCells IsNot Nothing Then
                    Dim blankrows As Integer
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    blankrows = 0

                    ' Rows are walked from the bottom up because each delete shifts the rows below
                    ' it upward. For example, with rows 3 and 4 blank, a top-down walk deletes row
                    ' 3, row 4 moves into row 3, and the next step looks at the new row 4, so that
                    ' blank row is never checked.
                    For x = SelectedCells.Rows.Count To 1 Step -1
                        Dim oRange As Microsoft.Office.Interop.Excel.Range
                        oRange = SelectedCells.Cells(x, 1).EntireRow
                        ' CountA counts the non-empty cells across the entire worksheet row. A
                        ' result of 0 means nothing is in that row anywhere, not only inside the
                        ' used range.
                        If Globals.ThisAddIn.Application.WorksheetFunction.CountA(oRange) = 0 Then  'if row is empty
                            blankrows = blankrows + 1
                            ' The notice and the two-second pause happen only on the first blank
                            ' row of each sheet, because blankrows is reset per sheet. Any later
                            ' blank rows are deleted without a message.
                            If blankrows = 1 Then
                                processThread.Show("Blank rows are being deleted...Please wait")
                                System.Threading.Thread.Sleep(2000)
                            End If
                            oRange.Delete()  'delete empty row
                        End If
                    Next

                    ' EndPrb runs after the cleanup whether or not any rows were deleted.
                    EndPrb()

                End If
            Catch ex As Exception
                ' Any failure during cleanup ends the whole import, so the remaining checked
                ' sheets are not processed.
                EndPrb()
                System.Windows.Forms.MessageBox.Show("Blank rows could not be removed from sheet " & ShtName & ": " & ex.Message)
                Exit Sub
            End Try

            ' exitsub is set by the validation. When it is True, the import stops for this sheet
            ' and for every later sheet.
            ValidateMandatoryField()
            If exitsub = True Then
                Exit Sub
            End If

            ' rn counts across the columns of row 1, from column 1 to rowct.
            For rn = 1 To rowct

                ' The sheet is selected again before each check so that ActiveSheet.Cells reads
                ' this sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Select()
                ' Either header form matches here. rb_Import alone decides whether types are
                ' imported or updated.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rn).Value = "Attendance Type Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rn).Value = "New Attendance Type Name" Then
                    Dim Formd As New Frm_ImportCostCategory
                    ' XML mode sets AsXMlData and savePAth before the call. Otherwise the new
                    ' form's own defaults apply.
                    If rb_XML.Checked = True Then
                        Formd.AsXMlData = True
                        Formd.savePAth = txt_FolderPath.Text
                    End If
                    If rb_Import.Checked = True Then
                        Formd.ImportAttendanceTypes()
                    Else
                        Formd.UpdateAttendanceTypes()
                    End If
                    ' Exit For ends the header scan once a routine has run for this sheet.
                    Exit For

                ElseIf Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rn).Value = "Employee Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rn).Value = "New Employee Name" Then
                    ' An employee header is routed the same way, with the same XML and mode rules,
                    ' to the employee info routines.
                    Dim Formu As New Frm_ImportCostCategory
                    If rb_XML.Checked = True Then
                        Formu.AsXMlData = True
                        Formu.savePAth = txt_FolderPath.Text
                    End If
                    If rb_Import.Checked = True Then
                        Formu.ImportEmployeeInfo()
                    Else
                        Formu.UpdateEmployeeInfo()
                    End If
                    Exit For

                End If
            Next rn
        Next i

    End Sub


    ''' <summary>
    ''' Clears the "all modules" box, then reloads the sheet list for the current mode. If neither
    ''' rb_Import nor rb_Alter is checked, nothing is reloaded.
    ''' </summary>
    Private Sub chk_CostCentres_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CostCentres.CheckedChanged
        chk_AllModuleMasters.Checked = False

        If rb_Import.Checked = True Then
            Load_Sheets_With_Masters_CC_Or_BW()
        ElseIf rb_Alter.Checked = True Then
            Load_Sheets_With_Masters_CC_Or_BW_Alter()
        End If
    End Sub

    ''' <summary>
    ''' Always loads the import list. rb_Import_CheckedChanged keeps this box disabled outside
    ''' import mode.
    ''' </summary>
    Private Sub chk_BillWise_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BillWise.CheckedChanged
        chk_AllModuleMasters.Checked = False
        Load_Sheets_With_Masters_CC_Or_BW()
    End Sub

    Private Sub chk_Attendance_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Attendance.CheckedChanged
        chk_AllModuleMasters.Checked = False

        If rb_Import.Checked = True Then
            Load_Sheets_With_Masters_CC_Or_BW()
        ElseIf rb_Alter.Checked = True Then
            Load_Sheets_With_Masters_CC_Or_BW_Alter()
        End If
    End Sub


    ''' <summary>
    ''' The event also fires when the button is unchecked, but only the checked case does any work.
    ''' </summary>
    Private Sub rb_Inventories_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Inventories.CheckedChanged
        If rb_Inventories.Checked = True Then
            chk_SelectAll.Checked = False

            If rb_Import.Checked = True Then
                Load_Sheets_With_Masters_Acc_Or_Inv()
            ElseIf rb_Alter.Checked = True Then
                Load_Sheets_With_Masters_Acc_Or_Inv_Alter()
            End If

        End If
    End Sub


    Private Sub rb_Accounting_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Accounting.CheckedChanged
        If rb_Accounting.Checked = True Then
            chk_SelectAll.Checked = False

            If rb_Import.Checked = True Then
                Load_Sheets_With_Masters_Acc_Or_Inv()
            ElseIf rb_Alter.Checked = True Then
                Load_Sheets_With_Masters_Acc_Or_Inv_Alter()
            End If

            ' If no accounting sheets are found, the button unchecks itself. That fires this
            ' handler again with Checked False, which does nothing.
            If sheetNamescontainingAccMasters.Count = 0 Then
                MessageBox.Show(Me, "Current workbook does not contain Accounting masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                rb_Accounting.Checked = False
            Else
            End If
        Else
        End If
    End Sub


    ''' <summary>
    ''' Checks or clears every item in chkl_Masters to match the box.
    ''' </summary>
    Private Sub chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SelectAll.CheckedChanged
        If chk_SelectAll.Checked = True Then
            SelectAll(chkl_Masters)
        Else
            UnSelectAll(chkl_Masters)
        End If
    End Sub

    ''' <summary>
    ''' Does the same for chkl_ModulesMasters. The module handlers above clear this box when a
    ''' single module is toggled.
    ''' </summary>
    Private Sub chk_AllModuleMasters_CheckedChanged(sender As Object, e As EventArgs) Handles chk_AllModuleMasters.CheckedChanged
        If chk_AllModuleMasters.Checked = True Then
            SelectAll(chkl_ModulesMasters)
        Else
            UnSelectAll(chkl_ModulesMasters)
        End If
    End Sub

    ''' <summary>
    ''' The folder controls are needed only for XML output, where txt_FolderPath becomes the save
    ''' path.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked = True Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Tally mode hides the folder controls but leaves txt_FolderPath's text unchanged.
    ''' </summary>
    Private Sub rb_TAlly_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Tally.CheckedChanged
        If rb_Tally.Checked = True Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub

    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath.ToString
        End If
    End Sub

    ''' <summary>
    ''' Restores ScreenUpdating, which the blank-row cleanup turns off, and DisplayAlerts before
    ''' closing.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Me.Close()

    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            ' Any error while opening the help file is ignored.
            System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Import_Masters.html")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rb_Import_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Import.CheckedChanged
        If rb_Import.Checked = True Then
            chk_BillWise.Enabled = True
        Else
            chk_BillWise.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Switching to alter mode reloads the sheet lists for altering.
    ''' </summary>
    Private Sub rb_Update_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Alter.CheckedChanged
        If rb_Alter.Checked = True Then
            load_Sheets_with_Masters_Alter()
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Frm As New Frm_TCAAT_TipOftheDay
        Frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Hides the controls for a new workbook's folder and file name when the active workbook is
    ''' chosen.
    ''' </summary>
    Private Sub rb_Activeworkbook_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Activeworkbook.CheckedChanged
        If rb_Activeworkbook.Checked = True Then
            txt_folderNewWb.Visible = False
            btn_BrowseForNewWB.Visible = False
            lbl_fileNAme.Visible = False
            txt_FileName.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows those controls when output goes to a new workbook.
    ''' </summary>
    Private Sub rb_NewWB_CheckedChanged(sender As Object, e As EventArgs) Handles rb_NewWB.CheckedChanged
        If rb_NewWB.Checked = True Then
            txt_folderNewWb.Visible = True
            btn_BrowseForNewWB.Visible = True
            lbl_fileNAme.Visible = True
            txt_FileName.Visible = True
        End If
    End Sub

    Private Sub btn_BrowseForNewWB_Click(sender As Object, e As EventArgs) Handles btn_BrowseForNewWB.Click
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txt_folderNewWb.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' CheckIfTallyOpen sets TallyNtOpen. A value of "Yes" reverts the box, which fires this
    ''' handler again on its unchecked branch and re-enables chk_MandatoryData. Otherwise mandatory
    ''' data is forced on and locked.
    ''' </summary>
    Private Sub chk_withTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles chk_withTallyData.CheckedChanged
        If chk_withTallyData.Checked = True Then
            CheckIfTallyOpen()
            If TallyNtOpen = "Yes" Then
                chk_withTallyData.Checked = False
                Exit Sub
            Else
                chk_MandatoryData.Checked = True
                chk_MandatoryData.Enabled = False
            End If
        Else
            If chk_withTallyData.Checked = False Then
                chk_MandatoryData.Enabled = True
            End If
        End If

    End Sub

End Class
