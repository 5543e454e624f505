' Prepares Excel's active worksheet for the add-in's functions and loads shared metadata about it
' through the ACE OLE DB provider. It first trims columns and rows beyond the last used cell and,
' depending on GFName, splits column A on tabs. It then records the active workbook and sheet in
' shared fields and reads the sheet's column schema, sorting column names into numeric, text, date
' and currency lists plus an all-fields list. Finally it counts rows, probes each column with its
' own query, and sets CheckVal to 1 whenever the sheet or any column cannot be used. GFName is
' read throughout and decides which steps and checks apply, so it must hold the current function's
' name before the call.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Partial Public Class GlobalVariable1


    ''' <summary>
    ''' Every exit returns 0, converted to the String "0", so the result carries no information;
    ''' outcomes are reported through CheckVal, AppendFileStatus, gCFTotalRows and the field lists
    ''' instead.
    ''' </summary>
    Public Shared Function LoadGlobalVariables() As String

        Try
            Dim RangeFirst As Excel.Range = Nothing
            Dim RangeRandom As Excel.Range = Nothing
            Dim RangeLast As Excel.Range = Nothing
            Dim RangeFirstC As Excel.Range = Nothing


            ' Searching backwards for "*" from A1 wraps around to the bottom-right of the sheet,
            ' so a by-columns search lands on the rightmost non-empty cell and a by-rows search
            ' lands on the lowest one; each search is tried both in formulas and in values.
            Try
                RangeFirst = Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="*", After:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByColumns, SearchDirection:=Excel.XlSearchDirection.xlPrevious)
            Catch ex As Exception
            End Try

            Try
                RangeRandom = Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="*", After:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByColumns, SearchDirection:=Excel.XlSearchDirection.xlPrevious)
            Catch ex As Exception
            End Try

            Try
                RangeLast = Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="*", After:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlPrevious)
            Catch ex As Exception
            End Try

            Try
                RangeFirstC = Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="*", After:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlPrevious)
            Catch ex As Exception
            End Try

            Dim lCountX As Long
            Dim lCountY As Long

            ' A search that finds nothing leaves its range as Nothing, so the count falls back to
            ' 0; the larger of the formula and value results wins, e.g. column 4 from formulas and
            ' column 6 from values gives lCountX = 6.
            If RangeFirst Is Nothing Then
                lCountX = 0
            Else
                lCountX = RangeFirst.Column
            End If

            If Not RangeRandom Is Nothing Then
                lCountX = Globals.ThisAddIn.Application.WorksheetFunction.Max(lCountX, RangeRandom.Column)
            End If


            If RangeLast Is Nothing Then
                lCountY = 0
            Else
                lCountY = RangeLast.Row
            End If

            If Not RangeFirstC Is Nothing Then
                lCountY = Globals.ThisAddIn.Application.WorksheetFunction.Max(lCountY, RangeFirstC.Row)
            End If


            ' Deletes every column from lCountX + 1 to the sheet's last column, e.g. data ending
            ' in column D (4) removes E onward; on an empty sheet lCountX is 0, so deletion starts
            ' at column 1.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lCountX + 1), Globals.ThisAddIn.Application.ActiveSheet.Cells(Globals.ThisAddIn.Application.ActiveSheet.Rows.Count, Globals.ThisAddIn.Application.ActiveSheet.Columns.Count)).EntireColumn.Delete()
            ' Same trimming for rows: data ending on row 120 builds "A121:A" plus the sheet's row
            ' count and deletes those entire rows.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lCountY + 1 & ":A" & Globals.ThisAddIn.Application.ActiveSheet.Rows.Count).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

            ' Alerts stay off for the rest of the call; only the copy-file branch below turns them
            ' back on.
            Globals.ThisAddIn.Application.DisplayAlerts = False

        Catch ex As Exception

        End Try

        Try
            ' The listed functions keep column A untouched; every other GFName runs TextToColumns
            ' on the selection at A1, splitting column A on tab characters only, with double
            ' quotes as the text qualifier.
            If GFName = "Selected Filter" _
                Or GFName = "Collate" _
                Or GFName = "Fill Selected Cells" _
                Or GFName = "NumberToWords" _
                Or GFName = "Formula2TextAndText2Formula" _
                Or GFName = "ChangeSign" _
                Or GFName = "MergeUnmergeCells" _
                Or GFName = "Freeze/Unfreeze" _
                Or GFName = "Exact Formula" _
                Or GFName = "Add Text" _
                Or GFName = "Send Multiple Mails Through Excel" _
                Or GFName = "Send Multiple Mails Through Word" _
                Or GFName = "Send E-Mails" _
                Or GFName = "RangeToPDF" _
                Or GFName = "Remove Non Alphabetic Characters" _
                Or GFName = "Remove Non Numeric Characters" _
                Or GFName = "Remove Non-Alpha Numeric Characters" _
                Or GFName = "Remove Multiple Spaces" _
                Or GFName = "Remove All Spaces" _
                Or GFName = "Remove Leading Spaces" _
                Or GFName = "Remove Trailing Spaces" _
                Or GFName = "Remove Leading & Trailing Spaces" _
                Or GFName = "Move Minus Sign To Front" _
                Or GFName = "Reverse Polarity" _
                Or GFName = "Fill With Leading Zeros" _
                Or GFName = "Remove Leading 'X' Characters" _
                Or GFName = "Remove Ending 'X' Characters" _
                Or GFName = "Remove All From 'X' Characters" _
                Or GFName = "Remove Specified Characters" _
                Or GFName = "ListToFind" _
                Or GFName = "ListToDelete" _
                Or GFName = "ReadAloud" _
                Or GFName = "Tag-BySelectedRows" _
                Or GFName = "Tag-BySimilarFormat" _
                Or GFName = "SetPrintArea" Then
            Else
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.TextToColumns(Destination:=Globals.ThisAddIn.Application.Range("A1"), DataType:=Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited, TextQualifier:=Microsoft.Office.Interop.Excel.XlTextQualifier.xlTextQualifierDoubleQuote, ConsecutiveDelimiter:=False, Tab:=True, Semicolon:=False, Comma:=False, Space:=False, Other:=False)
                Globals.ThisAddIn.Application.Range("A1").Select()
            End If
        Catch ex As Exception
        End Try

        UndoFileLocation = Nothing
        Display_Condition = "Default"


        ' All three branches add a blank workbook and close it again with screen updating off;
        ' screen updating stays off on success and is switched back on only when the first or
        ' third branch throws.
        Try
            If GFName = "TrialBalance_OpTr" Then
                Try
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.Workbooks.Add()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Close()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                End Try

            ElseIf GFName = "SalesRegCol_Details" _
                Or GFName = "SalesRegCol_Summary" _
                Or GFName = "Sales_Columnar" Then

                Try
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.Workbooks.Add()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Close()

                Catch ex As Exception

                End Try

            Else
                Try
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.Workbooks.Add()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Close()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                End Try
            End If

        Catch ex As Exception

        End Try

        ' CheckVal is reset to 0 here, and each failure path below sets it to 1.
        CheckVal = 0
        Dim DB_con As New OleDbConnection

        Dim Table As New DataTable

        Dim Table1 As New DataTable

        objExcel = Globals.ThisAddIn.Application
        Dim whchTab As String = ""

        ' These shared fields capture the workbook path, workbook name, sheet name and sheet index
        ' before any OLE DB work; s is also the data source of both connections.
        s = objExcel.ActiveWorkbook.FullName
        WBName = objExcel.ActiveWorkbook.Name
        objWorkBook = objExcel.ActiveWorkbook
        AVSheet = objExcel.ActiveSheet.Name
        AVSIndex = objExcel.ActiveSheet.index


        If GFName = "SplitSheetByGroup" Then
        End If

        ' The field lists are cleared on each call, so they only ever describe the sheet that is
        ' active now.
        gCFNum.Clear()
        gCFDate.Clear()
        gCFMoney.Clear()
        gCFStr.Clear()
        gCFAllFields.Clear()
        AvailableSheets.Clear()
        Current_TabName = AVSheet

        Try

            Dim Sheet_Num As Integer
            Dim Nme As String
            Dim SheetTable As New DataTable
            ' HDR=YES makes the provider treat row 1 as column names, which is what the column
            ' schema and the column-name queries below rely on.
            DB_con = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            DB_con.Open()

            Table = DB_con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})

            Dim cn As Integer
            Dim cnn As Integer

            Dim Column_Name As String

            Dim Fcnt As Integer

            Dim dc As DataColumn

            Dim cols As String()

            Dim cname As String

            Dim DumyComboForm1 As DumyComboForm = New DumyComboForm
            Dim rcount As Integer = Table.Rows.Count - 1
            Dim k As Integer
            For n As Integer = 0 To rcount
                Dim sheetname As String = Table.Rows(n)("TABLE_NAME").ToString()
                ' Named print areas appear as extra tables in the schema, so they are left out of
                ' both the combo box and AvailableSheets.
                If sheetname.Contains("$Print_Area") Then Continue For
                DumyComboForm1.ComboBox1.Items.Add(sheetname)
                AvailableSheets.Add(sheetname)


            Next


            Try
                ' If the sheet name holds any listed punctuation, the user either strips it (the
                ' sheet is renamed and the workbook saved) or cancels; both answers end the call
                ' early, and the function has to be run again.
                If AVSheet.Contains("'") Or AVSheet.Contains("-") Or AVSheet.Contains(".") Or AVSheet.Contains(",") _
                  Or AVSheet.Contains("@") Or AVSheet.Contains("!") Or AVSheet.Contains("#") Or AVSheet.Contains("$") Or AVSheet.Contains("%") Or AVSheet.Contains("^") Or AVSheet.Contains("&") Or AVSheet.Contains("*") Or AVSheet.Contains("`") _
                  Or AVSheet.Contains("@") Or AVSheet.Contains("!") Or AVSheet.Contains("#") Or AVSheet.Contains("$") Or AVSheet.Contains("%") Or AVSheet.Contains("^") Or AVSheet.Contains("&") Or AVSheet.Contains("*") Or AVSheet.Contains("`") Then


                    Dim ans As Object
                    EndProgressBar()


                    ans = MessageBox.Show("Selected worksheet is having special characters. Do you want to remove special characters?" & vbNewLine & "Click Yes to remove" & vbNewLine & "Click No to exit", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If ans = DialogResult.Yes Then

                        WINCER_PF.processThread.Show("Harmonising worksheet name...Please Wait")

                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False

                            Dim s1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Name.ToString()

                            ' Keeps only ASCII letters, digits and underscores, e.g.
                            ' "Sales-2024.v1" becomes "Sales2024v1"; spaces are removed too.
                            Dim new_s As String = Regex.Replace(s1, "[^A-Za-z0-9_]", "")

                            Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Name = new_s
                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        Catch ex As Exception
                            EndProgressBar()
                            MessageBox.Show("Special characters could not be removed from the selected worksheet name. Please rename the worksheet and re-perform the function.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            AppendFileStatus = "False"
                            Return (0)
                        End Try


                        EndProgressBar()
                        MessageBox.Show("Special character removed from selected worksheet. Please re-perform the function.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' AppendFileStatus is "True" only after a successful rename and "False"
                        ' after a failed rename or a No answer.
                        AppendFileStatus = "True"
                        Return (0)
                    ElseIf ans = DialogResult.No Then
                        AppendFileStatus = "False"
                        Return (0)
                    End If

                End If


            Catch ex As Exception

            End Try




            ' Builds the OLE DB table name: names with a space, a leading digit or listed
            ' punctuation are wrapped in quotes, e.g. "Sheet 1" gives "'Sheet 1$'", while "Data"
            ' gives "Data$".
            If AVSheet.Contains(" ") Then
                tabname = "'" & AVSheet & "$'"
            ElseIf AVSheet.StartsWith("0") Or AVSheet.StartsWith("1") Or AVSheet.StartsWith("2") Or AVSheet.StartsWith("3") Or AVSheet.StartsWith("4") Or AVSheet.StartsWith("5") Or AVSheet.StartsWith("6") Or AVSheet.StartsWith("7") Or AVSheet.StartsWith("8") Or AVSheet.StartsWith("9") Then
                tabname = "'" & AVSheet & "$'"
            ElseIf AVSheet.StartsWith("@") Or AVSheet.StartsWith("!") Or AVSheet.StartsWith("#") Or AVSheet.StartsWith("$") Or AVSheet.StartsWith("%") Or AVSheet.StartsWith("^") Or AVSheet.StartsWith("&") Or AVSheet.StartsWith("*") Or AVSheet.StartsWith("`") Then
                tabname = "'" & AVSheet & "$'"
            ElseIf AVSheet.Contains("-") Or AVSheet.Contains(".") Or AVSheet.Contains(",") _
                Or AVSheet.Contains("@") Or AVSheet.Contains("!") Or AVSheet.Contains("#") Or AVSheet.Contains("$") Or AVSheet.Contains("%") Or AVSheet.Contains("^") Or AVSheet.Contains("&") Or AVSheet.Contains("*") Or AVSheet.Contains("`") Then
                tabname = "'" & AVSheet & "$'"

            Else
                tabname = AVSheet & "$"
            End If


            ' Restricting the column schema by tabname returns only the active sheet's columns.
            Table1 = DB_con.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New [Object]() {Nothing, Nothing, tabname})

            ' Fcnt ends as the index of the last schema row whose name equals tabname; if none
            ' matches it stays 0.
            For n As Integer = 0 To Table.Rows.Count - 1
                If Table.Rows(n)("TABLE_NAME").ToString() = tabname Then Fcnt = n
            Next

            ' The DATA_TYPE values are OLE DB type codes; codes not listed (for example 11,
            ' boolean) put the column in no list at all, not even gCFAllFields.
            For n As Integer = 0 To Table1.Rows.Count - 1
                If Table.Rows(Fcnt)("TABLE_TYPE").ToString() = "TABLE" Then
                    Select Case Table1.Rows(n)("DATA_TYPE")
                        ' 131 is listed in both this Case and the date Case, and Select Case takes
                        ' the first match, so type 131 columns always go into gCFNum.
                        Case 3, 4, 2, 14, 5, 131, 16, 21, 19, 18, 17, 20
                            gCFNum.Add(Table1.Rows(n)("COLUMN_NAME").ToString())
                            gCFAllFields.Add(Table1.Rows(n)("COLUMN_NAME").ToString())
                        Case 130, 201, 129, 202
                            gCFStr.Add(Table1.Rows(n)("COLUMN_NAME").ToString())
                            gCFAllFields.Add(Table1.Rows(n)("COLUMN_NAME").ToString())
                        Case 7, 133, 135, 131
                            gCFDate.Add(Table1.Rows(n)("COLUMN_NAME").ToString())
                            gCFAllFields.Add(Table1.Rows(n)("COLUMN_NAME").ToString())
                        Case 6
                            gCFMoney.Add(Table1.Rows(n)("COLUMN_NAME").ToString())
                            gCFAllFields.Add(Table1.Rows(n)("COLUMN_NAME").ToString())
                    End Select
                End If

            Next

            DB_con.Close()
            gCFOrderFields.Clear()
            Dim Fname As String
            ' gCFOrderFields keeps the header texts in sheet order, scanning row 1 across as many
            ' columns as UsedRange has and skipping empty header cells.
            For n As Object = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                If Not Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).value Is Nothing Then

                    Fname = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).value
                    ' Periods are turned into "#" so these names line up with column names as
                    ' returned through OLE DB, where a period in a header shows up as "#".
                    Fname = Fname.Replace(".", "#")
                    gCFOrderFields.Add(Fname)
                End If
            Next

            ' More than 225 headers sets CheckVal but only leaves the Try; the row count and
            ' column probes below still run.
            If gCFOrderFields.Count > 225 Then
                CheckVal = 1
                MessageBox.Show("No of fields is exceeds more than 225.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try

            End If

        Catch ex As Exception
            ' Any failure while reading the schema is treated as a read-only workbook, and the
            ' user is offered a writable copy; both answers skip to F2, bypassing the row count
            ' and the column probes.
            DB_con.Close()

            If (MessageBox.Show("Read Only Excel File ! You can not perform any eCAAT Functionality in this file. " + Environment.NewLine + " If you want to perform any eCAAT Functions on this file, " + Environment.NewLine + " Please create a Copy of the File. " + Environment.NewLine + " Click OK to Create a Copy of this file. ", "eCAAT", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.OK) Then


                ' If the last "." comes before the last path separator it belongs to a folder
                ' name, so the whole path is kept, e.g. "C:\a.b\book" gives
                ' "C:\a.b\book_Copy.XLSX" and "C:\d\book.xlsm" gives "C:\d\book_Copy.XLSX".
                Dim ExtPos As Integer = s.LastIndexOf(".")
                If ExtPos <= s.LastIndexOfAny(New Char() {"\"c, "/"c}) Then ExtPos = s.Length

                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Dim CopyPath As String = s.Substring(0, ExtPos) + "_Copy.XLSX"
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveCopyAs(CopyPath)
                ' The original is saved first when that is allowed, and the copy is then opened,
                ' becoming the workbook the user continues in.
                If Not Globals.ThisAddIn.Application.ActiveWorkbook.ReadOnly Then Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.Workbooks.Open(CopyPath)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                GoTo F2
            Else

                GoTo F2

            End If
        End Try

        Dim c As String

        DB_con = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
        DB_con.Open()
        ' The count query uses the same tabname, so it reads the sheet the schema was taken from.
        c = "select count(*) from [" & tabname & "]"
        Dim com As New OleDbCommand(c, DB_con)
        com.CommandType = CommandType.Text
        Try
            Dim dr50 As OleDbDataReader
            dr50 = com.ExecuteReader()
            ' The reader returns a single row, so gCFTotalRows receives the count as a string.
            While (dr50.Read())
                gCFTotalRows = dr50(0).ToString
            End While
        Catch ex As Exception
            ' A "table not found" message means the sheet cannot be queried, for example when it
            ' is blank or unsaved: CheckVal is set and the call ends, showing the message only
            ' when Schedule_STatus is False; any other error just leaves gCFTotalRows at 0.
            If ex.Message.Contains("Make sure the object exists and that you spell its name and the path name correctly") Then
                CheckVal = 1
                DB_con.Close()
                If Schedule_STatus = True Then
                    GoTo F1
                End If
                EndProgressBar()
                MessageBox.Show("This function cannot be performed on a blank/unsaved worksheet. Please open a worksheet with relevant data to perform this function.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
F1:             Return (0)
            Else
                gCFTotalRows = 0
            End If

        End Try

        Dim arrceft As New ArrayList

        Dim y1 As Integer
        ' Each field is queried on its own so that one bad column name is found without hiding the
        ' rest; every failing name is collected in brackets and sets CheckVal.
        For y1 = 0 To gCFAllFields.Count - 1
            Try
                Dim SC As String = "Select [" & gCFAllFields(y1).ToString & "] from [" & tabname & "]"

                Dim Com12 As New OleDbCommand(SC, DB_con)
                Com12.CommandType = CommandType.Text
                Dim dre12 As OleDbDataReader
                dre12 = Com12.ExecuteReader()


            Catch ex As Exception
                arrceft.Add("[" & gCFAllFields(y1).ToString & "]")
                CheckVal = 1
            End Try

        Next
        DB_con.Close()

        ' When any column failed, the error form is filled with one failing name per row in the
        ' first cell and shown modally before the call goes on.
        If arrceft.Count >= 1 Then
            Dim Errflds As New Frm_ErrorFields
            Dim ycnt As Integer
            For ycnt = 0 To arrceft.Count - 1
                Errflds.DGV_Errorfld.Rows(ycnt).Cells(0).Value = arrceft(ycnt).ToString()
            Next
            Errflds.ShowDialog()


        End If


' The three listed functions skip the field checks; for every other function an empty field list
' sets CheckVal without a message.
F2:     If GFName = "Import Folder Levels" _
            Or GFName = "Send Multiple Mails" _
            Or GFName = "DeleteSheets" Then
        Else
            If gCFAllFields.Count = 0 Then
                CheckVal = 1
            Else
                ' A single column named "f1" (any case) is the ACE provider's default name for an
                ' unnamed column, so the sheet is taken to have no real headers.
                If gCFAllFields.Count = 1 And LCase(gCFAllFields(0).ToString) = "f1" Then
                    CheckVal = 1
                    MessageBox.Show("No Fields Available.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If
            End If
        End If

' Reached directly when a function skips the field checks or when the checks pass or fail; like
' every other exit it returns 0.
F3:     Return (0)

    End Function


End Class
