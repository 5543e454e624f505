' Prepares a set of shared fields describing the active Excel worksheet so that a named function
' (chosen by GFName) can run on it. It reads the saved workbook file through an OLE DB connection,
' sorts the active sheet's columns into number, text, date and money lists, records the header row
' and the row count, and then tries each column with a query. Every failure path sets CheckVal to
' 1 and may show a message, while the return value stays 0, so callers read the outcome from
' CheckVal and the lists. DemoLic_ValidationMsg uses the row count this method stores, so it only
' makes sense after it has run.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class GlobalVariable1
    Public Shared Function LV_LoadGlobalVariables() As String

        'List Fields

        Try
            ' Functions named here skip the reshaping step; for any other name, A1 is split on
            ' tabs only, and the workbook is saved so that the file on disk, which the OLE DB
            ' reads below open by path, holds the current content.
            If GFName = "Selected Filter" Or GFName = "Collate" Or GFName = "Fill Selected Cells" Or GFName = "NumberToWords" Or GFName = "Formula2TextAndText2Formula" Or GFName = "ChangeSign" Or GFName = "MergeUnmergeCells" Or GFName = "Freeze/Unfreeze" Or GFName = "Exact Formula" Or GFName = "Add Text" Or GFName = "Send Multiple Mails Through Excel" Or GFName = "Send Multiple Mails Through Word" Or GFName = "Send E-Mails" Or GFName = "RangeToPDF" _
                Or GFName = "Remove Non Alphabetic Characters" Or GFName = "Remove Non Numeric Characters" Or GFName = "Remove Non-Alpha Numeric Characters" Or GFName = "Remove Multiple Spaces" Or GFName = "Remove All Spaces" Or GFName = "Remove Leading Spaces" Or GFName = "Remove Trailing Spaces" Or GFName = "Remove Leading & Trailing Spaces" Or GFName = "Move Minus Sign To Front" Or GFName = "Reverse Polarity" Or GFName = "Fill With Leading Zeros" Or GFName = "Remove Leading 'X' Characters" _
                Or GFName = "Remove Ending 'X' Characters" Or GFName = "Remove All From 'X' Characters" Or GFName = "Remove Specified Characters" Or GFName = "ListToFind" Or GFName = "ListToDelete" Or GFName = "ReadAloud" _
                Or GFName = "Tag-BySelectedRows" Or GFName = "Tag-BySimilarFormat" Then
            Else
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.TextToColumns(Destination:=Globals.ThisAddIn.Application.Range("A1"), DataType:=XlTextParsingType.xlDelimited,
                TextQualifier:=XlTextQualifier.xlTextQualifierDoubleQuote, ConsecutiveDelimiter:=False, Tab:=True, Semicolon:=False, Comma:=False, Space:=False, Other:=False)
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook().Save()
            End If

        Catch ex As Exception
        End Try

        UndoFileLocation = Nothing

        Display_Condition = "Default"

        Try
            If GFName = "TrialBalance_OpTr" Then
                Try
                    ' Both branches add a blank workbook and close the active one with screen
                    ' updating off, and any error is ignored; screen updating is not turned back
                    ' on anywhere in this method.
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.Workbooks.Add()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Close()

                Catch exc1 As Exception

                End Try
            Else
                Try
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.Workbooks.Add()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Close()

                Catch exc1 As Exception

                End Try
            End If
        Catch ex55 As Exception
        End Try

        ' CheckVal is the failure flag for this call: the field limit, an unreadable file, a
        ' missing sheet, unreadable columns and an empty field list each set it to 1.
        CheckVal = 0

        Dim cn As New OleDbConnection
        Dim DT As New DataTable
        Dim Sheet_Details As New DataTable

        objExcel = Globals.ThisAddIn.Application

        Dim data_retrival As String

        data_retrival = ""

        ' s is the full path that both OLE DB connections use as their data source, so the
        ' workbook must already exist on disk.
        s = objExcel.ActiveWorkbook.FullName : WBName = objExcel.ActiveWorkbook.Name : objWorkBook = objExcel.ActiveWorkbook
        AVSheet = objExcel.ActiveSheet.Name : AVSIndex = objExcel.ActiveSheet.index

        If GFName = "SplitSheetByGroup" Then
        End If

        ' The lists are shared, so they are emptied first to stop a second call from adding to the
        ' previous sheet's fields.
        gCFNum.Clear()
        gCFDate.Clear()
        gCFMoney.Clear()
        gCFStr.Clear()
        gCFAllFields.Clear()
        AvailableSheets.Clear()

        Current_TabName = AVSheet

        Try
            Dim Sheets As New System.Data.DataTable
            Dim dr As Integer
            ' HDR=YES makes the driver take row 1 as column names, so the row count below leaves
            ' out the header.
            cn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";" & "Extended Properties=""Excel 12.0;HDR=YES;""")
            cn.Open()

            DT = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})


            Dim Comb_form As New DumyComboForm
            For tr = 0 To DT.Rows.Count - 1
                Dim strTableName As String = DT.Rows(tr)("TABLE_NAME").ToString()

                ' Print_Area named ranges also appear as tables in the schema; they are skipped so
                ' that only real sheet and range names reach AvailableSheets.
                If strTableName.Contains("$Print_Area") Then
                    Continue For
                End If
                Comb_form.ComboBox1.Items.Add(strTableName)
                AvailableSheets.Add(strTableName)
            Next

            ' The name built here must equal the TABLE_NAME the schema reports, or no row will
            ' match and no columns will be read. For example, "My Sheet" gives 'My Sheet$',
            ' "9Data" gives '9Data$', "a.b" gives 'a.b$', and "Data" gives Data$.
            If AVSheet.Contains(" ") Then
                tabname = "'" & AVSheet + "$'"
            ElseIf AVSheet.StartsWith("0") Or AVSheet.StartsWith("1") Or AVSheet.StartsWith("2") Or AVSheet.StartsWith("3") Or AVSheet.StartsWith("4") Or AVSheet.StartsWith("5") Or AVSheet.StartsWith("6") Or AVSheet.StartsWith("7") Or AVSheet.StartsWith("8") Or AVSheet.StartsWith("9") Then
                tabname = "'" & AVSheet + "$'"
            ElseIf AVSheet.StartsWith("@") Or AVSheet.StartsWith("!") Or AVSheet.StartsWith("#") Or AVSheet.StartsWith("$") Or AVSheet.StartsWith("%") Or AVSheet.StartsWith("^") Or AVSheet.StartsWith("&") Or AVSheet.StartsWith("*") Or AVSheet.StartsWith("`") Then
                tabname = "'" & AVSheet + "$'"
            ElseIf AVSheet.Contains("-") Or AVSheet.Contains(".") Or AVSheet.Contains(",") Or AVSheet.Contains("@") Or AVSheet.Contains("!") Or AVSheet.Contains("#") Or AVSheet.Contains("$") Or AVSheet.Contains("%") Or AVSheet.Contains("^") Or AVSheet.Contains("&") Or AVSheet.Contains("*") Or AVSheet.Contains("`") Then
                tabname = "'" & AVSheet + "$'"
            Else
                tabname = AVSheet + "$"
            End If

            Sheet_Details = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname})

            ' If no table name matches, dr keeps its default 0, so the first schema row's type
            ' decides the check below.
            For tr = 0 To DT.Rows.Count - 1
                If DT.Rows(tr)("TABLE_NAME").ToString() = tabname Then dr = tr
            Next

            For Dc = 0 To Sheet_Details.Rows.Count - 1

                ' Columns are classified only when the active sheet's schema row has the type
                ' TABLE; otherwise all four lists stay empty.
                If DT.Rows(dr)("TABLE_TYPE").ToString = "TABLE" Then

                    Dim _Dat_ty = Sheet_Details.Rows(Dc)("DATA_TYPE")

                    ' Each column goes into the list of the first branch whose DATA_TYPE codes it
                    ' matches, so a code listed in two branches lands in the earlier one. A column
                    ' whose code matches no branch is left out of every list, including
                    ' gCFAllFields.
                    If _Dat_ty = 3 OrElse _Dat_ty = 4 OrElse _Dat_ty = 2 OrElse _Dat_ty = 14 OrElse _Dat_ty = 5 OrElse _Dat_ty = 131 OrElse _Dat_ty = 16 OrElse _Dat_ty = 21 OrElse _Dat_ty = 19 OrElse _Dat_ty = 18 OrElse _Dat_ty = 17 OrElse _Dat_ty = 20 Then
                        gCFNum.Add(Sheet_Details.Rows(Dc)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(Sheet_Details.Rows(Dc)("COLUMN_NAME").ToString)
                    ElseIf _Dat_ty = 130 OrElse _Dat_ty = 201 OrElse _Dat_ty = 129 OrElse _Dat_ty = 202 Then
                        gCFStr.Add(Sheet_Details.Rows(Dc)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(Sheet_Details.Rows(Dc)("COLUMN_NAME").ToString)
                    ElseIf _Dat_ty = 7 OrElse _Dat_ty = 133 OrElse _Dat_ty = 135 OrElse _Dat_ty = 131 Then
                        gCFDate.Add(Sheet_Details.Rows(Dc)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(Sheet_Details.Rows(Dc)("COLUMN_NAME").ToString)
                    ElseIf _Dat_ty = 6 Then
                        gCFMoney.Add(Sheet_Details.Rows(Dc)("COLUMN_NAME").ToString)
                        gCFAllFields.Add(Sheet_Details.Rows(Dc)("COLUMN_NAME").ToString)
                    Else
                    End If
                End If
            Next
            cn.Close()

            Dim i As Object
            gCFOrderFields.Clear()

            ' gCFOrderFields keeps the non-empty header cells from left to right, starting at
            ' column 1 and going up to the used range's column count.
            For i = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count Step 1

                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).value IsNot Nothing Then
                    ' A numeric header is turned into its text here, so it can be stored alongside
                    ' the others.
                    Dim get_val As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).value
                    ' The Excel OLE DB driver shows a dot in a column name as "#", so the same
                    ' swap keeps these names in line with the schema names in gCFAllFields.
                    get_val = get_val.Replace(".", "#")
                    gCFOrderFields.Add(get_val)
                End If

            Next

            ' Going over the limit sets the flag and warns, but the method still goes on.
            If gCFOrderFields.Count > 225 Then
                CheckVal = 1
                MessageBox.Show("No of fields is exceeds more than 225.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ' Any error in the schema block is handled as a read-only file. Lists filled before
            ' the error are kept, and both choices jump past the row count and the column checks.
            cn.Close()
            If MessageBox.Show("Read Only Excel File ! You can not perform any eCAAT Functionality in this file. " & vbNewLine & " If you want to perform any eCAAT Functions on this file, " & vbNewLine & " Please create a Copy of the File. " & vbNewLine & " Click OK to Create a Copy of this file. ", "eCAAT", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                ' The file name is cut at its first dot, in the same folder. For example, Book.xlsx
                ' gives Book_Copy.XLSX, and a.b.xlsx gives a_Copy.XLSX.
                Dim FileParts() As String = IO.Path.GetFileName(s).Split(".")
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim CopyPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(s), FileParts(0) + "_Copy.XLSX")
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveCopyAs(CopyPath)
                ' The original is saved only when it is writable, and the copy is opened
                ' afterwards, so it becomes the active workbook.
                If Not Globals.ThisAddIn.Application.ActiveWorkbook.ReadOnly Then Globals.ThisAddIn.Application.ActiveWorkbook().Save()
                Globals.ThisAddIn.Application.Workbooks.Open(CopyPath)
                GoTo CheckFields
            Else
                GoTo CheckFields
            End If
        End Try

        cn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";" & "Extended Properties=""Excel 12.0;HDR=YES;""")
        cn.Open()

        ' gCFTotalRows gets the data row count of the active sheet; the header row is not counted.
        Dim counT_Query = "select count(*) from [" & tabname & "]"
        Dim counT_Cmd As OleDbCommand = New OleDbCommand(counT_Query, cn)
        counT_Cmd.CommandType = CommandType.Text

        Try
            Dim totalRows As OleDbDataReader = counT_Cmd.ExecuteReader()
            While totalRows.Read()
                gCFTotalRows = totalRows(0).ToString()
            End While

        Catch ex As Exception
            ' This provider message means the table name was not found, as with an unsaved or
            ' blank sheet. When Schedule_STatus is set, the progress bar and message are skipped,
            ' but the flag is still set and the method returns.
            If ex.Message.Contains("Make sure the object exists and that you spell its name and the path name correctly") Then
                CheckVal = 1
                If Schedule_STatus Then
                Else
                    EndProgressBar()
                    MessageBox.Show("This function cannot be performed on a blank/unsaved worksheet. Please open a worksheet with relevant data to perform this function.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                cn.Close()
                LV_LoadGlobalVariables = 0
                Exit Function
            Else
                ' Any other error leaves the row count at 0 and lets the column checks go on.
                gCFTotalRows = 0
            End If
        End Try

        Dim arT_Fields As New ArrayList

        ' Each classified column is queried on its own; a column whose query fails is added in
        ' bracket form to the error list and sets the flag.
        For cfd = 0 To gCFAllFields.Count - 1
            Try
                Dim Query As String
                Query = "Select [" & gCFAllFields(cfd).ToString & "] from [" & tabname & "]"
                Dim Cmd As OleDbCommand = New OleDbCommand(Query, cn)
                Cmd.CommandType = CommandType.Text
                Dim dataReader As OleDbDataReader = Cmd.ExecuteReader()
            Catch ex As Exception
                arT_Fields.Add("[" & gCFAllFields(cfd).ToString & "]")
                CheckVal = 1
            End Try
        Next

        cn.Close()

        If arT_Fields.Count >= 1 Then
            Dim Frm_err_fld As New Frm_ErrorFields
            For erf = 0 To arT_Fields.Count - 1
                ' Rows are addressed by index, so the form's grid needs a row for each failed
                ' column.
                Frm_err_fld.DGV_Errorfld.Rows(erf).Cells(0).Value = arT_Fields(erf).ToString
            Next
            Frm_err_fld.ShowDialog()
        End If

CheckFields:
        ' These two functions skip the field checks altogether.
        If GFName = "Import Folder Levels" Or GFName = "Send Multiple Mails" Then
            GoTo DoNothing
        ElseIf gCFAllFields.Count = 0 Then
            CheckVal = 1
        ElseIf gCFAllFields.Count = 1 And LCase(gCFAllFields(0).ToString) = "f1" Then
            CheckVal = 1
            MessageBox.Show("No Fields Available.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

DoNothing:
        ' Every exit returns 0, so success or failure can only be read from CheckVal.
        LV_LoadGlobalVariables = 0

    End Function

    ''' <summary>
    ''' Warns when a demo licence meets a sheet of more than 5000 data rows. It depends on
    ''' gCFTotalRows being set by LV_LoadGlobalVariables, and it returns nothing to its caller.
    ''' </summary>
    Public Shared Sub DemoLic_ValidationMsg()

        If gREeCAATDemo = True And gCFTotalRows > 5000 Then

            MessageBox.Show("This function can not perform in Demo Version for more than 5000 records.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub

        End If

    End Sub

End Class
