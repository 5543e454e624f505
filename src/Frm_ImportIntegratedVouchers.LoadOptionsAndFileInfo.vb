' Sets up a form for validating or importing vouchers from the active Excel worksheet. On load it
' reads the headings in A1:Z1 and requires "Trans Id". It then ticks the voucher-type and option
' controls that match the heading sets it finds, and the global ValidateOrImport decides which
' group boxes appear. The option handlers show or lock dependent inputs, and both Cancel and
' FormClosed turn Excel's ScreenUpdating and DisplayAlerts back on. Two protected helpers record a
' workbook's validation status in a local Access database and set text or number formats on the
' voucher-number columns.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ImportIntegratedVouchers
    Inherits System.Windows.Forms.Form

    Private Sub Frm_ImportIntegratedVouchers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If e2TPro_Click = "Yes" Then
            chk_Attendance.Checked = False
            GroupBox2.Visible = False
        End If
        ' If "Trans Id" is missing this call closes the form, but Exit Sub only leaves the helper,
        ' so the rest of Load still runs.
        Load_Sheets_With_Vouchers_CC_Or_BW()

        ' Any other value of ValidateOrImport leaves every group at its designer visibility.
        If ValidateOrImport = "Validate" Then
            QuickTip = "Vouchers"
            grp_import.Visible = False
            grp_Validate.Visible = True
            chk_indexSheets.Visible = True
            grp_SelectType.Visible = True

        ElseIf ValidateOrImport = "Import" Then
            QuickTip = "Vouchers"
            grp_import.Visible = True
            grp_Validate.Visible = False
            chk_indexSheets.Visible = False
            grp_SelectType.Visible = False
            chk_AutoNumberVchrs.Visible = True
        End If
        ' If no window matches the title, the error is ignored; Me.Activate then gives focus back
        ' to this form either way.
        Try
            AppActivate("Microsoft excel")
        Catch ex As Exception

        End Try
        Me.Activate()
        AddValidationSummaryIfError.Clear()
    End Sub

    Sub Load_Sheets_With_Vouchers_CC_Or_BW()
        Try
            Dim totRange As Excel.Range
            ' Only 26 columns (A to Z) are scanned, so headings beyond column Z are never
            ' detected; Value returns a two-dimensional array that For Each walks cell by cell.
            totRange = Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Z1")
            Dim HeadingArray = totRange.Value
            Dim foundHeading As New List(Of String)
            ' An empty cell yields Nothing, so ToString throws and this Try ends the loop at the
            ' first blank, which means headings after a gap are not collected.
            Try
                For Each MyHeading In HeadingArray
                    foundHeading.Add(MyHeading.ToString)
                Next MyHeading
            Catch ex As Exception

            End Try
            ' List.Contains uses exact, case-sensitive string equality, so "trans id" or a
            ' trailing space counts as missing.
            If foundHeading.Contains("Trans Id") Then
            Else
                MessageBox.Show("""Trans Id"" column is not available or is given wrong. Please check.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End If

            ' Either spelling of the transaction-type heading selects accounting vouchers.
            If (foundHeading.Contains("Trans Type(Cheque/Others)") Or foundHeading.Contains("Transaction Type(Cheque/Others)")) Then
                rb_Accounting.Checked = True
            End If

            ' All four inventory headings must be present; because this runs after the accounting
            ' check, it takes precedence when both buttons share a container.
            If (foundHeading.Contains("Item Name") And foundHeading.Contains("Quantity") And foundHeading.Contains("UOM") And foundHeading.Contains("Rate/ Tax Rate")) Then
                rb_Inventories.Checked = True
            End If

            If (foundHeading.Contains("Cost Category") And foundHeading.Contains("Cost Centre")) Then
                chk_CostCentres.Checked = True
            End If

            ' Bill-wise details are switched on only when all four bill headings exist.
            If (foundHeading.Contains("BillType") And foundHeading.Contains("Ref. Name") And foundHeading.Contains("Bill Debit") And foundHeading.Contains("Bill Credit")) Then
                chk_BillWise.Checked = True
            End If

            ' Attendance is not turned on while e2TPro_Click "Yes" hides it (see Load).
            If e2TPro_Click <> "Yes" And (foundHeading.Contains("Attendance Type") And foundHeading.Contains("Attendance Type Time Value")) Then
                chk_Attendance.Checked = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        ' FormClosed restores the same two flags, so they are also reset when the form closes
        ' another way.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Me.Close()
    End Sub

    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        ' If the dialog is cancelled, SelectedPath keeps its earlier value; the same dialog serves
        ' btn_BrowseForNewWB, so the last folder chosen in either carries over.
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    Private Sub Frm_ImportIntegratedVouchers_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        ' Only the newly checked button acts, so rb_XML and rb_Tally together act as a toggle for
        ' the folder inputs and the auto-number option.
        If rb_XML.Checked = True Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
            chk_AutoNumberVchrs.Visible = False
        End If
    End Sub

    Private Sub rb_Tally_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Tally.CheckedChanged
        If rb_Tally.Checked = True Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
            chk_AutoNumberVchrs.Visible = True
        End If
    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            Dim HelpFile As String
            HelpFile = TCAAT_gReHelpFile
            Help.ShowHelp(Me, HelpFile, HelpNavigator.Topic, "Import_Vouchers.html")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rb_NewWB_CheckedChanged(sender As Object, e As EventArgs) Handles rb_NewWB.CheckedChanged
        If rb_NewWB.Checked = True Then
            txt_folderNewWb.Visible = True
            btn_BrowseForNewWB.Visible = True
            lbl_fileNAme.Visible = True
            txt_FileName.Visible = True
        End If
    End Sub

    Private Sub btn_BrowseForNewWB_Click(sender As Object, e As EventArgs) Handles btn_BrowseForNewWB.Click
        FolderBrowserDialog1.ShowDialog()
        txt_folderNewWb.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    Private Sub chk_withTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles chk_withTallyData.CheckedChanged
        ' Unticking the box at the next step fires this handler again, which takes the ElseIf
        ' branch and re-enables chk_MandatoryData.
        If chk_withTallyData.Checked = True Then
            TallyCrush()
            ' When CrushTally is not "Yes", mandatory data is forced on and locked while Tally
            ' data is selected.
            If CrushTally = "Yes" Then
                chk_withTallyData.Checked = False
            Else
                chk_MandatoryData.Checked = True
                chk_MandatoryData.Enabled = False
            End If

        ElseIf chk_withTallyData.Checked = False Then
            chk_MandatoryData.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Delete-then-insert keeps one current status row per workbook, sheet and location, provided
    ''' the delete succeeds; any failure is swallowed without notice.
    ''' </summary>
    Protected Sub SaveValidatedFileInfoDetails(ActiveWorkbookName As String, ActivesheetName As String, Location As String, VAlidatedOrNot As String, IsValidOrNot As String)
        Try

            ' Also overwrites the shared pfFolderPath as a side effect.
            pfFolderPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Dim sourcepath As String
            sourcepath = pfFolderPath & "\PRISAREX\T_CAAT"

            Dim ToDeleteTableQuery As String
            Dim catalog As New ADOX.Catalog
            Dim ConnStr As String = "Provider=Microsoft.ACE.OLEDB.12.0;" & _
            "Data Source=" & sourcepath & "\E2TDB.mdb;" & _
             "Jet OLEDB:Database Password=;"

            Dim sqlConnection1 As New OleDbConnection(ConnStr)

            Dim DeleteTableCommand As OleDbCommand
            Dim ToInsertDataCommand As OleDbCommand
            Dim ToInsertDataQuery As String

            sqlConnection1.Open()
            Try
                ' OLE DB uses positional ? markers, so parameters must be added in this exact
                ' order; a Nothing argument is stored as an empty string.
                ToDeleteTableQuery = "Delete from [ValidateWorkbookStatus] where WorkbookName = ? and WorkSheetName = ? and Location = ?"
                DeleteTableCommand = New OleDbCommand(ToDeleteTableQuery, sqlConnection1)
                DeleteTableCommand.Parameters.AddWithValue("@WorkbookName", If(ActiveWorkbookName, ""))
                DeleteTableCommand.Parameters.AddWithValue("@WorkSheetName", If(ActivesheetName, ""))
                DeleteTableCommand.Parameters.AddWithValue("@Location", If(Location, ""))
                DeleteTableCommand.ExecuteNonQuery()
                DeleteTableCommand.Cancel()
            Catch ex As Exception

            End Try
            ' If the file date cannot be read (for example a path that does not exist), this keeps
            ' the default Date value, and that value is stored.
            Dim ModifiedDateAndTime As Date
            Try
                ModifiedDateAndTime = FileDateTime(Location & "\" & ActiveWorkbookName)
            Catch ex As Exception

            End Try
            Try
                ToInsertDataQuery = "Insert Into " & "[ValidateWorkbookStatus]" & " (WorkbookName ,WorkSheetName ,Location , ValidatedOrNot ,IsValidOrNot ,LastUpdatedDateAndTime) Values (?, ?, ?, ?, ?, ?)"
                ToInsertDataCommand = New OleDbCommand(ToInsertDataQuery, sqlConnection1)
                ToInsertDataCommand.Parameters.AddWithValue("@WorkbookName", If(ActiveWorkbookName, ""))
                ToInsertDataCommand.Parameters.AddWithValue("@WorkSheetName", If(ActivesheetName, ""))
                ToInsertDataCommand.Parameters.AddWithValue("@Location", If(Location, ""))
                ToInsertDataCommand.Parameters.AddWithValue("@ValidatedOrNot", If(VAlidatedOrNot, ""))
                ToInsertDataCommand.Parameters.AddWithValue("@IsValidOrNot", If(IsValidOrNot, ""))
                ' CStr formats the date using the current culture's settings, so the stored text
                ' depends on the machine's regional options.
                ToInsertDataCommand.Parameters.AddWithValue("@LastUpdatedDateAndTime", CStr(ModifiedDateAndTime))
                ToInsertDataCommand.ExecuteNonQuery()
                ToInsertDataCommand.Cancel()
            Catch ex As Exception

            Finally
                ' The connection closes after the insert attempt; if Open itself throws, the outer
                ' Catch swallows it.
                sqlConnection1.Close()

            End Try
        Catch ex As Exception

        End Try
    End Sub

    Protected Sub UpdateFileWithCorrectFormat()
        Try
            Dim NumberofRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.count
            Dim NumberofColumns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim CurrentColumnDataTypeArray As New List(Of String)
            ' Despite its name, ROwNUmber is the column index across the used heading row.
            For ROwNUmber = 1 To NumberofColumns
                CurrentColumnDataTypeArray.Clear()
                Dim CurrentCellCc As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ROwNUmber).Value
                If CurrentCellCc = "VchNumber" Or CurrentCellCc = "Trans Id" Then
                    ' Address returns text such as "$C$1"; splitting on "$" gives "", "C", "1", so
                    ' element 1 is the column letter "C".
                    Dim CurrentColumn = Split(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ROwNUmber).Address, "$")(1)
                    For rowindex = 2 To NumberofRows
                        Try
                            ' A blank cell has no value, so ToString throws and that row is simply
                            ' skipped.
                            Dim dataTypevalue = Globals.ThisAddIn.Application.ActiveSheet.Cells(rowindex, ROwNUmber).Value.ToString()
                            ' Select Case True takes the first true case; dataTypevalue is always
                            ' a String, so any non-numeric value becomes "Character" and the Date
                            ' case is never reached.
                            Select Case True
                                Case IsNumeric(dataTypevalue)
                                    CurrentColumnDataTypeArray.Add("Numeric")
                                Case TypeOf (dataTypevalue) Is String
                                    CurrentColumnDataTypeArray.Add("Character")
                                Case (isDateField(dataTypevalue))
                                    CurrentColumnDataTypeArray.Add("Date")
                                Case Else
                            End Select
                        Catch ex As Exception

                        End Try
                    Next
                    ' Mixed content such as 101, 102 and "A-7" makes the column text ("@") so
                    ' numbers stay as written. An all-numeric column gets "0", a whole-number
                    ' format. A column with no readable values keeps its format.
                    If CurrentColumnDataTypeArray.Contains("Numeric") And CurrentColumnDataTypeArray.Contains("Character") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(CurrentColumn + ":" + CurrentColumn).NumberFormat = "@"
                    ElseIf CurrentColumnDataTypeArray.Contains("Numeric") And Not CurrentColumnDataTypeArray.Contains("Character") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(CurrentColumn + ":" + CurrentColumn).NumberFormat = "0"
                    ElseIf Not CurrentColumnDataTypeArray.Contains("Numeric") And CurrentColumnDataTypeArray.Contains("Character") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(CurrentColumn + ":" + CurrentColumn).NumberFormat = "@"
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
