' Finds secondary worksheets whose columns match the primary sheet's columns, lists them, and
' prepares the shared state for appending them. Fetch_Matching_Sheets_And_Load_in_CheckBox reads
' each candidate sheet's column names through an OLE DB connection to the active workbook and
' compares them with PriLst. Each sheet that matches goes into ChkLB_AppendFiles, and its table
' name goes into AppendTBlList. LoadAppendFiles builds AppendSecTblList and the field strings
' gReSecFld and gReFirstFld from that list and PriFileFldOrder, then calls AppendFiles1, so the
' checklist must be filled first. Excel_FormattingCode4Append applies fixed column formats to the
' active sheet.
Imports Microsoft.Office.Interop

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends every listed sheet, without asking the user to choose. On success the form closes
    ''' with the cursor reset. On any error it restores screen updating, shows a message and removes
    ''' a leftover "Append" sheet.
    ''' </summary>
    Private Sub LoadAppendFiles()

        Try
            ' A failure here is ignored, and the append goes ahead anyway.
            ActiveSheet()
        Catch ex As Exception
        End Try

        ' Every item is ticked first, so the count = 0 branch below is reached only when the
        ' checklist is empty.
        For num_rows As Integer = 0 To ChkLB_AppendFiles.Items.Count - 1
            ChkLB_AppendFiles.SetItemChecked(num_rows, True)
        Next

        EmptyGlobalVariables()
        gReActualcond = Nothing
        gReFirstFld = Nothing
        gReSecFld = Nothing
        Try

            gReFirstFld = ""
            gReSecFld = ""

            AppendSecTblList = New ArrayList
            Dim count As Integer = 0

            For iLp = 0 To ChkLB_AppendFiles.Items.Count - 1

                ' The "$" suffix forms the OLE DB table name of a worksheet. Unlike setabname in
                ' the fetch method, the name is never quoted here.
                Dim tn As String = ChkLB_AppendFiles.Items(iLp).ToString & "$"
                If ChkLB_AppendFiles.GetItemChecked(iLp) = True Then
                    count += 1
                    AppendSecTblList.Add(tn)

                End If
            Next

            If count = 0 Then
                MessageBox.Show("No records to Append", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            ' Builds two comma-separated lists in PriFileFldOrder's order. For fields Date and
            ' Amount this gives "[Date],[Amount]," and "a.[Date],a.[Amount],", before the trailing
            ' commas are cut.
            For j As Integer = 0 To PriFileFldOrder.Count - 1
                gReSecFld = gReSecFld & "[" & PriFileFldOrder.Item(j) & "],"
                gReFirstFld = gReFirstFld & "a.[" & PriFileFldOrder.Item(j) & "],"
            Next

            ' If PriFileFldOrder is empty, both strings are "", Substring(0, -1) throws, and
            ' control goes to the Catch block.
            gReSecFld = gReSecFld.Substring(0, gReSecFld.Length - 1)
            gReFirstFld = gReFirstFld.Substring(0, gReFirstFld.Length - 1)
            ' Only "[sc_no]" followed by a comma is removed, so a last field named sc_no stays.
            ' gReFirstFld keeps sc_no in either case.
            gReSecFld = gReSecFld.Replace("[sc_no],", Nothing)

            ' Screen updating stays off while AppendFiles1 writes to the sheet. It is turned back
            ' on below, or in the Catch block if anything throws.
            Globals.ThisAddIn.Application.ScreenUpdating = False

            AppendFiles1()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            EnableDisableMenuAfterExcelView()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault

            Globals.ThisAddIn.Application.DisplayFormulaBar = True

            Me.Close()
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
        Catch ex As Exception

            ' Screen updating is restored before anything else, so Excel does not stay frozen
            ' after an error.
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Me.Close()

            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault

            EndProgressBar()

            MessageBox.Show("No records to Append", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Alerts are off so Delete does not ask for confirmation. Only the sheet AppendFiles1
            ' added is removed: its name contains "Append", and it is not PriName, the user's own
            ' sheet, which is still the active one when the error comes before that sheet is added.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim actsheet As String = Nothing

            actsheet = Globals.ThisAddIn.Application.ActiveSheet.Name

            If actsheet.Contains("Append") = True And actsheet <> PriName Then
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            End If

            ' Alerts are turned back on whether or not a sheet was deleted.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            Exit Sub

        End Try

        Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
        Exit Sub

    End Sub

    ''' <summary>
    ''' Rebuilds the list of sheets that can be appended. A sheet qualifies only when its OLE DB
    ''' column count equals the primary table's, and its sorted column names equal the sorted
    ''' PriLst. Any error on one sheet skips only that sheet.
    ''' </summary>
    Private Sub Fetch_Matching_Sheets_And_Load_in_CheckBox()

        Dim schemaRow As Integer
        ' PriLst is cleared for every sheet further down, so this copy keeps the primary names to
        ' refill it from.
        Dim PriCols As New ArrayList(PriLst)

        AppendTBlList.Clear()

        Try

            For j As Integer = 0 To cboAppendSecondaryFile.Items.Count - 1

                SecFileFldOrder.Clear()
                Try
                    Dim SheetName As String = Nothing
                    SheetName = cboAppendSecondaryFile.Items(j).ToString

                    ' Any sheet whose name contains "Sheet" is never offered.
                    If SheetName.Contains("Sheet") Then
                        Continue For
                    End If

                    ' Row 1 of the sheet is read directly to keep the header order in
                    ' SecFileFldOrder. Empty header cells are skipped.
                    Dim lastColumn As Object = Globals.ThisAddIn.Application.Worksheets(SheetName).UsedRange.Columns.Count

                    For i As Object = 1 To lastColumn
                        If Globals.ThisAddIn.Application.Worksheets(SheetName).Cells(1, i).value IsNot Nothing Then
                            SecFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets(SheetName).Cells(1, i).value)
                        End If
                    Next

                    lstSelFlds.Items.Clear()
                    PriLst.Clear()
                    Seclst.Clear()
                    Dim cn As New OleDbConnection
                    Dim schema, schema_Column, schema_fld_type As New DataTable
                    ' HDR=YES makes the provider treat each sheet's first row as column names. The
                    ' data source is the active workbook's file path.
                    cn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & Globals.ThisAddIn.Application.ActiveWorkbook.FullName & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    cn.Open()
                    schema = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})
                    setabname = cboAppendSecondaryFile.Items(j).ToString

                    ' Quotes the name the way the OLE DB column lookup needs it. "Sales 2" becomes
                    ' "'Sales 2$'" and "Stock" becomes "Stock$". A name starting with 0 is not
                    ' caught by the digit test.
                    If setabname.Contains(" ") Then
                        setabname = "'" & setabname & "$'"
                    ElseIf setabname.StartsWith("1") Or setabname.StartsWith("2") Or setabname.StartsWith("3") Or setabname.StartsWith("4") Or setabname.StartsWith("5") Or setabname.StartsWith("6") Or setabname.StartsWith("7") Or setabname.StartsWith("8") Or setabname.StartsWith("9") Then
                        setabname = "'" & setabname & "$'"
                    ElseIf setabname.StartsWith("@") Or setabname.StartsWith("!") Or setabname.StartsWith("#") Or setabname.StartsWith("$") Or setabname.StartsWith("%") Or setabname.StartsWith("^") Or setabname.StartsWith("&") Or setabname.StartsWith("*") Or setabname.StartsWith("`") Then
                        setabname = "'" & setabname & "$'"
                    ElseIf setabname.Contains("-") Or setabname.Contains(".") Or setabname.Contains(",") Or setabname.Contains("@") Or setabname.Contains("!") Or setabname.Contains("#") Or setabname.Contains("$") Or setabname.Contains("%") Or setabname.Contains("^") Or setabname.Contains("&") Or setabname.Contains("*") Or setabname.Contains("`") Then
                        setabname = "'" & setabname & "$'"
                    Else
                        setabname = setabname & "$"
                    End If

                    Dim Dt_column_SC As DataTable
                    Dim Dt_column_PC As DataTable

                    ' The secondary sheet's columns are looked up by setabname and the primary's
                    ' by tabname. tabname is not set in this method.
                    Dt_column_SC = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, setabname, Nothing})
                    Dim Dt_column_Count_SC As Integer = Dt_column_SC.Rows.Count
                    Dt_column_PC = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})
                    Dim Dt_column_Count_PC As Integer = Dt_column_PC.Rows.Count

                    Dim DT_Type As Object

                    ' When the counts differ, Exit Try at the Else skips the sheet, so it is never
                    ' listed.
                    If Dt_column_Count_PC = Dt_column_Count_SC Then

                        For i As Integer = 0 To PriCols.Count - 1
                            PriLst.Add(PriCols(i))
                        Next

                        ' Each listed DATA_TYPE code adds the column name to Seclst, and only code
                        ' 6 also adds it to AppField. A column with an unlisted code is left out,
                        ' which makes Seclst shorter than PriLst.
                        For K As Integer = 0 To Dt_column_SC.Rows.Count - 1
                            If schema.Rows(schemaRow).Item("TABLE_TYPE").ToString() = "TABLE" Then
                                DT_Type = Dt_column_SC.Rows(K)("DATA_TYPE")
                                If DT_Type = 130 OrElse DT_Type = 201 OrElse DT_Type = 129 OrElse DT_Type = 202 Then
                                    Seclst.Add(Dt_column_SC.Rows(K)("COLUMN_NAME").ToString())
                                ElseIf DT_Type = 3 OrElse DT_Type = 4 OrElse DT_Type = 2 OrElse DT_Type = 14 OrElse DT_Type = 5 OrElse DT_Type = 131 OrElse DT_Type = 16 OrElse DT_Type = 21 OrElse DT_Type = 19 OrElse DT_Type = 18 OrElse DT_Type = 17 OrElse DT_Type = 20 Then
                                    Seclst.Add(Dt_column_SC.Rows(K)("COLUMN_NAME").ToString())
                                ElseIf DT_Type = 7 OrElse DT_Type = 133 OrElse DT_Type = 135 OrElse DT_Type = 131 Then
                                    Seclst.Add(Dt_column_SC.Rows(K)("COLUMN_NAME").ToString())
                                ElseIf DT_Type = 6 Then
                                    Seclst.Add(Dt_column_SC.Rows(K)("COLUMN_NAME").ToString())
                                    AppField.Add(Dt_column_SC.Rows(K)("COLUMN_NAME").ToString())
                                End If
                            End If
                        Next

                        ' Sorting makes column order irrelevant. Primary {Party, Date, Amount} and
                        ' secondary header {Amount, Party, Date} both become Amount, Date, Party,
                        ' and the sheet matches.
                        PriLst.Sort()
                        Seclst.Sort()

                        For num_rows As Integer = 0 To PriLst.Count - 1

                            ' Names are compared position by position. If Seclst is shorter,
                            ' indexing past its end throws, and the inner Catch skips the sheet.
                            If PriLst(num_rows) = Seclst(num_rows) Then
                                If PriLst(num_rows) = PriLst(PriLst.Count - 1) And PriLst(PriLst.Count - 1) = Seclst(Seclst.Count - 1) Then
                                    lstSelFlds.Items.Clear()
                                    For o As Integer = 0 To Seclst.Count - 1
                                        lstSelFlds.Items.Add(Seclst(o))
                                    Next
                                End If
                            Else
                                Exit Try
                            End If
                        Next

                        ' lstSelFlds is filled only once the last position matched. An empty
                        ' PriLst also passes, since both counts are 0. After listing, lstSelFlds
                        ' is reloaded in the sheet's own header order from SecFileFldOrder.
                        If lstSelFlds.Items.Count = PriLst.Count Then
                            ChkLB_AppendFiles.Items.Add(SheetName)
                            lstSelFlds.Items.Clear()
                            For i As Integer = 0 To SecFileFldOrder.Count - 1
                                lstSelFlds.Items.Add(SecFileFldOrder.Item(i).ToString)
                            Next
                        End If

                        ' Reached only when no name mismatched. The Contains test keeps each table
                        ' name in AppendTBlList at most once.
                        If AppendTBlList.Contains(setabname) Then
                        Else
                            AppendTBlList.Add(setabname)
                        End If
                    Else
                        Exit Try
                    End If
                    cn.Close()

                Catch exc As Exception

                End Try

            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Applies a fixed layout to the active sheet: column A text, B dates as m/d/yyyy, then
    ''' alternating text and Comma-style column pairs, ending with AD:AJ as text. Any error is
    ''' swallowed, leaving formatting applied up to that point.
    ''' </summary>
    Private Sub Excel_FormattingCode4Append()

        Try
            Globals.ThisAddIn.Application.Columns("A:A").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("B:B").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Globals.ThisAddIn.Application.Columns("C:E").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("F:G").Select
            ' The built-in "Comma" style sets a thousands-separator number format on these
            ' columns.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.Columns("H:K").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("L:M").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.Columns("N:O").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("P:Q").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.Columns("R:S").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("T:U").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.Columns("V:W").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("X:Y").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.Columns("Z:AA").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("AB:AC").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.Columns("AD:AJ").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            ' Selecting A1 leaves the selection at the top instead of on the last formatted
            ' columns.
            Globals.ThisAddIn.Application.Range("A1").Select
        Catch ex As Exception

        End Try
    End Sub


End Class
