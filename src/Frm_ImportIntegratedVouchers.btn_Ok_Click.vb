' Handles the OK button of the voucher import form and runs one of two flows, chosen by the shared
' ValidateOrImport value. "Validate" cleans the active sheet and checks it, either for mandatory
' data alone or also against company masters from the accounting application. It then writes a
' Validation_Summary sheet and records the outcome in a local Access database. "Import" offers to
' skip validation when that database shows the same workbook was already found valid, otherwise
' validates first, then calls an import routine chosen by the voucher-kind radio buttons and the
' cost-centre and bill-wise boxes, and can write a Stats sheet. Both flows share module-level
' state with the helpers they call (the DB_* fields, ValidationSummaryData, statsdt and the
' date-limit and mandatory-data flags), and every path that does not leave early reaches the
' FinishImport label for cleanup.
Imports System.IO
Imports Microsoft.Office.Interop
Imports WINCER_PF

Partial Public Class Frm_ImportIntegratedVouchers
    Inherits Form

    ''' <summary>
    ''' ValidateOrImport and Activesheetselected are read here but are not assigned in this handler.
    ''' Me.Close does not end the method. After each Close that is not followed by Exit Sub, the
    ''' code keeps running to the next statement and on to FinishImport, so the cleanup calls appear
    ''' both inside the branches and at the label.
    ''' </summary>
    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        ' Name, sheet and full path of the active workbook are captured once, before any SaveAs
        ' below. Both flows compare them with the stored row, and they are the values written if a
        ' new status row is inserted.
        DB_WorkBookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
        DB_WorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        DB_WorkBookPath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        ' FileLen measures the file as last saved on disk. Unsaved edits in the open workbook are
        ' not counted, and a workbook not yet saved to a real path has no file, so its size is 0.
        If System.IO.File.Exists(DB_WorkBookPath) Then
            DB_SizeOfTheFile = FileLen(DB_WorkBookPath)
        Else
            DB_SizeOfTheFile = 0
        End If
        Dim Filesize As String = ""
        ' Convert.ToInt32 accepts sizes up to Int32.MaxValue bytes; a larger file makes it throw,
        ' and this step is not inside a Try.
        Dim tempinthold As Integer = Convert.ToInt32(DB_SizeOfTheFile)
        ' VB's / operator gives a Double, which is rounded back to Integer with banker's rounding
        ' rather than truncated. 2,560,000 bytes give 2500; 1,536 bytes (1.5) give 2; 2,560 bytes
        ' (2.5) also give 2.
        tempinthold = tempinthold / 1024
        Filesize = tempinthold.ToString
        ' Filesize is only shown in the prompts below; the size stored in the database is computed
        ' again after validation.
        Filesize = Filesize & " KB"
        'Check whether it already validated or not
        Try
            Dim FullPath As String = pfFolderPath & "\WINCER\efin2_Tally"
            ' Opens the local Access database E2TDB.mdb under pfFolderPath through the ACE OLE DB
            ' provider. The same connection string is built again for the status insert and for
            ' the ValidateWorkbookStatus lookup.
            Dim DatabasePath As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
            Dim connection As OleDbConnection
            ' Any failure to open or query the database is swallowed by the outer Catch. The
            ' ...FromTable fields are then left unchanged, so the already-validated prompts depend
            ' on whatever those shared fields held before.
            connection = New OleDbConnection(DatabasePath)
            connection.Open()
            Dim command As New OleDbCommand With {
                .Connection = connection,
                .CommandText = "Select [WorkBookName],[WorkSheetName],[WorkBookPath],[PerformedDate],[SizeOfTheFile],[ValidationStatus] From [e2T_DB_ValidationStatus] Where [WorkBookName] = ?"
            }
            ' OLE DB binds ? placeholders by position, not by parameter name, so the name given
            ' here is only a label and this single parameter fills the single placeholder.
            command.Parameters.AddWithValue("@WorkBookName", DB_WorkBookName)
            Dim dr As OleDbDataReader
            Try
                dr = command.ExecuteReader
                ' Only WorkBookName is filtered, and the loop overwrites the fields on every row.
                ' With several stored rows for the same name, the values kept are those of the
                ' last row the reader returns; with no row, the fields are not cleared here.
                While dr.Read
                    DB_WorkBookNameFromTable = dr(0)
                    DB_WorkSheetNameFromTable = dr(1)
                    DB_WorkBookPathFromTable = dr(2)
                    DB_PerformedDateFromTable = dr(3)
                    DB_SizeOfTheFileFromTable = dr(4)
                    DB_ValidationStatusFromTable = dr(5)

                End While
                ' The connection is closed both after a normal read and when the read throws.
                connection.Close()
            Catch ex As Exception
                connection.Close()
            End Try
        Catch ex As Exception

        End Try
        'Finish here
        If ValidateOrImport = "Validate" Then
            'Check with e2T_DB_ValidationStatus table for already done status
            Try
                ' The earlier validation counts only when workbook name, sheet name, full path and
                ' a stored status of "Yes" all match. File size and date are shown but not
                ' compared, so a changed file at the same path with the same names still triggers
                ' the prompt.
                If DB_WorkBookName = DB_WorkBookNameFromTable And DB_WorkSheetName = DB_WorkSheetNameFromTable And DB_WorkBookPath = DB_WorkBookPathFromTable And DB_ValidationStatusFromTable = "Yes" Then
                    Dim msg8 As DialogResult = MessageBox.Show("Validation is done for selected worksheet on " & DB_PerformedDateFromTable & " with size of " & Filesize & " and found to be valid. Do you want to validate again?" & vbNewLine & " Click ""Yes"" to validate." & vbNewLine & " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    ' Yes does nothing and falls through to the validation below; No closes the
                    ' form and returns before the workbook is touched.
                    If msg8 = DialogResult.Yes Then

                    ElseIf msg8 = DialogResult.No Then
                        Me.Close()
                        Return
                    End If
                End If
            Catch ex As Exception
            End Try
            'Finish here
            If chk_MandatoryData.Checked = False And chk_withTallyData.Checked = False Then
                ' At least one validation type must be chosen, and a new workbook needs both a
                ' folder and a file name. Each of these checks leaves the form open so the user
                ' can correct the input.
                MessageBox.Show(Me, "Please select the type of validation to be performed.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf rb_NewWB.Checked = True And txt_folderNewWb.Text = "" Then
                MessageBox.Show(Me, "Please select the folder to save the excel file", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf rb_NewWB.Checked = True And txt_FileName.Text = "" Then
                MessageBox.Show(Me, "Please enter the file name to save the excel file", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                'Removing blank Rows
                Try
                    ' Screen updating and alerts are switched off before rows are deleted, so
                    ' Excel neither redraws for each deletion nor prompts. They are switched back
                    ' on along the closing paths further down.
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selecting UsedRange and reading Selection gives the block of cells Excel
                    ' considers used on the active sheet, which sets the range of the blank-row
                    ' scan.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                    Dim rangess As Excel.Range = Globals.ThisAddIn.Application.Selection
                    Globals.ThisAddIn.Application.ScreenUpdating = False 'Hide all animations and pop ups
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    If rangess IsNot Nothing Then
                        Dim rowCt As Integer
                        Globals.ThisAddIn.Application.ScreenUpdating = False 'Hide all animations and pop ups
                        rowCt = rangess.Rows.Count
                        ' Rows are visited from the bottom up so that deleting a row does not
                        ' shift rows still waiting to be checked. For example, with five used rows
                        ' where rows 3 and 5 are empty: r = 5 deletes, r = 4 keeps, r = 3 deletes,
                        ' leaving three rows.
                        For r = rowCt To 1 Step -1
                            Dim RowSearch As Excel.Range
                            RowSearch = rangess.Cells.Item(r, 1).EntireRow
                            ' CountA counts non-empty cells across the whole worksheet row, not
                            ' only inside the used range, so a row is deleted only when every cell
                            ' in it is empty.
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(RowSearch) = 0 Then
                                RowSearch.Delete()
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try
                'Finish removing blank rows
                ValidationSummaryData = New DataTable
                ' Column use in the writing loops further down: Validation holds the check name;
                ' Remarks holds either a remark or the name of the sheet listing the failures;
                ' Link holds "Yes" for a failed check. Those loops read the columns by position,
                ' so the order matters.
                ValidationSummaryData.Columns.Add("Validation")
                ValidationSummaryData.Columns.Add("Remarks")
                ValidationSummaryData.Columns.Add("Link")
                Try
                    ' Copying the used range and pasting values at A1 replaces formulas with their
                    ' current results in place when the used range starts at A1. CutCopyMode =
                    ' False then clears the copy marquee before saving.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    ' The workbook is saved after the values paste, so the file on disk holds the
                    ' cleaned sheet before any validator runs; RefreshAll then refreshes the
                    ' workbook's data connections and pivot tables.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Globals.ThisAddIn.Application.ActiveWorkbook.RefreshAll()
                Catch ex As Exception

                End Try
                ' This branch covers the accounting-data check, with or without mandatory data;
                ' the ElseIf further down handles mandatory data alone.
                If chk_withTallyData.Checked = True Then
                    Try
                        ' SelCompanies is read right after this call. If the call throws, the
                        ' Catch leaves the list as it was, and the count check below decides
                        ' whether to go on.
                        CheckSelectedCompanies()
                    Catch ex As Exception

                    End Try
                    Dim s As String = Nothing
                    ' With no company listed, the handler stops here and the form stays open,
                    ' although the workbook has already been cleaned and saved above.
                    If SelCompanies.Count = 0 Then
                        MessageBox.Show(Me, "Please select a company in Tally to Validate.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Try
                        For i = 0 To SelCompanies.Count - 1
                            ' Builds a numbered list with one company per line. s starts as
                            ' Nothing, which VB concatenation treats as empty, so two companies A
                            ' and B give "1. A", a newline, "2. B", a newline.
                            s = s & (i + 1) & ". " & SelCompanies(i).ToString & System.Environment.NewLine
                        Next

                    Catch ex As Exception

                    End Try

                    Dim msg5 As String = Nothing
                    ' One company gets a request for confirmation; several get a request to leave
                    ' only the intended company open. In either case only the first listed company
                    ' is recorded for the activity log below.
                    If SelCompanies.Count = 1 Then
                        msg5 = "Currently, the following company is opened in Tally:" & System.Environment.NewLine & System.Environment.NewLine & s & System.Environment.NewLine & "Please confirm whether you want to validate data against masters from this company." & System.Environment.NewLine & System.Environment.NewLine & "Click ok to proceed."
                    Else
                        msg5 = "Currently, the following companies are opened in Tally:" & System.Environment.NewLine & System.Environment.NewLine & s & System.Environment.NewLine & "Please ensure that the company for which validate is to be performed is active company. Close all other companies and keep open only the company for which validate is to be performed." & System.Environment.NewLine & System.Environment.NewLine & "Click ok to proceed."
                    End If
                    Dim msg2 As DialogResult = MessageBox.Show(msg5, "T-CAAT", MessageBoxButtons.OKCancel)
                    If msg2 = DialogResult.OK Then

                        ' Action name, first company, workbook, sheet and path are stored in
                        ' shared fields just before TCAAT_AddTo_Table(1) is called; keep them
                        ' above that call if this block changes.
                        GFName = "Validate-Vouchers"
                        ALgReFirstFld = SelCompanies.Item(0).ToString
                        ALgReSecFld = ""
                        ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        ActLogWorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        TCAAT_AddTo_Table(1)

                        ' The progress display started here is paired with the EndPrb or
                        ' EndProgressBar calls on each exit of this branch.
                        processThread.Show("Validating vouchers...Please wait")

                        'Check Activesheetselected still existing or not
                        Try
                            ' If the sheet named by Activesheetselected has been renamed or
                            ' deleted, Activate throws and the Catch swallows it. The currently
                            ' active sheet is then used instead, because valdSheetName is read
                            ' from whichever sheet is active afterwards.
                            Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Activate
                        Catch ex As Exception

                        End Try
                        Try
                            Dim valdSheetName As String = Nothing
                            valdSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            ' For a new workbook, SaveAs writes the current workbook as an .xlsx
                            ' under the chosen folder and name. Alerts are off, so an existing
                            ' file of that name is replaced without a prompt. From then on
                            ' ActiveWorkbook is the new copy, and the file at the original path
                            ' keeps its last saved contents; the sixth SaveAs argument is
                            ' CreateBackup.
                            If rb_NewWB.Checked = True Then
                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                Globals.ThisAddIn.Application.ScreenUpdating = False
                                Dim onrigFilePath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                                Dim VldFilePath As String = Nothing
                                VldFilePath = txt_folderNewWb.Text & "\" & txt_FileName.Text & ".xlsx"
                                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(VldFilePath, Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False)
                                ' Opening the path just saved to brings that workbook forward, and
                                ' the validated sheet is then selected by the name captured before
                                ' the save.
                                Globals.ThisAddIn.Application.Workbooks.Open(VldFilePath)
                                Globals.ThisAddIn.Application.Worksheets(valdSheetName).Select()
                            End If
                            ' The educational-mode date check runs before any validator in this
                            ' branch; errorCnt is not read here, unlike in the import flow.
                            If checkIfTallyInEduMode() = True Then
                                ValidateDateForEducationalMode()
                            End If
                            ' Validators run only when both boxes are checked. With the
                            ' accounting-data box alone, this block is skipped and the branch goes
                            ' straight to the index sheets and cleanup.
                            If chk_MandatoryData.Checked = True And chk_withTallyData.Checked = True Then

                                ' The shared voucher-type filters are set to "All VchType" and
                                ' bankstatementformat to False before the validators run; the
                                ' filters are cleared again after this block.
                                Validate_VchType = "All VchType"
                                Inv_Validate_VchType = "All VchType"
                                bankstatementformat = False
                                If rb_Accounting.Checked = True Then


                                    ' ValidateAccountingVouchers returns a number, and any
                                    ' positive result adds an "Accounting Vouchers" summary row
                                    ' passed the validated sheet's name.
                                    If ValidateAccountingVouchers(valdSheetName) > 0 Then AddSummaryRow("Accounting Vouchers", valdSheetName)

                                    Try
                                        ' DateLimitation_Validation is a shared flag read after
                                        ' the validator returns. "Cancel" ends the progress
                                        ' display, closes the form and leaves, skipping both the
                                        ' summary sheet and the status save.
                                        If DateLimitation_Validation = "Cancel" Then
                                            EndProgressBar()
                                            Me.Close()
                                            Exit Sub
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                Try
                                    ' This check sits outside the accounting block, so it applies
                                    ' after any accounting run. "No" ends the progress display and
                                    ' leaves while the form stays open, whereas "Cancel" also
                                    ' closes it.
                                    If DateLimitation_Validation = "No" Then
                                        EndProgressBar()
                                        Exit Sub
                                    End If
                                Catch ex As Exception
                                End Try
                                ' Inventory vouchers also go through the accounting validator
                                ' first, with the same Cancel exit, before
                                ' ValidateInventoryVouchersNew runs on the same sheet.
                                If rb_Inventories.Checked = True Then

                                    If ValidateAccountingVouchers(valdSheetName) > 0 Then AddSummaryRow("Accounting Vouchers", valdSheetName)
                                    Try
                                        If DateLimitation_Validation = "Cancel" Then
                                            EndProgressBar()
                                            Me.Close()
                                            Exit Sub
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ValidateInventoryVouchersNew(valdSheetName)
                                End If
                                Try
                                    ' MandatoryData_Validation is compared with the text "True".
                                    ' On a match the form is closed before the message appears and
                                    ' the handler leaves, so no Validation_Summary sheet or status
                                    ' row is written.
                                    If MandatoryData_Validation = "True" Then
                                        EndProgressBar()
                                        Me.Close()
                                        MessageBox.Show("Some of the mandatory data have blank values. Please check the report.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                Catch ex As Exception

                                End Try
                                ' Cost-centre checks run last, and only when their box is checked.
                                If chk_CostCentres.Checked = True Then
                                    ValidateCostCentreVouchersNew(valdSheetName)
                                End If
                            End If
                            ' Clearing the voucher-type filters here stops the "All VchType" value
                            ' from reaching later users of the same shared fields.
                            Validate_VchType = Nothing
                            Inv_Validate_VchType = Nothing

                            ' Index sheets are built before cleanup when requested; the summary
                            ' step below calls eCAAT_IndexSheets again whenever the summary table
                            ' has rows.
                            If chk_indexSheets.Checked = True Then
                                eCAAT_IndexSheets()
                            End If

                            ' Cleanup is the same on the normal and the failing path: end the
                            ' progress display, restore screen updating and alerts, close the
                            ' form. Control then continues into the summary block below, because
                            ' Close does not leave the method.
                            EndPrb()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Me.Close()
                        Catch ex As Exception
                            EndPrb()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Me.Close()
                        End Try
                    Else
                        ' Cancel on the company prompt restores Excel settings and leaves before
                        ' anything is logged or validated.
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Me.Close()
                        Exit Sub
                    End If
                ElseIf chk_MandatoryData.Checked = True And chk_withTallyData.Checked = False Then

                    ' Mandatory-only validation needs no company, so the log entry gets an empty
                    ' first field; the rest of the setup mirrors the branch above.
                    GFName = "Validate-Vouchers"
                    ALgReFirstFld = ""
                    ALgReSecFld = ""
                    ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    ActLogWorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    TCAAT_AddTo_Table(1)
                    'Check Activesheetselected still existing or not
                    Try
                        Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Activate
                    Catch ex As Exception
                    End Try
                    Try
                        ' Here the progress display starts inside the Try, so a failure while
                        ' showing it reaches the same cleanup Catch.
                        processThread.Show("Validating vouchers...Please wait")
                        Dim valdSheetName As String = Nothing
                        valdSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        If rb_NewWB.Checked = True Then
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            Dim onrigFilePath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                            Dim VldFilePath As String = Nothing
                            VldFilePath = txt_folderNewWb.Text & "\" & txt_FileName.Text & ".xlsx"
                            Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(VldFilePath, Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False)
                            Globals.ThisAddIn.Application.Workbooks.Open(VldFilePath)
                            Globals.ThisAddIn.Application.Worksheets(valdSheetName).Select()
                        End If
                        If chk_MandatoryData.Checked = True And chk_withTallyData.Checked = False Then
                            ' CallValidateDrCrfunc is True only while
                            ' ValidateInputDataMandatoryFieldVouchers runs, and is set back to
                            ' False when that call returns normally.
                            CallValidateDrCrfunc = True
                            ValidateInputDataMandatoryFieldVouchers(valdSheetName)
                            CallValidateDrCrfunc = False
                        End If

                        If chk_indexSheets.Checked = True Then
                            eCAAT_IndexSheets()
                        End If

                        EndPrb()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Me.Close()
                    Catch ex As Exception
                        EndPrb()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Me.Close()
                    End Try
                End If
                '16-May-2024
                'Adding result to validation summary
                Try
                    ' The DataView filter keeps the rows whose Link is "Yes", that is, the failed
                    ' checks. With three summary rows of which one has Link "Yes", the filtered
                    ' count is 1 and the stored status becomes "No". With none, the status is
                    ' "Yes" and the shared ValidationStatus is also set to "Yes".
                    Dim validationdv = New DataView
                    validationdv = ValidationSummaryData.DefaultView
                    validationdv.RowFilter = "Link = 'Yes'"
                    ' ADDING VALIDATED STATUS TO MSACCESS
                    Try
                        Dim ValidStatus As String = ""
                        If validationdv.ToTable.Rows.Count > 0 Then
                            ValidStatus = "No"
                        Else
                            ValidStatus = "Yes"
                            ValidationStatus = "Yes"
                        End If
                        ' The record is keyed by the active workbook's name, its folder path
                        ' (Path, not FullName) and the selected sheet name; after a save to a new
                        ' workbook, these describe the new copy.
                        SaveValidatedFileInfoDetails(Globals.ThisAddIn.Application.ActiveWorkbook.Name, Activesheetselected,
                                         Globals.ThisAddIn.Application.ActiveWorkbook.Path, "Yes", ValidStatus)
                    Catch ex As Exception

                    End Try
                    EndPrb()
                    EndPrb()
                    ' A summary sheet is written only when at least one check added a row; an
                    ' empty table leaves the workbook without one.
                    If ValidationSummaryData.Rows.Count > 0 Then
                        eCAAT_IndexSheets()
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' Worksheets.Add places the new sheet after the active sheet and makes it
                        ' active, so every following ActiveSheet reference writes into the summary
                        ' sheet.
                        Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                        Dim ShNm1 As String = Nothing
                        Try
                            ' The name comes from ListOfSheetNames with the base text
                            ' "Validation_Summary"; if that call or the rename throws, the sheet
                            ' keeps the name Excel gave it.
                            ShNm1 = ListOfSheetNames("Validation_Summary")
                            Globals.ThisAddIn.Application.ActiveSheet.Name = ShNm1
                        Catch ex As Exception

                        End Try
                        ' Only the Validation and Remarks headers go into A1 and B1 here; the Link
                        ' header is added conditionally below.
                        For i = 0 To 1
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i + 1).Value = ValidationSummaryData.Columns(i).ColumnName
                        Next

                        ' The Link header is written whenever at least one check fails, since each
                        ' failing check gets its hyperlink in column C.
                        If validationdv.ToTable.Rows.Count > 0 Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Value = ValidationSummaryData.Columns(2).ColumnName
                        End If
                        ' r starts at the header row, so data begins in row 2: two summary rows
                        ' land in rows 2 and 3.
                        Dim r As Integer = 1
                        For i = 0 To ValidationSummaryData.Rows.Count - 1
                            r = r + 1
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Value = ValidationSummaryData.Rows(i).Item(0).ToString
                            ' A failed check gets fixed text in column B, with its own wording for
                            ' the "Mandatory Data" check, and a hyperlink in column C. The link
                            ' targets cell A1 of the sheet named in Remarks, shows that sheet
                            ' name, and quotes the name so names with spaces still resolve.
                            If ValidationSummaryData.Rows(i).Item(2).ToString = "Yes" Then
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Value = "Mandatory Data" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value = "Invalid (Some of the mandatory data have empty values). Please check the link."
                                Else
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value = "Invalid. Please check the link."
                                End If
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 3).Select()

                                ' Hyperlinks.Add takes the anchor, an empty external address, the
                                ' in-workbook sub-address, no screen tip, and the display text, in
                                ' that order.
                                Globals.ThisAddIn.Application.ActiveCell.Hyperlinks.Add(Globals.ThisAddIn.Application.Selection, "", "'" & ValidationSummaryData.Rows(i).Item(1).ToString & "'!" & "A1", , ValidationSummaryData.Rows(i).Item(1).ToString)
                            Else
                                ' A passing check has its Remarks text copied into column B, and
                                ' column C stays empty.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value = ValidationSummaryData.Rows(i).Item(1).ToString
                            End If
                        Next

                        ' Header row 1 is centered and bold. Column B gets a fixed width of 56.14
                        ' with wrapping so long remarks break across lines; AutoFit then runs over
                        ' all columns, and the workbook is saved with the summary sheet selected
                        ' at A1.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").ColumnWidth = 56.14
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                        With Globals.ThisAddIn.Application.Selection
                            .WrapText = True
                            .Orientation = 0
                            .AddIndent = False
                            .IndentLevel = 0
                            .ShrinkToFit = False
                            .ReadingOrder = Excel.Constants.xlContext
                            .MergeCells = False
                        End With

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                    End If
                    ' The status row is inserted only when ValidationStatus is "Yes". The workbook
                    ' is saved first, so FileLen reads the size including the summary sheet just
                    ' added.
                    If ValidationStatus = "Yes" Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        DB_ValidationStatus = "Yes"
                        ' DB_WorkBookPath still holds the full path captured when the button was
                        ' clicked, so after a save to a new workbook the size is read from the
                        ' original file.
                        If System.IO.File.Exists(DB_WorkBookPath) Then
                            DB_SizeOfTheFile = FileLen(DB_WorkBookPath)
                        Else
                            DB_SizeOfTheFile = 0
                        End If
                        ' Uses the same rounding as at the top: a 1,048,576-byte file gives 1024,
                        ' stored as the text "1024 KB".
                        Dim tempinthold1 As Integer = Convert.ToInt32(DB_SizeOfTheFile)
                        tempinthold1 = tempinthold1 / 1024
                        DB_SizeOfTheFile = tempinthold1.ToString
                        DB_SizeOfTheFile = DB_SizeOfTheFile & " KB"
                        Try
                            Dim currentdate As Date = Now.Date

                            Dim FullPath As String = pfFolderPath & "\WINCER\efin2_Tally"

                            Dim ConnectionString As String = Nothing
                            ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
                            Dim SQLString As String = Nothing
                            Dim nflag As Boolean = False
                            ' Using disposes the connection even if the insert throws; the Catch
                            ' below then swallows the error and no status row is written.
                            Using connection As New OleDbConnection(ConnectionString)
                                connection.Open()
                                If nflag = False Then
                                    SQLString = Nothing
                                    ' Each successful validation adds a new row rather than
                                    ' updating an existing one, so one workbook name can collect
                                    ' several rows, and the lookup at the top keeps the last row
                                    ' its reader returns. PerformedDate comes from the database's
                                    ' own Now() at insert time.
                                    SQLString = "Insert Into [e2T_DB_ValidationStatus] " &
                                       "([WorkBookName],[WorkSheetName],[WorkBookPath],[PerformedDate],[SizeOfTheFile],[ValidationStatus]) " &
                                       "Values (?,?,?,Now(),?,?); "

                                    Dim command As New OleDbCommand(SQLString, connection)
                                    ' The five parameters must be added in the order of the ?
                                    ' placeholders (name, sheet, path, size, status), since OLE DB
                                    ' ignores their names.
                                    command.Parameters.AddWithValue("@WorkBookName", DB_WorkBookName)
                                    command.Parameters.AddWithValue("@WorkSheetName", DB_WorkSheetName)
                                    command.Parameters.AddWithValue("@WorkBookPath", DB_WorkBookPath)
                                    command.Parameters.AddWithValue("@SizeOfTheFile", DB_SizeOfTheFile)
                                    command.Parameters.AddWithValue("@ValidationStatus", DB_ValidationStatus)
                                    command.ExecuteNonQuery()
                                    command.Cancel()
                                End If
                                connection.Close()
                            End Using
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception

                End Try
            End If

            'For import vouchers
        ElseIf ValidateOrImport = "Import" Then
            ' Uses the same four-part match as the validate flow. Yes sets DirectImportStatus to
            ' "Yes" so validation is skipped further down. No leaves DirectImportStatus as it was.
            ' Cancel sets it to "No", closes the form and leaves.
            If DB_WorkBookName = DB_WorkBookNameFromTable And DB_WorkSheetName = DB_WorkSheetNameFromTable And DB_WorkBookPath = DB_WorkBookPathFromTable And DB_ValidationStatusFromTable = "Yes" Then
                Dim msg7 As DialogResult = MessageBox.Show("Validation is done for selected worksheet on " & DB_PerformedDateFromTable & " with Size of " & Filesize & " and found to be valid. Do you want to import the vouchers? " & vbNewLine & " Click ""Yes"" to import." & vbNewLine & " Click ""No"" to validate once again and import." & vbNewLine & " Click ""Cancel"" to exit.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                If msg7 = DialogResult.Yes Then
                    DirectImportStatus = "Yes"
                ElseIf msg7 = DialogResult.No Then
                ElseIf msg7 = DialogResult.Cancel Then
                    DirectImportStatus = "No"
                    Me.Close()
                    Exit Sub
                End If
            Else

            End If

            Try
                Try
                    ' Blank rows are removed with the same bottom-up CountA scan as in the
                    ' validate flow, before any company check, so the sheet is changed even if the
                    ' user later cancels.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                    Dim rangess As Excel.Range = Globals.ThisAddIn.Application.Selection

                    If rangess IsNot Nothing Then
                        Globals.ThisAddIn.Application.ScreenUpdating = False 'Hide all animations and pop ups
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Dim rowCt As Integer
                        rowCt = rangess.Rows.Count
                        For r = rowCt To 1 Step -1
                            Dim RowSearch As Excel.Range
                            RowSearch = rangess.Cells.Item(r, 1).EntireRow
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(RowSearch) = 0 Then
                                RowSearch.Delete()
                            End If
                        Next
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                    End If
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try
            Dim currentFileLastModifiedDateTime As Date
            Try
                ' The file's last-modified time is taken before the sheet is saved again below, so
                ' it matches the file as it stood when the button was clicked. For a workbook
                ' never saved, Path is empty, FileDateTime throws, and the variable keeps the Date
                ' type's default value.
                currentFileLastModifiedDateTime = FileDateTime(Globals.ThisAddIn.Application.ActiveWorkbook.Path & "\" & Globals.ThisAddIn.Application.ActiveWorkbook.Name)
            Catch ex As Exception

            End Try

            Dim isvalidatedonce As Boolean = False
            ' Choosing XML output requires a folder; this check runs before the company list is
            ' fetched.
            If rb_XML.Checked = True And txt_FolderPath.Text = "" Then
                MessageBox.Show(Me, "Please select the folder to save the xml file", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                CheckSelectedCompanies()
            Catch ex As Exception

            End Try
            Dim s As String = Nothing
            If SelCompanies.Count = 0 Then
                MessageBox.Show(Me, "Please select the company in Tally to import the data", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                For i = 0 To SelCompanies.Count - 1
                    s = s & (i + 1) & ". " & SelCompanies(i).ToString & System.Environment.NewLine
                Next
            Catch ex As Exception

            End Try
            Dim msg5 As String = Nothing
            If SelCompanies.Count = 1 Then
                ' The import prompt adds a request to back up the company data first; otherwise
                ' the one-versus-several wording matches the validate flow.
                msg5 = "Currently, the following company is opened in Tally:" & System.Environment.NewLine & System.Environment.NewLine & s & System.Environment.NewLine & "Please confirm whether you want to import vouchers for this company." & System.Environment.NewLine & System.Environment.NewLine & "𝙉𝙤𝙩𝙚 : Please take backup of your tally data before performing this function." & System.Environment.NewLine & System.Environment.NewLine & "Click ok to proceed."
            Else
                msg5 = "Currently, the following companies are opened in Tally:" & System.Environment.NewLine & System.Environment.NewLine & s & System.Environment.NewLine & "Please ensure that the company for which vouchers are to be imported is active company. Close all other companies and keep open only the company for which vouchers are to be imported." & System.Environment.NewLine & System.Environment.NewLine & "𝙉𝙤𝙩𝙚 : Please take backup of your tally data before performing this function." & System.Environment.NewLine & System.Environment.NewLine & "Click ok to proceed."
            End If
            Dim msg2 As DialogResult = MessageBox.Show(Me, msg5, "T-CAAT", MessageBoxButtons.OKCancel)
            If msg2 = DialogResult.OK Then
                ' The run is logged as "Import-Vouchers" with the first listed company, with the
                ' shared fields set in the same order as in the validate flow.
                GFName = "Import-Vouchers"
                ALgReFirstFld = SelCompanies.Item(0).ToString
                ALgReSecFld = ""
                ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                ActLogWorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                TCAAT_AddTo_Table(1)
                ' Unlike the other activations of Activesheetselected, this one has no Try, so a
                ' sheet that no longer exists raises an exception out of the handler at this
                ' point.
                Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Activate

                ' UpdateFileWithCorrectFormat runs on the selected sheet before the
                ' educational-mode check and before values are pasted.
                UpdateFileWithCorrectFormat()

                If checkIfTallyInEduMode() = True Then
                    ValidateDateForEducationalMode()
                    ' errorCnt is a shared counter read after ValidateDateForEducationalMode
                    ' returns. Any positive value stops the import, restores Excel settings and
                    ' closes the form.
                    If errorCnt > 0 Then
                        EndPrb()
                        MessageBox.Show(Me, "Since the Tally is in Educational Mode, Vouchers of 1st, 2nd and 31st of every month only, can be imported." & System.Environment.NewLine & " The voucher data highlighted in the date column cannot be imported into Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Try
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                        Catch ex As Exception

                        End Try
                        Me.Close()
                        Exit Sub
                    End If

                Else

                End If
                ''Adding 21-May-2024


                Try
                    ' This is the same values paste, save and refresh as in the validate flow,
                    ' done here after the format update and the educational-mode check.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Globals.ThisAddIn.Application.ActiveWorkbook.RefreshAll()
                Catch ex As Exception

                End Try


                ' With auto-numbering on, the selected sheet is activated before
                ' CheckAvailableVoucherTypesAndGetLastVchNumber and again before
                ' AutoNumberVouchers, so each call starts from that sheet whatever the previous
                ' one left active.
                If chk_AutoNumberVchrs.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Activate
                    Catch ex As Exception

                    End Try
                    CheckAvailableVoucherTypesAndGetLastVchNumber()
                    Try
                        Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Activate
                    Catch ex As Exception

                    End Try
                    AutoNumberVouchers()
                End If


                Dim last_ValidationStatus As String = ""
                Dim last_ValidateOrNot As String = ""
                Try
                    Dim conn As OleDbConnection
                    conn = New OleDbConnection
                    Dim DatabasePath As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
                    conn = New OleDbConnection(DatabasePath)
                    conn.Open()

                    Dim sqlStr As String = ""
                    ' The lookup needs an exact match on workbook name, selected sheet, folder
                    ' path and the last-modified time captured above. The time goes through CStr
                    ' and back through CDate inside the query, so a match depends on the date text
                    ' being read back as the same instant.
                    sqlStr = "Select ValidatedOrNot,IsValidOrNot from [ValidateWorkbookStatus] where WorkbookName = ? and worksheetName = ? and Location = ? and LastUpdatedDateAndTime = CDate(?)"
                    Dim command As New OleDbCommand(sqlStr)
                    command.Connection = conn
                    command.Parameters.AddWithValue("@WorkbookName", Globals.ThisAddIn.Application.ActiveWorkbook.Name)
                    command.Parameters.AddWithValue("@worksheetName", Activesheetselected)
                    command.Parameters.AddWithValue("@Location", Globals.ThisAddIn.Application.ActiveWorkbook.Path)
                    command.Parameters.AddWithValue("@LastUpdatedDateAndTime", CStr(currentFileLastModifiedDateTime))
                    ' The reader keeps the values of the last matching row; when nothing matches
                    ' or the query throws, both strings stay empty.
                    Dim dr As OleDbDataReader = command.ExecuteReader
                    While dr.Read
                        last_ValidationStatus = dr(0).ToString
                        last_ValidateOrNot = dr(1).ToString
                    End While
                Catch ex As Exception

                End Try
                ' Validation is skipped when the user chose Yes on the earlier prompt. It is also
                ' skipped when the stored row has a non-empty ValidatedOrNot together with
                ' IsValidOrNot equal to "Yes". Every other case falls through to the validation
                ' below.
                If DirectImportStatus = "Yes" Then

                ElseIf (last_ValidationStatus <> "" Or last_ValidationStatus = "Yes") And last_ValidateOrNot = "Yes" Then
                    'Direct import
                Else
                    'Validate before import
                    Dim msg6 As DialogResult = MessageBox.Show("Please validate before importing, click ok to validate", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)
                    ' The message has only an OK button, and closing such a box also returns OK,
                    ' so once this Else is reached validation always runs.
                    If msg6 = DialogResult.OK Then

                        processThread.Show("Validating vouchers...Please wait")
                        ' A fresh summary table and a zero VouchersInvalidCount are set up before
                        ' the validators, so each import run starts its own summary and count. The
                        ' validator sequence matches the validate flow, without the "No"
                        ' date-limit exit.
                        ValidationSummaryData = New DataTable
                        ValidationSummaryData.Columns.Add("Validation")
                        ValidationSummaryData.Columns.Add("Remarks")
                        ValidationSummaryData.Columns.Add("Link")
                        Dim valdSheetName As String = Nothing
                        valdSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                        Validate_VchType = "All VchType"
                        Inv_Validate_VchType = "All VchType"
                        bankstatementformat = False
                        VouchersInvalidCount = 0
                        If rb_Accounting.Checked = True Then


                            If ValidateAccountingVouchers(valdSheetName) > 0 Then AddSummaryRow("Accounting Vouchers", valdSheetName)

                            Try
                                If DateLimitation_Validation = "Cancel" Then
                                    EndProgressBar()
                                    Me.Close()
                                    Exit Sub
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                        If rb_Inventories.Checked = True Then
                            If ValidateAccountingVouchers(valdSheetName) > 0 Then AddSummaryRow("Accounting Vouchers", valdSheetName)
                            Try
                                If DateLimitation_Validation = "Cancel" Then
                                    EndProgressBar()
                                    Me.Close()
                                    Exit Sub
                                End If
                            Catch ex As Exception

                            End Try
                            ValidateInventoryVouchersNew(valdSheetName)
                        End If
                        Try
                            ' A "True" mandatory-data flag closes the form and leaves before any
                            ' import step.
                            If MandatoryData_Validation = "True" Then
                                EndProgressBar()
                                Me.Close()
                                MessageBox.Show("Some of the mandatory data have blank values. Please check the report.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        Catch ex As Exception

                        End Try

                        If chk_CostCentres.Checked = True Then
                            ValidateCostCentreVouchersNew(valdSheetName)
                        End If
                        EndPrb()
                        EndPrb()
                    End If
                End If
                'finish vouchers from excel
                Validate_VchType = Nothing
                Inv_Validate_VchType = Nothing

                ' VouchersInvalidCount is read here whether or not validation ran in this call;
                ' when validation was skipped, it holds whatever the shared field already had. A
                ' positive count writes a Validation_Summary sheet and leaves without importing.
                If VouchersInvalidCount > 0 Then
                    MessageBox.Show("Some of the voucher data is invalid. Refer Validation Summary for details. Please update the data and import.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)


                    eCAAT_IndexSheets()
                    Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                    Dim ShNm1 As String = Nothing
                    Try
                        ShNm1 = ListOfSheetNames("Validation_Summary")
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ShNm1
                    Catch ex As Exception

                    End Try
                    ' Here all three headers, Link included, are written unconditionally, and
                    ' column B gets no fixed width or wrapping, unlike the validate flow's
                    ' summary.
                    For i = 0 To 2
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i + 1).Value = ValidationSummaryData.Columns(i).ColumnName
                    Next

                    Dim r As Integer = 1
                    For i = 0 To ValidationSummaryData.Rows.Count - 1
                        r = r + 1
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Value = ValidationSummaryData.Rows(i).Item(0).ToString
                        If ValidationSummaryData.Rows(i).Item(2).ToString = "Yes" Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Value = "Mandatory Data" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value = "Invalid (Some of the mandatory data have empty values). Please check the link."
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value = "Invalid. Please check the link."
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 3).Select()

                            Globals.ThisAddIn.Application.ActiveCell.Hyperlinks.Add(Globals.ThisAddIn.Application.Selection, "", "'" & ValidationSummaryData.Rows(i).Item(1).ToString & "'!" & "A1", , ValidationSummaryData.Rows(i).Item(1).ToString)
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value = ValidationSummaryData.Rows(i).Item(1).ToString
                        End If
                    Next

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Me.Close()
                    Exit Sub
                Else
                    ' A zero count clears the field and sets isvalidatedonce; this also happens
                    ' when validation was skipped above.
                    VouchersInvalidCount = 0
                    isvalidatedonce = True
                End If

            Else
                ' Cancel on the company prompt restores Excel settings and leaves after the
                ' blank-row cleanup but before logging or any import step.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Me.Close()
                Exit Sub
            End If
            Try
                Dim validStat As String = ""
                validStat = "Yes"
                ' A status of "Yes" is recorded for the selected sheet at this point, before the
                ' voucher-number check and before the import itself.
                SaveValidatedFileInfoDetails(Globals.ThisAddIn.Application.ActiveWorkbook.Name, Activesheetselected,
                                 Globals.ThisAddIn.Application.ActiveWorkbook.Path, "Yes", validStat)
            Catch ex As Exception

            End Try
            'check the sheet is activate or not
            'check Activesheetselected still existing or not
            Try
                Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Activate
            Catch ex As Exception
            End Try
            Dim matchedVchNumb As Boolean = False
            Try
                ' If CheckVchNumTransNumValid throws, matchedVchNumb stays False and the handler
                ' stops with the message below, leaving the form open.
                matchedVchNumb = CheckVchNumTransNumValid()
            Catch ex As Exception
            End Try

            If matchedVchNumb = False Then
                MessageBox.Show(Me, "Please enter Trans Id / VchNumber values to import data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'end voucher number verification
            'Before imported
            Try
                ' statsdt is shared. On a repeat run the columns already exist, so Add throws on
                ' the first one and the Catch keeps the existing layout. The report below reads
                ' vchType and Count by position, 0 and 3.
                statsdt.Columns.Add("vchType")
                statsdt.Columns.Add("AfterImport")
                statsdt.Columns.Add("BeforeImport")
                statsdt.Columns.Add("Count")
            Catch ex As Exception

            End Try
            ' Every path that reaches this point went through the zero-count branch above, so
            ' isvalidatedonce is True here and the second argument is False. The first argument is
            ' True before the import and False in the matching call after it.
            If isvalidatedonce = False Then
                BeforeImportStats(True, True)
            Else
                BeforeImportStats(True, False)
            End If

            Try
                Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Activate
            Catch ex As Exception

            End Try

            Try
                ' When AddValidationSummaryIfError contains "Yes", a summary sheet is written in
                ' the validate flow's format. GoTo then skips the import entirely and jumps to the
                ' cleanup label.
                If AddValidationSummaryIfError.Contains("Yes") Then
                    MessageBox.Show("Some of the data are invalid. Please check validation summary.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Dim validationdv = New DataView
                    validationdv = ValidationSummaryData.DefaultView
                    validationdv.RowFilter = "Link = 'Yes'"
                    Dim ValidStatus As String = ""
                    If validationdv.ToTable.Rows.Count > 0 Then
                        ValidStatus = "No"
                    Else
                        ValidStatus = "Yes"
                        ValidationStatus = "Yes"
                    End If
                    If ValidationSummaryData.Rows.Count > 0 Then
                        eCAAT_IndexSheets()
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                        Dim ShNm1 As String = Nothing
                        Try
                            ShNm1 = ListOfSheetNames("Validation_Summary")
                            Globals.ThisAddIn.Application.ActiveSheet.Name = ShNm1
                        Catch ex As Exception

                        End Try
                        For i = 0 To 1
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i + 1).Value = ValidationSummaryData.Columns(i).ColumnName
                        Next

                        If validationdv.ToTable.Rows.Count > 0 Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Value = ValidationSummaryData.Columns(2).ColumnName
                        End If
                        Dim r As Integer = 1
                        For i = 0 To ValidationSummaryData.Rows.Count - 1
                            r = r + 1
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Value = ValidationSummaryData.Rows(i).Item(0).ToString
                            If ValidationSummaryData.Rows(i).Item(2).ToString = "Yes" Then
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Value = "Mandatory Data" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value = "Invalid (Some of the mandatory data have empty values). Please check the link."
                                Else
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value = "Invalid. Please check the link."
                                End If
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 3).Select()

                                Globals.ThisAddIn.Application.ActiveCell.Hyperlinks.Add(Globals.ThisAddIn.Application.Selection, "", "'" & ValidationSummaryData.Rows(i).Item(1).ToString & "'!" & "A1", , ValidationSummaryData.Rows(i).Item(1).ToString)
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 2).Value = ValidationSummaryData.Rows(i).Item(1).ToString
                            End If
                        Next

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").ColumnWidth = 56.14
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                        With Globals.ThisAddIn.Application.Selection
                            .WrapText = True
                            .Orientation = 0
                            .AddIndent = False
                            .IndentLevel = 0
                            .ShrinkToFit = False
                            .ReadingOrder = Excel.Constants.xlContext
                            .MergeCells = False
                        End With

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                    End If
                    GoTo FinishImport
                End If
            Catch ex As Exception

            End Try

            '''''''''Write code to import data into TAlly
            Try
                Dim lstrtalimport As String = Nothing
                Dim msg4 As String = Nothing
                ' Exactly one of the four import routines runs for each voucher kind, chosen by
                ' the two boxes. For example, accounting with cost centres checked and bill-wise
                ' unchecked calls ImportAccCostcentres_New. With neither voucher-kind option
                ' selected, none of them runs.
                If rb_Accounting.Checked = True Then
                    If chk_CostCentres.Checked = False And chk_BillWise.Checked = False Then
                        'Normal vcouchers
                        ImportAccVouchers_NEw(Activesheetselected)
                    End If
                    If chk_CostCentres.Checked = True And chk_BillWise.Checked = True Then
                        ImportAccCostcentresBillWise_New(Activesheetselected)
                    End If
                    If chk_CostCentres.Checked = True And chk_BillWise.Checked = False Then
                        ImportAccCostcentres_New(Activesheetselected)
                    End If
                    If chk_CostCentres.Checked = False And chk_BillWise.Checked = True Then
                        ImportAccBillWiseVouchers_New(Activesheetselected)
                    End If
                ElseIf rb_Inventories.Checked = True Then
                    'For Inventories
                    If chk_CostCentres.Checked = False And chk_BillWise.Checked = False Then
                        'Normal vcouchers
                        InventoriesVouchers_New(Activesheetselected)
                    End If
                    If chk_CostCentres.Checked = True And chk_BillWise.Checked = True Then
                        'cc and Billwise vouchers'
                        Import_Inventories_CC_BW_Voucher_New(Activesheetselected)
                    End If
                    If chk_CostCentres.Checked = True And chk_BillWise.Checked = False Then
                        'cc  vouchers'
                        Import_Inventories_CC_Voucher_New(Activesheetselected)
                    End If
                    If chk_CostCentres.Checked = False And chk_BillWise.Checked = True Then
                        InventoriesBillWiseVouchers(Activesheetselected)
                    End If
                End If
                ' Attendance vouchers are imported regardless of the voucher-kind choice, after
                ' any accounting or inventory import.
                If chk_Attendance.Checked = True Then
                    AttendanceVouchers(Activesheetselected)
                End If
                ' Statistics are gathered only when rb_Tally is selected; BeforeImportStats with
                ' False as first argument is the after-import counterpart of the earlier call.
                If rb_Tally.Checked = True Then

                    Try
                        If isvalidatedonce = False Then
                            BeforeImportStats(False, True)
                        Else
                            BeforeImportStats(False, False)
                        End If
                        Try
                            Dim gstview As DataView = New DataView
                            gstview = statsdt.DefaultView
                            ' The filter keeps only voucher types with a non-zero Count, and the
                            ' filtered copy replaces statsdt. For example, Sales with Count 5 and
                            ' Journal with Count 0 leave only Sales.
                            gstview.RowFilter = "Count <> 0"
                            statsdt = New DataTable
                            statsdt = gstview.ToTable
                        Catch ex As Exception

                        End Try

                        If statsdt.Rows.Count <> 0 Then
                            For i = 0 To statsdt.Rows.Count - 1
                                ' Each remaining type becomes one line, "type - count", such as
                                ' "Sales - 5".
                                lstrtalimport = lstrtalimport & statsdt.Rows(i).Item(0).ToString & " - " & statsdt.Rows(i).Item(3) & vbNewLine
                            Next
                        End If
                        If lstrtalimport <> "" Then
                            msg4 = msg4 & "𝐕𝐨𝐮𝐜𝐡𝐞𝐫𝐬 :" & vbNewLine & vbNewLine & lstrtalimport & vbNewLine
                        End If

                        ' msg4 starts as Nothing, and VB compares Nothing as equal to an empty
                        ' string. So when no type had a non-zero count, this goes to the Else
                        ' branch that inspects Message.
                        If msg4 <> "" Then
                            Dim msg45 As DialogResult = MessageBox.Show(Me, msg4 & "have been imported." & vbNewLine & "Do you want to save the statistics data into excel?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                            If msg45 = DialogResult.Yes Then

                                Dim rownum1 As Integer = 0
                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                Globals.ThisAddIn.Application.ScreenUpdating = False
                                If statsdt.Rows.Count <> 0 Then
                                    Dim shName1 As String = ""
                                    ' The Stats sheet is added after the last sheet in the
                                    ' workbook and becomes active. Its name comes from
                                    ' ListOfSheetNames("Stats"), or stays Excel's default if that
                                    ' fails.
                                    Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Item(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), , Excel.XlSheetType.xlWorksheet)
                                    Try
                                        shName1 = ListOfSheetNames("Stats")
                                        Globals.ThisAddIn.Application.ActiveSheet.Name = shName1
                                    Catch ex As Exception

                                    End Try
                                End If
                                If (statsdt.Rows.Count <> 0) Then
                                    rownum1 = rownum1 + 1
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(rownum1, 1).Value = "VouchersType"
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(rownum1, 1).Font.Bold = True
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(rownum1, 2).Value = "Count"
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(rownum1, 2).Font.Bold = True

                                    For i = 0 To statsdt.Rows.Count - 1
                                        rownum1 = rownum1 + 1
                                        Globals.ThisAddIn.Application.ActiveSheet.cells(rownum1, 1).Value = statsdt.Rows(i).Item(0)
                                        ' A leading minus sign is trimmed from the count, so a
                                        ' stored -5 is written as 5.
                                        Globals.ThisAddIn.Application.ActiveSheet.cells(rownum1, 2).Value = statsdt.Rows(i).Item(3).ToString.TrimStart("-"c)
                                    Next
                                End If
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                Globals.ThisAddIn.Application.DisplayAlerts = True
                                Globals.ThisAddIn.Application.ScreenUpdating = True
                            Else
                                ' Choosing No disposes and closes the form without writing
                                ' statistics.
                                MyBase.Dispose()
                                Me.Close()
                            End If

                        Else
                            ' Message is shared text examined when no statistics were found. Text
                            ' containing "Created" or "Error :" adds no box here; "Unknown
                            ' Request" brings the special-characters hint; anything else brings
                            ' the general not-imported message.
                            If Message.Contains("Created") Or Message.Contains("Error :") Then

                            ElseIf Message.Contains("Unknown Request") Then
                                MessageBox.Show(Me, "Please check if the data has invalid special characters such as &,<,>,"").", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                MessageBox.Show(Me, "Error occurred. Vouchers have not been imported.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If

                    Catch ex As Exception

                    End Try

                End If
                ' After a completed import, cleanup runs here and then again at FinishImport,
                ' since control falls through to the label.
                EndPrb()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Me.Close()
            Catch ex As Exception
                EndPrb()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Me.Close()
            End Try
        Else
            ' Any other ValidateOrImport value only restores Excel settings and closes the form.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        End If
' The GoTo reaches this label when a validation summary blocks the import; every branch that did
' not Exit Sub also falls through to it. It ends the progress display, restores screen updating
' and alerts, and closes the form.
FinishImport:
        EndPrb()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Me.Close()
    End Sub

End Class
