' Checks or loads master data kept on Excel worksheets into an external accounting application,
' switching on the shared mode GlobalVariable1.ValidateOrImport ("Validate" or anything else).
' Four one-off maintenance operations are tried first (deleting ledgers, moving ledgers to a new
' parent, deleting stock items, moving stock items to a new stock group); the chosen one runs over
' the checked sheets whose header cells match, closes the form and returns, so at most one of them
' runs per click. Otherwise the handler reads the newest stored validation record for the active
' sheet from an .mdb database through the ACE OLE DB provider and runs name pre-checks before an
' import. It then either validates, writing a new status row on success, or imports, summarising
' counts and optionally writing them to a new sheet. Shared fields such as CurrentShtName,
' ListOfValidOrNot, SelCompanies and the DB_* values carry state between this handler and the
' routines it calls.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Management
Imports System.IO
Imports System.Diagnostics
Imports System.Reflection
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Runtime.InteropServices


Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click


        'When clicked on OK, Process Starts here

        Try
            ' Both modes repeat the same sheet loop for each maintenance operation. Only the
            ' branch for the mode other than "Validate" asks for confirmation before changing the
            ' accounting data; in Validate mode the work starts as soon as the radio button is
            ' checked.
            If GlobalVariable1.ValidateOrImport = "Validate" Then
                If Rb_DeleteLedgers.Checked = True Then 'Validate Ledgers

                    ' The status flag is "True" only while the worker calls run. It is set back to
                    ' "False" after the loop and also in the Catch, so no exit from this block
                    ' leaves it raised. The counter starts at zero so it covers this run alone.
                    DeleteLedgers_Status = "True"
                    CountOfDeletedLedgers = 0

                    ' CheckedItems holds worksheet names. Sheets(name) raises if no sheet has that
                    ' name; the Catch below then resets the flag, shows the error text and ends
                    ' the whole handler.
                    For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1
                        Dim newworksheetname As String = chkl_Masters.CheckedItems.Item(i).ToString
                        Globals.ThisAddIn.Application.Sheets(newworksheetname).Select()
                        ' Only sheets whose A1 header reads "Ledger Name" reach
                        ' DeleteLedgersInTally; other checked sheets are skipped without a
                        ' message. Selecting the sheet first makes it the ActiveSheet that this
                        ' header test reads.
                        If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Ledger Name" Then
                            DeleteLedgersInTally()
                        End If
                    Next
                    ' A1 is selected on whichever checked sheet was made active last, so the
                    ' cursor ends at the top of that sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    DeleteLedgers_Status = "False"
                    Me.Close()
                    ' Alerts and screen updating are turned back on here, whatever state the
                    ' worker calls left them in.
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

            Else
                '''''''''''''''''''''''''''''''
                'Deleting Ledgers in Tally'
                '''''''''''''''''''''''''''''''

                If Rb_DeleteLedgers.Checked = True Then 'Delete Ledgers
                    ' Yes runs the deletion. No resets the flag and returns without closing the
                    ' form, so the user can change the choices and press OK again.
                    Dim result As DialogResult = Windows.Forms.MessageBox.Show("Do you want to delete the specified ledgers in Tally. " & vbCrLf & " Click ""Yes"" to delete." & vbCrLf & " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If result = DialogResult.Yes Then

                        DeleteLedgers_Status = "True"
                        CountOfDeletedLedgers = 0

                        For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1
                            Dim newworksheetname As String = chkl_Masters.CheckedItems.Item(i).ToString
                            Globals.ThisAddIn.Application.Sheets(newworksheetname).Select()
                            If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Ledger Name" Then
                                DeleteLedgersInTally()
                            End If
                        Next
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ElseIf result = DialogResult.No Then
                        DeleteLedgers_Status = "False"
                        Exit Sub
                    End If

                    ' Only reached after Yes, because the No branch has already exited.
                    DeleteLedgers_Status = "False"
                    Me.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub

                End If

            End If
        Catch ex As Exception
            DeleteLedgers_Status = "False"
            Windows.Forms.MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' The mode blocks below each have their own Try. An exception inside one block resets its
        ' status, is reported, and ends the handler.
        Try
            If GlobalVariable1.ValidateOrImport = "Validate" Then
                '''''''''''''''''''''''
                'Alter Parent of ledgers in validate process
                '''''''''''''''''''''''
                If Rb_AlterParentsOfLedgers.Checked = True Then

                    AlterParentAsPerLedgers_Status = "True"

                    For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1
                        Dim newworksheetname As String = chkl_Masters.CheckedItems.Item(i).ToString
                        Globals.ThisAddIn.Application.Sheets(newworksheetname).Select()
                        ' Both the A1 and B1 headers must match for the sheet to be processed.
                        ' VB's And, unlike AndAlso, reads both cells even when the first test
                        ' already fails.
                        If (Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Ledger Name") And (Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Value = "New ParentName") Then
                            Alter_ParentsOfLedgers()
                        End If
                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    AlterParentAsPerLedgers_Status = "False"
                    Me.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Else


                '''''''''''''''''''''''
                'Altering Parent of ledgers'
                '''''''''''''''''''''''

                If Rb_AlterParentsOfLedgers.Checked = True Then

                    ' Same confirmation pattern as the ledger deletion: Yes runs the parent change
                    ' over the matching sheets, No returns with the form still open.
                    Dim result As DialogResult = Windows.Forms.MessageBox.Show("Do you want to alter the parent for specified ledgers in Tally. " & vbCrLf & " Click ""Yes"" to alter." & vbCrLf & " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If result = DialogResult.Yes Then

                        AlterParentAsPerLedgers_Status = "True"

                        For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1
                            Dim newworksheetname As String = chkl_Masters.CheckedItems.Item(i).ToString
                            Globals.ThisAddIn.Application.Sheets(newworksheetname).Select()
                            If (Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Ledger Name") And (Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Value = "New ParentName") Then
                                Alter_ParentsOfLedgers()
                            End If
                        Next

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                    ElseIf result = DialogResult.No Then

                        ' Cancelling leaves the form open and the flag lowered, so pressing OK
                        ' again starts over from the first block.
                        AlterParentAsPerLedgers_Status = "False"
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    AlterParentAsPerLedgers_Status = "False"
                    Me.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub


                End If
            End If
        Catch ex As Exception
            AlterParentAsPerLedgers_Status = "False"
            Windows.Forms.MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try



        '''''''''''''''''''''''
        'Deleting StockItems'
        '''''''''''''''''''''''
        'This is only for delete stock items and will not be performed for import stock items process.

        Try
            If GlobalVariable1.ValidateOrImport = "Validate" Then
                ' Same pattern as the ledger deletion, keyed on an A1 header of "Stock Item Name"
                ' and counting into CountOfDeletedStockItems, which is reset first so the count
                ' covers this run alone.
                If Rb_DeleteStockItems.Checked = True Then 'Validate stock item

                    DeleteStockItems_Status = "True"
                    CountOfDeletedStockItems = 0

                    For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1
                        Dim newworksheetname As String = chkl_Masters.CheckedItems.Item(i).ToString
                        Globals.ThisAddIn.Application.Sheets(newworksheetname).Select()
                        If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Stock Item Name" Then
                            DeleteStockItemsIntally()
                        End If
                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    DeleteStockItems_Status = "False"
                    Me.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If


            Else

                If Rb_DeleteStockItems.Checked = True Then 'Delete stock items

                    ' Yes deletes the stock items on every checked sheet with the right header; No
                    ' returns with the form still open.
                    Dim result As DialogResult = Windows.Forms.MessageBox.Show("Do you want to delete the specified stock items in Tally. " & vbCrLf & " Click ""Yes"" to delete." & vbCrLf & " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If result = DialogResult.Yes Then

                        DeleteStockItems_Status = "True"
                        CountOfDeletedStockItems = 0

                        For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1
                            Dim newworksheetname As String = chkl_Masters.CheckedItems.Item(i).ToString
                            Globals.ThisAddIn.Application.Sheets(newworksheetname).Select()
                            If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Stock Item Name" Then
                                DeleteStockItemsIntally()
                            End If
                        Next
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ElseIf result = DialogResult.No Then
                        DeleteStockItems_Status = "False"
                        Exit Sub
                    End If

                    DeleteStockItems_Status = "False"
                    Me.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            DeleteStockItems_Status = "False"
            Windows.Forms.MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try



        '''''''''''''''''''''''
        'Altering Stock Group of StockItems'
        '''''''''''''''''''''''

        Try
            If GlobalVariable1.ValidateOrImport = "Validate" Then
                If Rb_AlterStockGrp4StockItems.Checked = True Then 'Validate alter stock groups

                    AlterStockGrpAsPerStockItems_Status = "True"

                    For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1
                        Dim newworksheetname As String = chkl_Masters.CheckedItems.Item(i).ToString
                        Globals.ThisAddIn.Application.Sheets(newworksheetname).Select()
                        ' A sheet qualifies only when A1 is "Stock Item Name" and B1 is "New Stock
                        ' Group Name"; both cells are read because And does not short-circuit.
                        If (Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Stock Item Name") And (Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Value = "New Stock Group Name") Then
                            Alter_StockGroupForStockItems()
                        End If
                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    AlterStockGrpAsPerStockItems_Status = "False"
                    Me.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub

                End If

            Else
                If Rb_AlterStockGrp4StockItems.Checked = True Then 'alter stock group for stock item

                    ' Same confirmation as the other maintenance operations: Yes changes the stock
                    ' group for the matching sheets, No returns without closing the form.
                    Dim result As DialogResult = Windows.Forms.MessageBox.Show("Do you want to alter the stock group for specified stock items in Tally. " & vbCrLf & " Click ""Yes"" to alter." & vbCrLf & " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If result = DialogResult.Yes Then

                        AlterStockGrpAsPerStockItems_Status = "True"

                        For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1
                            Dim newworksheetname As String = chkl_Masters.CheckedItems.Item(i).ToString
                            Globals.ThisAddIn.Application.Sheets(newworksheetname).Select()
                            If (Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Stock Item Name") And (Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Value = "New Stock Group Name") Then
                                Alter_StockGroupForStockItems()
                            End If
                        Next

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                    ElseIf result = DialogResult.No Then

                        AlterStockGrpAsPerStockItems_Status = "False"
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    AlterStockGrpAsPerStockItems_Status = "False"
                    Me.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            AlterStockGrpAsPerStockItems_Status = "False"
            Windows.Forms.MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try


        'When clicked on OK, Process Starts here

        DB_WorkBookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
        ' These three values identify the sheet in the status table. They are captured here,
        ' before any SaveAs below can change the active workbook, and are reused unchanged when a
        ' new status row is written.
        DB_WorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        DB_WorkBookPath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        ' FileLen reads the size of the file on disk. A workbook not yet saved to a real path has
        ' no file, so its size is taken as 0.
        If System.IO.File.Exists(DB_WorkBookPath) Then
            DB_SizeOfTheFile = FileLen(DB_WorkBookPath)
        Else
            DB_SizeOfTheFile = 0
        End If
        Dim str As String = ""
        ' The byte length is narrowed to Integer before scaling; the resulting text str is the
        ' size shown in both already-validated prompts.
        Dim SizeoftheFileinkb As Integer = Convert.ToInt32(DB_SizeOfTheFile)
        ' Dividing by 1024 gives a Double that is rounded to the nearest whole number (ties to
        ' even) when assigned to the Integer. For example 5000 bytes gives 4.88, shown as "5 KB",
        ' and a workbook with no file on disk shows "0 KB".
        SizeoftheFileinkb = SizeoftheFileinkb / 1024
        str = SizeoftheFileinkb.ToString
        str = str & " KB"

        'This is to find the data from Db_E2TDB to check whether validation is already done or not.
        Try
            Dim connstring As String = GlobalVariable1.pfFolderPath + "\WINCER\efin2_Tally"
            ' The database file lives under the program folder held in
            ' GlobalVariable1.pfFolderPath; the same connection string is built again when a
            ' status row is written.
            Dim conn As OleDbConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;")
            conn.Open()
            Dim command As OleDbCommand = New OleDbCommand()
            command.Connection = conn
            ' Workbook name, sheet and path are filtered here, and compared again later, at 429
            ' and 722.
            command.CommandText =
                "Select [WorkBookName],[WorkSheetName],[WorkBookPath],[PerformedDate],[SizeOfTheFile],[ValidationStatus] From [e2T_DB_ValidationStatus4Masters] Where [WorkBookName] = ? And [WorkSheetName] = ? And [WorkBookPath] = ? Order By [PerformedDate]"
            ' OLE DB binds ? placeholders by position, so these must be added in the same order as
            ' the Where clause; the names are only labels. If(x, "") sends an empty string in
            ' place of Nothing.
            command.Parameters.AddWithValue("@WorkBookName", If(DB_WorkBookName, ""))
            command.Parameters.AddWithValue("@WorkSheetName", If(DB_WorkSheetName, ""))
            command.Parameters.AddWithValue("@WorkBookPath", If(DB_WorkBookPath, ""))
            Try
                Dim reader As OleDbDataReader = command.ExecuteReader()

                ' Every matching row is read and each one overwrites the FromTable fields, so they
                ' end up holding the last row the provider returns. The query is ordered by
                ' PerformedDate, so that is the latest. If no row matches, the FromTable fields are not touched.
                While (reader.Read())

                    DB_WorkBookNameFromTable = reader(0)
                    DB_WorkSheetNameFromTable = reader(1)
                    DB_WorkBookPathFromTable = reader(2)
                    DB_PerformedDateFromTable = reader(3)
                    DB_SizeOfTheFileFromTable = reader(4)
                    DB_ValidationStatusFromTable = reader(5)

                End While

                ' The connection is closed on both the success and the failure path of the read. A
                ' failure here or in Open is swallowed, leaving the FromTable fields holding
                ' whatever they held before this click.
                conn.Close()

            Catch ex As Exception
                conn.Close()

            End Try
        Catch ex As Exception

        End Try


        'Message related to Validate or Import started

        Try
            If GlobalVariable1.ValidateOrImport = "Validate" Then

            Else

                ' Before an import, sheets that carry names (groups, ledgers, voucher types, cost
                ' categories, cost centres) are checked one by one; the first check that reports a
                ' clash stops the click.
                If rb_Import.Checked = True Then '2
                    Try
                        For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1

                            Dim ShtName As String = chkl_Masters.CheckedItems.Item(i).ToString

                            ' Only Groups, Ledgers and Voucher_Types are checked here; any other
                            ' checked sheet name passes through untouched.
                            If ShtName = "Groups" Then

                                ' CurrentShtName is set before each call and keeps the last
                                ' matched name afterwards. The cancel and statistics steps below
                                ' build their _Altered, _Copy and _Created sheet names from it, so
                                ' with Groups and Ledgers both checked it ends as "Ledgers".
                                CurrentShtName = "Groups"
                                LedgerNamesValidations4Import()
                                ' A "True" status closes the form and ends the click before any
                                ' company prompt or import starts.
                                If LedgerAlreadyExist_Status = "True" Then
                                    Me.Close()
                                    Exit Sub
                                End If

                            ElseIf ShtName = "Ledgers" Then

                                CurrentShtName = "Ledgers"
                                LedgerNamesValidations4Import()
                                If LedgerAlreadyExist_Status = "True" Then
                                    Me.Close()
                                    Exit Sub
                                End If

                            ElseIf ShtName = "Voucher_Types" Then

                                CurrentShtName = "Voucher_Types"
                                LedgerNamesValidations4Import()
                                If LedgerAlreadyExist_Status = "True" Then
                                    Me.Close()
                                    Exit Sub
                                End If

                            End If
                        Next
                    Catch ex As Exception

                    End Try
                    Try

                        ' The module list is scanned the same way for CostCategory and CostCentre.
                        ' Each loop has its own Try, so a failure in the first still lets the
                        ' second run, and neither failure is reported to the user.
                        For i As Integer = 0 To chkl_ModulesMasters.CheckedItems.Count - 1
                            Dim ShtName As String = chkl_ModulesMasters.CheckedItems.Item(i).ToString

                            If ShtName = "CostCategory" Then

                                CurrentShtName = "CostCategory"
                                LedgerNamesValidations4Import()
                                If LedgerAlreadyExist_Status = "True" Then
                                    Me.Close()
                                    Exit Sub
                                End If

                            ElseIf ShtName = "CostCentre" Then

                                CurrentShtName = "CostCentre"
                                LedgerNamesValidations4Import()
                                If LedgerAlreadyExist_Status = "True" Then
                                    Me.Close()
                                    Exit Sub
                                End If

                            End If

                        Next
                    Catch ex As Exception

                    End Try


                ElseIf rb_Alter.Checked = True Then

                End If
            End If

        Catch ex As Exception

        End Try

        '''''''''''''''''''''''''

        If (chkl_Masters.CheckedItems.Count = 0 And chkl_ModulesMasters.CheckedItems.Count = 0) Then

            ' Reached in both modes. The DB read and the pre-check loops above do nothing harmful
            ' with empty lists, but nothing below can run without at least one checked item in
            ' either list.
            Windows.Forms.MessageBox.Show(Me, "Please select atleast one type of masters to Validate.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else

            If GlobalVariable1.ValidateOrImport = "Validate" Then

                Try
                    ' A match needs all three current identifiers to equal the stored ones and a
                    ' stored status of "Yes". When no row was read for this sheet the values
                    ' differ and the prompt is skipped. The prompt shows the stored date but the
                    ' current file size from str.
                    If DB_WorkBookName = DB_WorkBookNameFromTable And
                        DB_WorkSheetName = DB_WorkSheetNameFromTable And
                        DB_WorkBookPath = DB_WorkBookPathFromTable And
                        DB_ValidationStatusFromTable = "Yes" Then

                        Dim result As DialogResult = Windows.Forms.MessageBox.Show("Validation is done for selected worksheet on " & DB_PerformedDateFromTable & " with size of " & str & " and found to be valid. Do you want to validate again?" & vbCrLf & " Click ""Yes"" to validate." & vbCrLf & " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        ' Yes falls through to run the validation again; No closes the form and
                        ' ends the click.
                        If result = DialogResult.Yes Then
                            ' Continue
                        ElseIf result = DialogResult.No Then
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception

                End Try

                ' At least one validation type is required. "with Tally data" leads to the Tally
                ' validators, and "mandatory only" to the mandatory-data check.
                If chk_MandatoryData.Checked = False And chk_withTallyData.Checked = False Then

                    Windows.Forms.MessageBox.Show(Me, "Please select the type of validation to be performed.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else

                End If
                ' The folder and the file name are required only when the results are to go to a
                ' new workbook; an existing workbook needs neither.
                If rb_NewWB.Checked = True And txt_folderNewWb.Text = "" Then

                    Windows.Forms.MessageBox.Show(Me, "Please select the folder to save the excel file", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If
                If rb_NewWB.Checked = True And txt_FileName.Text = "" Then

                    Windows.Forms.MessageBox.Show(Me, "Please enter the file name to save the excel file", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim SelCompaniesDisplay As String = Nothing
                If chk_withTallyData.Checked = True Then

                    Try
                        ' Failures inside CheckSelectedCompanies are swallowed; the decision below
                        ' rests only on SelCompanies.Count.
                        CheckSelectedCompanies()
                    Catch ex As Exception

                    End Try

                    If SelCompanies.Count = 0 Then
                        Windows.Forms.MessageBox.Show(Me, "Please select a company in Tally to validate.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End If

                    Try
                        For i As Integer = 0 To SelCompanies.Count - 1

                            ' The + binds tighter than &, so i + 1 is added as a number before
                            ' joining: two companies A and B give "1. A" and "2. B", each followed
                            ' by a newline. Appending to Nothing with & starts from an empty
                            ' string.
                            SelCompaniesDisplay = SelCompaniesDisplay & i + 1 & ". " & SelCompanies(i).ToString & vbNewLine
                        Next
                    Catch ex As Exception

                    End Try


                    Dim CloseComp As String = Nothing
                    ' One company gets a plain confirmation; several get a request to close all
                    ' but the one to validate against.
                    If SelCompanies.Count = 1 Then
                        CloseComp = "Currently, the following company is opened in Tally:" & vbNewLine & vbNewLine & SelCompaniesDisplay _
                                    & vbNewLine & "Please confirm whether you want to validate data against masters from this company." & vbNewLine & vbNewLine & "Click ok to proceed."
                    Else
                        CloseComp = "Currently, the following companies are opened in Tally:" & vbNewLine & vbNewLine & SelCompaniesDisplay _
                            & vbNewLine & "Please ensure that the company for which validate is to be performed is active company. Close all other companies and keep open only the company for which validate is to be performed." & vbNewLine & vbNewLine & "Click ok to proceed."
                    End If


                    ' Cleared before any validator runs so only this click's results decide the
                    ' outcome: any False in the list means invalid, and an empty list counts as
                    ' valid.
                    ListOfValidOrNot.Clear()
                    ''''''''''''''''''''''''

                    If Windows.Forms.MessageBox.Show(Me, CloseComp, "T-CAAT", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                        GlobalVariable1.GFName = "Validate-Masters"
                        ' Only the first listed company is recorded in the activity-log fields
                        ' filled just before TCAAT_AddTo_Table(1).
                        GlobalVariable1.ALgReFirstFld = SelCompanies(0).ToString
                        GlobalVariable1.ALgReSecFld = ""
                        GlobalVariable1.ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        GlobalVariable1.ActLogWorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        GlobalVariable1.ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        GlobalVariable1.TCAAT_AddTo_Table(1)

                        Try
                            WINCER_PF.processThread.Show("Validating Masters...Please wait")

                            If rb_NewWB.Checked = True Then
                                ' With alerts off, SaveAs replaces an existing file of the same
                                ' name without asking, and with screen updating off the switch of
                                ' workbooks is not redrawn.
                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                Globals.ThisAddIn.Application.ScreenUpdating = False
                                Dim sourceFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                                Dim NewWBpath As String = Nothing
                                NewWBpath = txt_folderNewWb.Text & "\" & txt_FileName.Text & ".xlsx"
                                ' xlOpenXMLWorkbook writes the .xlsx format matching the extension
                                ' built above, so folder Out and name Check give Out\Check.xlsx.
                                ' After SaveAs the active workbook is the new file, so the
                                ' validators and the later Save act on it, while DB_WorkBookPath
                                ' still holds the path read earlier.
                                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(NewWBpath, XlFileFormat.xlOpenXMLWorkbook)
                                Globals.ThisAddIn.Application.Workbooks.Open(NewWBpath)
                            End If

                            ' The Tally-linked validators run whenever "with Tally data" is
                            ' checked.
                            If chk_withTallyData.Checked = True Then

                                ' The import and alter radio buttons pick different validator
                                ' sets. Inventories runs the accounting checks first and then the
                                ' inventory checks; cost centres need a checked module item.
                                If rb_Import.Checked = True Then '2

                                    If rb_Accounting.Checked = True And chkl_Masters.CheckedItems.Count <> 0 Then '3
                                        ValidateAccounting()
                                    End If

                                    If rb_Inventories.Checked = True And chkl_Masters.CheckedItems.Count <> 0 Then '3
                                        ValidateAccounting()
                                        ValidateInventory()
                                    End If

                                    If chk_CostCentres.Checked = True And chkl_ModulesMasters.CheckedItems.Count <> 0 Then
                                        ValidateCostCentre()
                                    End If

                                    ' Bill-wise validation runs only on the import side; the alter
                                    ' side has no bill-wise step.
                                    If chk_BillWise.Checked = True And chkl_ModulesMasters.CheckedItems.Count <> 0 Then

                                        ValidateBillWise()

                                    End If


                                ElseIf rb_Alter.Checked = True Then ''1

                                    If rb_Accounting.Checked = True And chkl_Masters.CheckedItems.Count <> 0 Then '3
                                        ValidateAccounting_Alter()
                                    End If

                                    If rb_Inventories.Checked = True And chkl_Masters.CheckedItems.Count <> 0 Then '3
                                        ValidateAccounting_Alter()
                                        ValidateInventory_Alter()

                                    End If

                                    If chk_CostCentres.Checked = True And chkl_ModulesMasters.CheckedItems.Count <> 0 Then
                                        ValidateCostCentre_Alter()
                                    End If



                                End If


                            End If

                            ' Index sheets are built after all validators, so they cover any
                            ' sheets the validators created.
                            If chk_indexSheets.Checked = True Then
                                GlobalVariable1.eCAAT_IndexSheets()
                            End If


                            ' ValidationStatus is set to "Yes" only on this success path; it
                            ' decides below whether a status row is written.
                            If ListOfValidOrNot.Contains(False) Then
                                Windows.Forms.MessageBox.Show("The data is invalid. Please enter correct data to continue.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                Windows.Forms.MessageBox.Show("The selected Masters are valid.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ValidationStatus = "Yes"
                            End If

                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Me.Close()

                        Catch ex As Exception
                            ' Any exception restores Excel's display settings and closes the form
                            ' without a message and without setting a status.
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Me.Close()
                        End Try
                    Else
                        Try

                            ' Cancelling the company prompt removes the working sheets built for
                            ' CurrentShtName. Each delete has its own Try, so a missing _Altered
                            ' sheet does not stop the _Copy delete.
                            Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Altered").Delete
                        Catch ex As Exception

                        End Try
                        Try

                            Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Copy").Delete
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Me.Close()

                    End If

                ElseIf chk_MandatoryData.Checked = True And chk_withTallyData.Checked = False Then
                    ' Mandatory-only path: no company is involved, so the company field of the
                    ' activity log stays blank.
                    GlobalVariable1.GFName = "Validate-Masters"
                    GlobalVariable1.ALgReFirstFld = ""
                    GlobalVariable1.ALgReSecFld = ""
                    GlobalVariable1.ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    GlobalVariable1.ActLogWorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    GlobalVariable1.ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    GlobalVariable1.TCAAT_AddTo_Table(1)

                    Try


                        WINCER_PF.processThread.Show("Validating Masters...Please wait")


                        If rb_NewWB.Checked = True Then
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            Dim sourceFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                            Dim NewWBpath As String = Nothing
                            NewWBpath = txt_folderNewWb.Text & "\" & txt_FileName.Text & ".xlsx"
                            Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(NewWBpath, XlFileFormat.xlOpenXMLWorkbook)
                            Globals.ThisAddIn.Application.Workbooks.Open(NewWBpath)
                        End If


                        ' This repeats the ElseIf condition above and always holds on this path.
                        If chk_MandatoryData.Checked = True And chk_withTallyData.Checked = False Then

                            ValidateMandatoryData()

                        End If

                        If chk_indexSheets.Checked = True Then
                            GlobalVariable1.eCAAT_IndexSheets()
                        End If

                        ' Same outcome rule as the company path: any False from
                        ' ValidateMandatoryData marks the data invalid, an empty list counts as
                        ' valid.
                        If ListOfValidOrNot.Contains(False) Then
                            Windows.Forms.MessageBox.Show("The data in mandatory fields are missing in the selected Masters. Please enter mandatory data and continue.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            Windows.Forms.MessageBox.Show("The selected Masters are valid.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ValidationStatus = "Yes"
                        End If

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Me.Close()

                    Catch ex As Exception
                        ' As on the company path, an exception restores the display settings and
                        ' closes the form silently.
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Me.Close()
                    End Try
                End If


                If ValidationStatus = "Yes" Then
                    ' Alerts are off so Save does not prompt. The file is saved before its size is
                    ' measured, so the stored size reflects the saved state of the file at
                    ' DB_WorkBookPath.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    DB_ValidationStatus = "Yes"
                    If System.IO.File.Exists(DB_WorkBookPath) Then
                        DB_SizeOfTheFile = FileLen(DB_WorkBookPath)
                    Else
                        DB_SizeOfTheFile = 0
                    End If
                    Dim SizeoftheFileinkbt As Integer = Convert.ToInt32(DB_SizeOfTheFile)
                    ' Same rounding as above: 5000 bytes is stored as the text "5 KB", and
                    ' DB_SizeOfTheFile is reused to hold that text.
                    SizeoftheFileinkbt = SizeoftheFileinkbt / 1024
                    DB_SizeOfTheFile = SizeoftheFileinkbt.ToString
                    DB_SizeOfTheFile = DB_SizeOfTheFile & " KB"

                    ' Errors while writing are swallowed, so a failed insert only means the next
                    ' click will not offer to skip validation.
                    Try

                        Dim CurrentDate As Date = Now().Date
                        Dim connstring As String = GlobalVariable1.pfFolderPath + "\WINCER\efin2_Tally"
                        Dim connectionString As String = Nothing
                        connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"


                        Dim strsqll As String = Nothing
                        ' WorkBkandSheetNameExist is never set to True, so every successful
                        ' validation inserts a new row rather than updating one; the read near the
                        ' top orders by PerformedDate, so the newest row is what the next click
                        ' sees.
                        Dim WorkBkandSheetNameExist As Boolean = False

                        Using conn As OleDbConnection = New OleDbConnection(connectionString)
                            conn.Open()

                            If WorkBkandSheetNameExist = False Then

                                strsqll = Nothing
                                ' PerformedDate comes from the database's own Now() rather than a
                                ' parameter, so only five ? placeholders are bound, in the listed
                                ' column order.
                                strsqll =
                                "Insert Into [e2T_DB_ValidationStatus4Masters] " &
                                "([WorkBookName],[WorkSheetName],[WorkBookPath],[PerformedDate],[SizeOfTheFile],[ValidationStatus]) " &
                                "Values (?,?,?," &
                                "Now(),?,?); "

                                Dim cmd As OleDbCommand = New OleDbCommand(strsqll, conn)
                                cmd.Parameters.AddWithValue("@WorkBookName", If(DB_WorkBookName, ""))
                                cmd.Parameters.AddWithValue("@WorkSheetName", If(DB_WorkSheetName, ""))
                                cmd.Parameters.AddWithValue("@WorkBookPath", If(DB_WorkBookPath, ""))
                                cmd.Parameters.AddWithValue("@SizeOfTheFile", If(DB_SizeOfTheFile, ""))
                                cmd.Parameters.AddWithValue("@ValidationStatus", If(DB_ValidationStatus, ""))
                                cmd.ExecuteNonQuery()
                                cmd.Cancel()

                            End If
                            conn.Close()
                        End Using


                    Catch ex As Exception

                    End Try
                End If

            ElseIf GlobalVariable1.ValidateOrImport = "Import" Then 'Import or validate

                ' Unlike the Validate branch, this check has no Try around it. Yes marks a direct
                ' import in DirectImportStatus, No goes on without changing it, and Cancel sets
                ' "No" and closes the form.
                If DB_WorkBookName = DB_WorkBookNameFromTable And
                    DB_WorkSheetName = DB_WorkSheetNameFromTable And
                    DB_WorkBookPath = DB_WorkBookPathFromTable And
                    DB_ValidationStatusFromTable = "Yes" Then

                    Dim result As DialogResult = Windows.Forms.MessageBox.Show("Validation is done for selected worksheet on " & DB_PerformedDateFromTable & " with Size of " & str & " and found to be valid. Do you want to import the masters? " & vbCrLf &
                                                                               " Click ""Yes"" to import." & vbCrLf & " Click ""No"" to validate once again and import." & vbCrLf & " Click ""Cancel"" to exit.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                    If result = DialogResult.Yes Then
                        DirectImportStatus = "Yes"
                    ElseIf result = DialogResult.No Then

                    ElseIf result = DialogResult.Cancel Then
                        DirectImportStatus = "No"
                        Me.Close()
                        Exit Sub
                    End If
                End If


                ' An output folder is required only when the XML option is chosen.
                If rb_XML.Checked = True And txt_FolderPath.Text = "" Then

                    Windows.Forms.MessageBox.Show(Me, "Please select the folder to save the xml file", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                Else

                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim SelCompaniesDisplay As String = Nothing
                Try
                    ' Import always needs a company, whatever validation options are set; failures
                    ' in CheckSelectedCompanies are swallowed and only the count below decides.
                    CheckSelectedCompanies()
                Catch ex As Exception

                End Try

                If SelCompanies.Count = 0 Then
                    Windows.Forms.MessageBox.Show(Me, "Please select the company in Tally to import data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If

                Try
                    For i As Integer = 0 To SelCompanies.Count - 1

                        ' Builds the same numbered list as in validation: "1. A", "2. B" and so
                        ' on, one company per line.
                        SelCompaniesDisplay = SelCompaniesDisplay & i + 1 & ". " & SelCompanies(i).ToString & vbNewLine
                    Next
                Catch ex As Exception

                End Try

                Dim CloseComp As String = Nothing
                ' Both wordings carry the backup note; several companies also get a request to
                ' close all but the target one.
                If SelCompanies.Count = 1 Then
                    CloseComp = "Currently, the following company is opened in Tally:" & vbNewLine & vbNewLine & SelCompaniesDisplay _
                                & vbNewLine & "Please confirm whether you want to import masters for this company." & vbNewLine &
                                vbNewLine & "𝙉𝙤𝙩𝙚 : Please take backup of your tally data before performing this function." &
                                vbNewLine & vbNewLine & "Click ok to proceed."
                Else
                    CloseComp = "Currently, the following companies are opened in Tally:" & vbNewLine & vbNewLine & SelCompaniesDisplay _
                        & vbNewLine & "Please ensure that the company for which masters are to be imported is active company. Close all other companies and keep open only the company for which masters are to be imported." & vbNewLine & vbNewLine &
                        "𝙉𝙤𝙩𝙚 : Please take backup of your tally data before performing this function." & vbNewLine & vbNewLine & "Click ok to proceed."
                End If

                If Windows.Forms.MessageBox.Show(Me, CloseComp, "T-CAAT", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                    GlobalVariable1.GFName = "Import-Masters"
                    ' The activity log records only the first listed company, as in validation.
                    GlobalVariable1.ALgReFirstFld = SelCompanies(0).ToString
                    GlobalVariable1.ALgReSecFld = ""
                    GlobalVariable1.ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    GlobalVariable1.ActLogWorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    GlobalVariable1.ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                    Try

                        'Clearing existing data in datagrid
                        Try
                            ' The shared statistics table is emptied of rows and columns and
                            ' rebuilt with Name, Action and Count, each step in its own Try, so
                            ' counts from an earlier import do not show up in this summary.
                            GlobalFunctions.dgv_StatsMasters.Rows.Clear()
                            GlobalFunctions.dgv_StatsMasters.Columns.Clear()

                        Catch ex As Exception

                        End Try


                        'Taking Name,Action,Count columns
                        Try
                            GlobalFunctions.dgv_StatsMasters.Columns.Add("Name", GetType(String))
                            GlobalFunctions.dgv_StatsMasters.Columns.Add("Action", GetType(String))
                            GlobalFunctions.dgv_StatsMasters.Columns.Add("Count", GetType(Integer))

                        Catch ex As Exception

                        End Try

                        ' As in validation, Inventories imports accounting masters first and then
                        ' inventory masters. Cost centre, bill-wise and attendance imports each
                        ' depend on their own checkbox plus at least one checked module item.
                        If rb_Accounting.Checked = True And chkl_Masters.CheckedItems.Count <> 0 Then '3
                            ImportAccountingMasters()
                        End If

                        If rb_Inventories.Checked = True And chkl_Masters.CheckedItems.Count <> 0 Then '3
                            ImportAccountingMasters()
                            ImportInventoriesMasters()
                        End If

                        If chk_CostCentres.Checked = True And chkl_ModulesMasters.CheckedItems.Count <> 0 Then
                            ImportCostCentreMasters()
                        End If

                        If chk_BillWise.Checked = True And chkl_ModulesMasters.CheckedItems.Count <> 0 Then
                            ImportBillWiseMasters()

                        End If

                        If chk_Attendance.Checked = True And chkl_ModulesMasters.CheckedItems.Count <> 0 Then
                            ImportAttendanceMasters()

                        End If

                        ' After this message the form closes and the handler ends.
                        If exitsub = True Then
                            ' exitsub is tested only after every selected importer has returned;
                            ' when it is True, EndPrb is called before the message is shown.
                            GlobalVariable1.EndPrb()
                            Windows.Forms.MessageBox.Show("The highlighted cells are mandatory. Please fill data and import.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Me.Close()
                            Exit Sub


                        End If

                        ''''''''

                        Dim StatsMasters As String = Nothing

                        If GlobalFunctions.dgv_StatsMasters.Rows.Count <> 0 Then
                            For i As Integer = 0 To GlobalFunctions.dgv_StatsMasters.Rows.Count - 1


                                ' Each statistics row becomes one line "Name - Action : Count", so
                                ' a row of Ledgers, Created and 12 gives "Ledgers - Created : 12".
                                StatsMasters = StatsMasters & GlobalFunctions.dgv_StatsMasters.Rows(i)("Name").ToString & " - " & GlobalFunctions.dgv_StatsMasters.Rows(i)("Action").ToString & " : " & GlobalFunctions.dgv_StatsMasters.Rows(i)("Count").ToString & vbNewLine

                            Next
                        End If

                        'Statistics will be shown here

                        Dim StatsDataGVMasters As String = Nothing

                        ' VB string comparison treats Nothing as equal to "", so with no rows both
                        ' strings stay Nothing and the summary prompt below is skipped entirely.
                        If StatsMasters <> "" Then StatsDataGVMasters = "𝐌𝐚𝐬𝐭𝐞𝐫𝐬 :" & vbNewLine & vbNewLine & StatsMasters & vbNewLine & vbNewLine


                        If StatsDataGVMasters <> "" Then
                            ' Yes writes the counts to a new sheet; No disposes and closes the
                            ' form, and the handler still goes on to the sheet renaming below.
                            If Windows.Forms.MessageBox.Show(Me, StatsDataGVMasters & vbNewLine & "Do you want to save the statistics data into excel?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                                Dim DisplayCount As Integer = 0
                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                Globals.ThisAddIn.Application.ScreenUpdating = False

                                If GlobalFunctions.dgv_StatsMasters.Rows.Count <> 0 Then
                                    'If a worksheet is present with the same name as a new sheet creating means deleting the previous sheet and creating a new one.
                                    Dim Shtname As String = ""
                                    ' The new sheet is added after the last worksheet and becomes
                                    ' the active sheet, so the writes below land on it. If the
                                    ' rename fails the sheet keeps Excel's default name.
                                    Globals.ThisAddIn.Application.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Item(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count))
                                    Try
                                        Shtname = GlobalVariable1.ListOfSheetNames("Statistics")
                                        Globals.ThisAddIn.Application.ActiveSheet.Name = Shtname 'Statistics
                                    Catch ex As Exception

                                    End Try
                                End If


                                If GlobalFunctions.dgv_StatsMasters.Rows.Count <> 0 Then
                                    ' DisplayCount starts at the header row 1 and is incremented
                                    ' before each write, so table row i lands on worksheet row i +
                                    ' 2; three table rows fill worksheet rows 2 to 4.
                                    DisplayCount = 1
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "MastersType"
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Font.Bold = True
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "Action"
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Font.Bold = True
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Value = "Count"
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Font.Bold = True

                                    For i As Integer = 0 To GlobalFunctions.dgv_StatsMasters.Rows.Count - 1
                                        DisplayCount = DisplayCount + 1
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(DisplayCount, 1).Value = GlobalFunctions.dgv_StatsMasters.Rows(i)("Name")
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(DisplayCount, 2).Value = GlobalFunctions.dgv_StatsMasters.Rows(i)("Action")
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(DisplayCount, 3).Value = GlobalFunctions.dgv_StatsMasters.Rows(i)("Count")

                                    Next

                                End If

                                ' Columns are fitted after all values are written so the widths
                                ' match the longest entry in each column.
                                Globals.ThisAddIn.Application.ActiveSheet.Columns().AutoFit
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                Globals.ThisAddIn.Application.DisplayAlerts = True
                                Globals.ThisAddIn.Application.ScreenUpdating = True

                            Else
                                Me.Dispose()
                                Me.Close()

                            End If

                            Try

                                ' Renames the working copy for CurrentShtName to _Created and
                                ' reselects the source sheet. This runs only when a summary was
                                ' shown, and a missing _Copy sheet is ignored.
                                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Copy").Select
                                Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName & "_Created"
                                Globals.ThisAddIn.Application.Sheets(CurrentShtName).Select

                            Catch ex As Exception

                            End Try
                        End If

                        ' EndPrb runs on the normal path only; the exception path below just
                        ' restores the display settings and closes the form.
                        GlobalVariable1.EndPrb()


                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Me.Close()
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Me.Close()
                    End Try
                Else
                    Try

                        ' Same cleanup as on the validation side: cancelling the company prompt
                        ' deletes the _Altered and _Copy sheets for CurrentShtName, each in its
                        ' own Try.
                        Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Altered").Delete
                    Catch ex As Exception

                    End Try
                    Try

                        Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Copy").Delete
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Me.Close()
                End If


            End If


        End If


    End Sub

End Class
