' Prepares and runs the append of matching worksheets onto the active sheet in the Excel add-in.
' LoadAppendFiles first calls ActiveSheet, which reads the active sheet's header row into
' PriFileFldOrder, sorts its columns by OLE DB data type into the shared gCF lists, and refills
' the sheet pickers and the append check list. LoadAppendFiles then checks every listed sheet,
' builds the shared field strings gReSecFld and gReFirstFld from the header order, and hands off
' to AppendFiles1. The steps pass state to each other only through module-level and global
' collections, so ActiveSheet must run before the field strings are built.
Imports T_CAAT.GlobalVariable1
Imports Newtonsoft.Json.Linq
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub LoadAppendFiles()
        Try

            ' Errors here are swallowed, and ActiveSheet also catches its own, so a failure just
            ' leaves the lists it cleared empty or partly filled.
            ActiveSheet()
        Catch ex As Exception
        End Try
        'ACTIVATE ALL CHECKED BOX
        ' Set each CheckBox to checked in lstbox
        For i = 0 To ChkLB_AppendFiles.Items.Count - 1
            ' Every sheet that ActiveSheet listed is selected, so the count below is zero only
            ' when the check list is empty.
            ChkLB_AppendFiles.SetItemChecked(i, True)
        Next

        EmptyGlobalVariables()

        ' These are cleared before the Try, and the field strings are rebuilt from empty at the
        ' start of the Try.
        gReActualcond = Nothing
        gReFirstFld = Nothing
        gReSecFld = Nothing

        Dim srcSheetName As String = Nothing
        Try
            ' Remembered so the error handler can tell a newly active sheet from the starting one;
            ' if this read fails it stays Nothing and no sheet is deleted.
            srcSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            gReFirstFld = ""
            gReSecFld = ""
            AppendSecTblList = New ArrayList

            Dim cnt As Integer = 0
            For aLoop As Integer = 0 To ChkLB_AppendFiles.Items.Count - 1
                ' The $ suffix gives each name the same form that tabname gets for an unquoted
                ' sheet in ActiveSheet.
                Dim bLoop As String = ChkLB_AppendFiles.Items.Item(aLoop).ToString & "$"
                If ChkLB_AppendFiles.GetItemChecked(aLoop) Then
                    cnt += 1
                    AppendSecTblList.Add(bLoop)
                End If
            Next
            If cnt = 0 Then
                MessageBox.Show("No records to Append", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
                Me.DialogResult = DialogResult.None
                Exit Sub
            End If
            Dim i As Integer
            ' Example: headers sc_no and Amt give gReSecFld "[sc_no],[Amt]," and gReFirstFld
            ' "a.[sc_no],a.[Amt],".
            For i = 0 To PriFileFldOrder.Count - 1
                gReSecFld = gReSecFld & "[" & PriFileFldOrder.Item(i) & "],"
                gReFirstFld = gReFirstFld & "a.[" & PriFileFldOrder.Item(i) & "],"
            Next

            ' Drops the trailing comma; with no header fields the length is zero, Substring
            ' throws, and the handler shows No records to Append because PriFileFldOrder.Count is
            ' 0.
            gReSecFld = gReSecFld.Substring(0, gReSecFld.Length - 1)
            gReFirstFld = gReFirstFld.Substring(0, gReFirstFld.Length - 1)
            ' Continuing the example, gReSecFld becomes "[Amt]" while gReFirstFld keeps sc_no;
            ' only an occurrence followed by a comma is removed, so sc_no in last position stays.
            gReSecFld = gReSecFld.Replace("[sc_no],", Nothing)
            ' Screen updating is off during the append and is turned back on in both the success
            ' and error paths.
            Globals.ThisAddIn.Application.ScreenUpdating = False

            AppendFiles1()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            EnableDisableMenuAfterExcelView()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
            Globals.ThisAddIn.Application.DisplayFormulaBar = True
            Me.Close()

            Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
            Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
            EndProgressBar()
            MessageBox.Show(If(PriFileFldOrder.Count = 0, "No records to Append", ex.Message), "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim sheetname As String = Nothing
            sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' With alerts off Excel deletes without asking; only an active sheet whose name
            ' contains Append and differs from the starting sheet is removed.
            If (sheetname.Contains("Append")) AndAlso srcSheetName IsNot Nothing AndAlso sheetname <> srcSheetName Then
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            End If

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
            Exit Sub
        End Try

        Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
    End Sub


    Private Sub ActiveSheet()
        Try


            ' Everything rebuilt below is cleared first so that repeated opens of the form do not
            ' pile up entries.
            PriFileFldOrder.Clear()

            EmptyGlobalVariables()

            gCFNum.Clear()
            gCFDate.Clear()
            gCFMoney.Clear()
            gCFStr.Clear()
            gCFAllFields.Clear()
            PriName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                ' Reads row 1 across the used columns and skips empty cells, so PriFileFldOrder
                ' keeps the header order; an error stops the scan with whatever was collected so
                ' far.
                For ijk As Object = 1 To Globals.ThisAddIn.Application.Worksheets.Item(PriName).UsedRange.Columns.Count Step 1
                    If Globals.ThisAddIn.Application.Worksheets.Item(PriName).Cells(1, ijk).value IsNot Nothing Then
                        PriFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets.Item(PriName).Cells(1, ijk).value)
                    End If
                Next ijk
            Catch ex As Exception
            End Try
            PriLst.Clear()
            Seclst.Clear()

            ' DIRECT IMPORT PORTION
            Dim excelConnection As New OleDbConnection

            Dim dtTables As New DataTable
            Dim dS_SCHEMA As New DataTable
            Dim dt_Schema As New DataTable

            ' HDR=YES makes the provider take row 1 as column names, so COLUMN_NAME in the schema
            ' matches the headers read above.
            excelConnection = New OleDbConnection(("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" + (Globals.ThisAddIn.Application.ActiveWorkbook.FullName + ";Extended Properties=""Excel 12.0;HDR=YES;""")))
            excelConnection.Open()

            tabname = PriName

            ' Names with spaces, a leading digit or symbol, or punctuation are wrapped in single
            ' quotes with the $ inside, for example My Sheet becomes 'My Sheet$', while a plain
            ' name becomes Sheet1$; the result must match TABLE_NAME exactly for the lookup below.
            If tabname.Contains(" ") Then
                tabname = "'" & tabname & "$'"
            ElseIf tabname.StartsWith("1") Or tabname.StartsWith("2") Or tabname.StartsWith("3") Or tabname.StartsWith("4") Or tabname.StartsWith("5") Or tabname.StartsWith("6") Or tabname.StartsWith("7") Or tabname.StartsWith("8") Or tabname.StartsWith("9") Then
                tabname = "'" & tabname & "$'"
            ElseIf tabname.StartsWith("@") Or tabname.StartsWith("!") Or tabname.StartsWith("#") Or tabname.StartsWith("$") Or tabname.StartsWith("%") Or tabname.StartsWith("^") Or tabname.StartsWith("&") Or tabname.StartsWith("*") Or tabname.StartsWith("`") Then
                tabname = "'" & tabname & "$'"
            ElseIf tabname.Contains("-") Or tabname.Contains(".") Or tabname.Contains(",") Or tabname.Contains("@") Or tabname.Contains("!") Or tabname.Contains("#") Or tabname.Contains("$") Or tabname.Contains("%") Or tabname.Contains("^") Or tabname.Contains("&") Or tabname.Contains("*") Or tabname.Contains("`") Then
                tabname = "'" & tabname & "$'"
            Else
                tabname = tabname & "$"
            End If

            dtTables = excelConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})
            ' The column schema is filtered to this one table, so each row describes a column of
            ' the active sheet.
            dS_SCHEMA = excelConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})

            Dim cnt As Integer = dS_SCHEMA.Rows.Count
            Dim i As Integer
            ' If no table name matches, i ends at dtTables.Rows.Count and the guard below skips
            ' every column.
            For i = 0 To dtTables.Rows.Count - 1
                If dtTables.Rows(i)("TABLE_NAME").ToString = tabname Then Exit For
            Next
            For rowCnt As Integer = 0 To dS_SCHEMA.Rows.Count - 1 Step 1
                If i < dtTables.Rows.Count AndAlso dtTables.Rows(i)("TABLE_TYPE").ToString = "TABLE" Then
                    ' Each column goes into PriLst, gCFAllFields and one type list chosen by the
                    ' first branch its DATA_TYPE code matches; columns with other codes stay out
                    ' of all the lists.
                    Dim Dt2 As Object = dS_SCHEMA.Rows(rowCnt)("DATA_TYPE")
                    If Dt2 = 130 Or Dt2 = 201 Or Dt2 = 129 Or Dt2 = 202 Then
                        PriLst.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                        gCFStr.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                    ElseIf Dt2 = 3 Or Dt2 = 4 Or Dt2 = 2 Or Dt2 = 14 Or Dt2 = 5 Or Dt2 = 131 Or Dt2 = 16 Or Dt2 = 21 Or Dt2 = 19 Or Dt2 = 18 Or Dt2 = 17 Or Dt2 = 20 Then
                        PriLst.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                        gCFNum.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                    ElseIf Dt2 = 7 Or Dt2 = 133 Or Dt2 = 135 Or Dt2 = 131 Then
                        PriLst.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                        gCFDate.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                    ElseIf Dt2 = 6 Then
                        PriLst.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                        gCFMoney.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(dS_SCHEMA.Rows(rowCnt)("COLUMN_NAME").ToString)
                    End If
                End If
            Next
            excelConnection.Close()
            cboAppendSecondaryFile.Items.Clear()
            Dim sSheetName As String = Nothing

            ' Every worksheet name, stripped of $ and quotes, is offered in both pickers; only the
            ' secondary list is cleared beforehand and has the active sheet removed.
            For sheetIndex As Integer = 1 To Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count Step 1
                sSheetName = Globals.ThisAddIn.Application.Worksheets.Item(sheetIndex).Name
                sSheetName = sSheetName.Replace("$", "")
                sSheetName = sSheetName.Replace("'", "")
                cboAppendSecondaryFile.Items.Add(sSheetName)
                cboAppendPrimaryFile.Items.Add(sSheetName)
            Next

            cboAppendSecondaryFile.Items.Remove(PriName)
            ChkLB_AppendFiles.Items.Clear()
            lstSelFlds.Items.Clear()
            ' Refills ChkLB_AppendFiles, which LoadAppendFiles then checks in full.
            Fetch_Matching_Sheets_And_Load_in_CheckBox()

            If ChkLB_AppendFiles.Items.Count = 0 Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
