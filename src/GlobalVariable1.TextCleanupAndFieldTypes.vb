' Reads the active Excel workbook through the ACE OLE DB provider and sorts the active sheet's
' columns into shared lists by data type. It also provides character-filter helpers for cleaning
' text, and builds group-by and drill-down WHERE text from those lists. LoadGlobalVariables123
' fills gCFNum, gCFStr, gCFDate, gCFMoney and gCFAllFields. The is…Field checks and
' AddGroupByClauseForDrillDown only give correct answers after that has run against the same
' sheet. Results pass through shared fields such as tabname, CheckVal, gReGroupBy and
' gDGVcurrentValueGroupBy rather than return values.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Linq
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports ExcelDataReader
Imports System.IO
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Management
Imports BornToBeRoot.Comparer
Imports Microsoft.Office.Tools.Excel.ControlExtenders
Imports System.Windows.Forms
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports System.Net.Mail
Imports System.Web.Script.Serialization
Imports System.Net.NetworkInformation
Imports Newtonsoft.Json
Imports PRISAREX_Tab
Imports PRISAREX_GRD
Imports PRISAREX_PF
Imports System.Drawing.Drawing2D

Partial Public Class GlobalVariable1

    ''' <summary>
    ''' Rebuilds every shared field-type list for the active sheet and sets CheckVal to 1 if any
    ''' column name cannot be queried, so callers should read CheckVal rather than the returned
    ''' value.
    ''' </summary>
    Public Shared Function LoadGlobalVariables123() As String
        gCFNum.Clear()
        gCFDate.Clear()
        gCFMoney.Clear()
        gCFStr.Clear()
        gCFAllFields.Clear()
        AvailableSheets.Clear()
        Dim table As Integer
        CheckVal = 0
        Dim Connection As New OleDbConnection
        Dim Dbtables As System.Data.DataTable = New System.Data.DataTable
        Dim Dbtables1 As System.Data.DataTable = New System.Data.DataTable
        ' The workbook's full path in s becomes the OLE DB data source, so the provider reads the
        ' file as stored at that path.
        objExcel = Globals.ThisAddIn.Application
        Dim path As String = ""
        s = objExcel.ActiveWorkbook.FullName
        WBName = objExcel.ActiveWorkbook.Name
        objWorkBook = objExcel.ActiveWorkbook
        AVSheet = objExcel.ActiveSheet.Name
        AVSIndex = objExcel.ActiveSheet.index

        Dim Selecttable As System.Data.DataTable = New System.Data.DataTable
        ' HDR=YES makes the provider take the first row of each sheet as column names, which is
        ' what the later Columns schema returns.
        Connection = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" + s + ";Extended Properties=""Excel 12.0;HDR=YES;""")

        Connection.Open()

        ' Every sheet and named range in the workbook comes back as one row; the loop below copies
        ' each TABLE_NAME into a new DumyComboForm's combo box and into AvailableSheets.
        Dbtables = Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})
        Dim p As Integer

        Dim ds3 As New DumyComboForm
        For p = 0 To Dbtables.Rows.Count - 1
            ds3.ComboBox1.Items.Add(Dbtables.Rows(p)("TABLE_NAME").ToString())
            AvailableSheets.Add(Dbtables.Rows(p)("TABLE_NAME").ToString())
        Next p

        ' The provider names a sheet with a trailing "$", quoted when it holds a space, e.g. sheet
        ' "My Data" becomes 'My Data$' and sheet "Sales" becomes Sales$.
        If AVSheet.Contains(" ") Then
            tabname = "'" + AVSheet + "$'"
        Else
            tabname = AVSheet + "$"
        End If
        Dim count As Integer

        ' The restriction array's third slot limits the column schema to the active sheet's table.
        Dbtables1 = Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})
        ' Finds the schema row of the active sheet; if no name matches, table keeps its default of
        ' 0 and the first schema row's TABLE_TYPE is used below.
        For p = 0 To Dbtables.Rows.Count - 1
            If Dbtables.Rows(p)("TABLE_NAME").ToString() = tabname Then table = p
        Next p
        For p = 0 To Dbtables1.Rows.Count - 1
            Dim f As Boolean
            Dim g As Boolean
            Dim h As Boolean
            Dim i As Boolean
            Dim DataType As Object
            If Dbtables.Rows(table)("TABLE_TYPE").ToString = "TABLE" Then
                DataType = Dbtables1.Rows(p).Item("DATA_TYPE")

                ' Tests the OLE DB DATA_TYPE code against fixed lists in the order numeric,
                ' string, date, money; 131 is in both the numeric and date lists, but the numeric
                ' test runs first, so such a column lands only in gCFNum. Codes in no list are
                ' left out of every list, including gCFAllFields.
                f = (DataType = 3 OrElse DataType = 4 OrElse DataType = 2 OrElse DataType = 14 OrElse DataType = 5 OrElse DataType = 131 OrElse DataType = 16 OrElse DataType = 21 OrElse DataType = 19 OrElse DataType = 18 OrElse DataType = 17 OrElse DataType = 20)
                If f = True Then
                    gCFNum.Add(Dbtables1.Rows(p)("COLUMN_NAME").ToString())
                    gCFAllFields.Add(Dbtables1.Rows(p)("COLUMN_NAME").ToString())
                Else
                    g = (DataType = 130 OrElse DataType = 201 OrElse DataType = 129 OrElse DataType = 202)
                    If g = True Then
                        gCFStr.Add(Dbtables1.Rows(p)("COLUMN_NAME").ToString())
                        gCFAllFields.Add(Dbtables1.Rows(p)("COLUMN_NAME").ToString())
                    Else
                        h = (DataType = 7 OrElse DataType = 133 OrElse DataType = 135 OrElse DataType = 131)
                        If h = True Then
                            gCFDate.Add(Dbtables1.Rows(p)("COLUMN_NAME").ToString())
                            gCFAllFields.Add(Dbtables1.Rows(p)("COLUMN_NAME").ToString())
                        Else
                            ' Only code 6 goes to gCFMoney, which isNumericField also counts as
                            ' numeric.
                            i = DataType = 6

                            If i = True Then
                                gCFMoney.Add(Dbtables1.Rows(p)("COLUMN_NAME").ToString())
                                gCFAllFields.Add(Dbtables1.Rows(p)("COLUMN_NAME").ToString())
                            End If
                        End If
                    End If
                End If
            End If
        Next p

        Connection.Close()

        ' Probes each classified column with its own SELECT so a name the provider rejects is
        ' reported by name. For example, a header holding "]" breaks the bracketed query, the
        ' catch shows a message and CheckVal becomes 1, while the remaining columns are still
        ' tested.
        For count = 0 To gCFAllFields.Count - 1
            Connection.Open()

            Try

                Dim Sqlquery As String = "Select [" & gCFAllFields(count).ToString() & "] from [" & tabname & "]"
                Dim Query As OleDbCommand = New OleDbCommand(Sqlquery, Connection)
                Query.CommandType = System.Data.CommandType.Text
                Dim DbDataReader As OleDbDataReader = Query.ExecuteReader()
            Catch ex As Exception
                MessageBox.Show(gCFAllFields(count).ToString() & " : The given Field Name is not valid, change the name to proceed", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                CheckVal = 1
            End Try
            Connection.Close()

        Next
        Return 0
    End Function
    ''' <summary>
    ''' Keeps only ASCII letters and digits, preserving their case: "AB-12 c" gives "AB12c". A time
    ''' of "12:00:00 AM" is removed first so a date's time part adds no digits. Empty input returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function REMOVEALPHANUMERIC(text As String) As String
        REMOVEALPHANUMERIC = Nothing
        Dim validNums As String
        Dim lenstr As Long
        Dim x As Integer

        ' With a Nothing argument Replace throws and is ignored; Len of Nothing is 0, so the loop
        ' is skipped and Nothing is returned.
        Try
            text = text.Replace("12:00:00 AM", "")
        Catch amc As Exception
        End Try


        validNums = "abcdefghijklmnopqrstuvwxyz1234567890"
        lenstr = Len(text)
        For x = 1 To lenstr

            ' LCase lets upper-case letters match the lower-case list while Mid appends the
            ' original character; InStr's position is nonzero, and so True, only for a listed
            ' character.
            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                REMOVEALPHANUMERIC = REMOVEALPHANUMERIC + Mid(text, x, 1)
            End If

        Next x
    End Function

    ''' <summary>
    ''' Same filter as REMOVEALPHANUMERIC but spaces are kept, e.g. "AB-12 c" gives "AB12 c"; having
    ''' no As clause, it returns Object.
    ''' </summary>
    Public Shared Function REMOVEALPHANUMERIC_Org(text As String)
        REMOVEALPHANUMERIC_Org = Nothing
        Dim validNums As String
        Dim lenstr As Long
        Dim x As Integer

        Try
            text = text.Replace("12:00:00 AM", "")
        Catch amc As Exception
        End Try


        validNums = "abcdefghijklmnopqrstuvwxyz1234567890 "
        lenstr = Len(text)
        For x = 1 To lenstr

            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                REMOVEALPHANUMERIC_Org = REMOVEALPHANUMERIC_Org + Mid(text, x, 1)
            End If

        Next x
    End Function

    ''' <summary>
    ''' Keeps only digits and spaces: "Rs 1,200" gives " 1200".
    ''' </summary>
    Public Shared Function REMOVENUMERIC(text As String) As String
        REMOVENUMERIC = Nothing

        Dim validNums As String
        Dim lenstr As Integer
        Dim x As Integer

        validNums = "1234567890 "
        lenstr = Len(text)
        For x = 1 To lenstr

            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                REMOVENUMERIC = REMOVENUMERIC + Mid(text, x, 1)
            End If

        Next x
    End Function

    ''' <summary>
    ''' Keeps letters, digits, underscore and space, e.g. "Net-Amt (%)" gives "NetAmt ".
    ''' </summary>
    Public Shared Function RemoveSpecialCharacters(text As String) As String
        RemoveSpecialCharacters = Nothing

        Dim validNums As String
        Dim lenstr As Integer
        Dim x As Integer

        validNums = "abcdefghijklmnopqrstuvwxyz1234567890_ "
        lenstr = Len(text)
        For x = 1 To lenstr

            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                RemoveSpecialCharacters = RemoveSpecialCharacters + Mid(text, x, 1)
            End If

        Next x
    End Function
    ''' <summary>
    ''' Keeps only digits, colons and spaces, e.g. "A1:B10" gives "1:10".
    ''' </summary>
    Public Shared Function Remove_CircularRef(text As String) As String
        Remove_CircularRef = Nothing

        Dim validNums As String
        Dim lenstr As Integer
        Dim x As Integer

        validNums = "1234567890: "
        lenstr = Len(text)
        For x = 1 To lenstr

            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                Remove_CircularRef = Remove_CircularRef + Mid(text, x, 1)
            End If

        Next x
    End Function
    ''' <summary>
    ''' Keeps only letters, commas, colons and spaces, e.g. "Col1, Col2:X" gives "Col, Col:X".
    ''' </summary>
    Public Shared Function Remove_CompareCol(text As String) As String
        Remove_CompareCol = Nothing

        Dim validNums As String
        Dim lenstr As Integer
        Dim x As Integer

        validNums = "abcdefghijklmnopqrstuvwxyz,: "
        lenstr = Len(text)
        For x = 1 To lenstr

            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                Remove_CompareCol = Remove_CompareCol + Mid(text, x, 1)
            End If

        Next x
    End Function
    ''' <summary>
    ''' Keeps digits, dot, minus and space so signed decimals survive: "-1,234.50 Rs" gives
    ''' "-1234.50 ".
    ''' </summary>
    Public Shared Function REMOVENUMERIC_Retain(text As String) As String
        REMOVENUMERIC_Retain = Nothing

        Dim validNums As String
        Dim lenstr As Integer
        Dim x As Integer

        validNums = "1234567890.- "
        lenstr = Len(text)
        For x = 1 To lenstr

            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                REMOVENUMERIC_Retain = REMOVENUMERIC_Retain + Mid(text, x, 1)
            End If

        Next x
    End Function
    ''' <summary>
    ''' Keeps digits only, with spaces dropped: "1234 5678 9012" gives "123456789012".
    ''' </summary>
    Public Shared Function REMOVENUMERICAadhar(text As String) As String
        REMOVENUMERICAadhar = Nothing

        Dim validNums As String
        Dim lenstr As Integer
        Dim x As Integer

        validNums = "1234567890"
        lenstr = Len(text)
        For x = 1 To lenstr

            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                REMOVENUMERICAadhar = REMOVENUMERICAadhar + Mid(text, x, 1)
            End If

        Next x
    End Function

    ''' <summary>
    ''' Keeps letters and spaces: "Ab 12c" gives "Ab c".
    ''' </summary>
    Public Shared Function REMOVEALPHA(text As String) As String
        REMOVEALPHA = Nothing

        Dim validNums As String
        Dim lenstr As Integer
        Dim x As Integer

        validNums = "abcdefghijklmnopqrstuvwxyz "
        lenstr = Len(text)
        For x = 1 To lenstr

            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                REMOVEALPHA = REMOVEALPHA + Mid(text, x, 1)
            End If

        Next x
    End Function

    ''' <summary>
    ''' Keeps letters only: "Ab 12c" gives "Abc".
    ''' </summary>
    Public Shared Function REMOVEALPHAWithOutSpace(text As String) As String
        REMOVEALPHAWithOutSpace = Nothing

        Dim validNums As String
        Dim lenstr As Integer
        Dim x As Integer

        validNums = "abcdefghijklmnopqrstuvwxyz"
        lenstr = Len(text)
        For x = 1 To lenstr

            If InStr(validNums, LCase(Mid(text, x, 1))) Then
                REMOVEALPHAWithOutSpace = REMOVEALPHAWithOutSpace + Mid(text, x, 1)
            End If

        Next x
    End Function

    ''' <summary>
    ''' Drops only the plain space character; tabs and other whitespace stay. An all-space or empty
    ''' input returns Nothing.
    ''' </summary>
    Public Shared Function REMOVESpace(text As String) As String
        REMOVESpace = Nothing

        Dim lenstr As Long
        Dim x As Long

        lenstr = Len(text)
        For x = 1 To lenstr
            If Not (Mid(text, x, 1) = " ") Then
                REMOVESpace = REMOVESpace + Mid(text, x, 1)
            End If
        Next x
    End Function
    ''' <summary>
    ''' Turns the checked items of the list into a bracketed, comma-separated field list. gReGroupBy
    ''' keeps the trailing comma, e.g. "[Region],[Qty],", and gReGroupByQry drops it, e.g.
    ''' "[Region],[Qty]".
    ''' </summary>
    Public Shared Function AddGroupByFieldsPost(Lst As CheckedListBox)

        gReGroupBy = Nothing
        gReGroupByQry = Nothing
        Dim ItemCount As Integer

        ItemCount = Lst.Items.Count - 1

        For i = 0 To ItemCount
            ' Items are read by index with GetItemChecked, so the output order follows the list
            ' order, not the order in which items were checked.
            If Lst.GetItemChecked(i) Then
                gReGroupBy = gReGroupBy & "[" & Lst.Items(i).ToString() & "],"
                Dim selectedFieldName As String = Lst.Items(i).ToString()
                selectedFieldName = selectedFieldName.TrimStart("["c)
                selectedFieldName = selectedFieldName.TrimEnd("]"c)
                selectedFieldName = selectedFieldName.TrimStart("'"c)
            End If
        Next
        Try
        Catch ex As Exception
        End Try

        ' When nothing is checked, gReGroupBy is Nothing and TrimEnd throws; the catch leaves
        ' gReGroupByQry as Nothing.
        Try
            gReGroupByQry = gReGroupBy
            gReGroupByQry = gReGroupByQry.TrimEnd(",")
        Catch ey As Exception

        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Builds a WHERE clause in gDGVcurrentValueGroupBy that matches the active cell's row on every
    ''' group-by field. With row values Region "North" and Qty 5, the result is "Where
    ''' [Region]='North' and [Qty]=5 ". The returned value carries nothing.
    ''' </summary>
    Private Shared Function AddGroupByClauseForDrillDown() As String
        Dim str As String = Nothing
        gDGVcurrentValueGroupBy = Nothing
        Dim curVal = Nothing

        Try
            gReGroupBy = gReGroupBy.TrimEnd(",")
        Catch ex As Exception
        End Try

        If gReGroupBy <> Nothing Then
            gDGVcurrentValueGroupBy = "Where "
            Dim Flds() As String = gReGroupBy.Split(",")

            For i = 0 To Flds.Count - 1
                str = Nothing
                curVal = Nothing
                ' Finds each field's column by comparing its unbracketed name with the row 1
                ' headers, ignoring trailing spaces on both; the value comes from that column in
                ' the active cell's row.
                Dim lastCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count
                Dim strCol = Replace(Replace(Flds(i), "[", ""), "]", "").TrimEnd(" ")
                For j = 1 To lastCol
                    Dim tmpVal As String = Convert.ToString(Globals.ThisAddIn.Application.Cells(1, j).value)
                    tmpVal = tmpVal.TrimEnd(" ")
                    If strCol.ToString() = tmpVal.ToString() Then
                        curVal = Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveCell.Row, j).value
                        Exit For
                    End If
                Next
                ' The field's type decides the literal form: quoted text, a format() call for
                ' dates, or a bare number. An empty cell gives Nothing and produces IS NULL.
                If IsCharacterField(Flds.GetValue(i).ToString()) Then
                    If curVal = Nothing Then
                        str &= Flds.GetValue(i).ToString() & " IS NULL"
                    Else
                        ' Single quotes are doubled so a value such as O'Neil stays inside the
                        ' string literal.
                        str &= Flds.GetValue(i).ToString() & "='" & Replace(CStr(curVal), "'", "''") & "',"
                    End If
                ElseIf isDateField(Flds.GetValue(i).ToString()) Then
                    If curVal = Nothing Then
                        str &= Flds.GetValue(i).ToString() & " IS NULL"
                    Else
                        str &= Flds.GetValue(i).ToString() & " = format('" & curVal & "','mm/dd/yyyy'),"
                    End If

                ElseIf isNumericField(Flds.GetValue(i).ToString()) Then
                    If curVal = Nothing Then
                        str &= Flds.GetValue(i).ToString() & " IS NULL"
                    Else
                        str &= Flds.GetValue(i).ToString() & "=" & curVal & ","
                    End If
                End If
                ' A field found in no type list leaves str as Nothing, TrimEnd throws, and the
                ' catch skips it, so neither a condition nor an " and " is added for it.
                Try
                    str = str.TrimEnd(",")
                    str &= " and "
                    gDGVcurrentValueGroupBy &= str
                Catch ex As Exception
                End Try
            Next

            ' Strips the final " and " one character class at a time. "...=5 and " becomes "...=5
            ' an" after the space and "d" are removed, then "...=5 a", then "...=5 ", leaving one
            ' trailing space.
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd(" ")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("d")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("n")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("a")

        End If
        Return 0

    End Function

    ''' <summary>
    ''' Strips brackets and the {N} marker and trailing spaces, then matches case-insensitively
    ''' against gCFNum and then gCFMoney, so money columns also count as numeric.
    ''' </summary>
    Public Shared Function isNumericField(p1 As String) As Boolean
        isNumericField = False
        Dim i As Integer

        p1 = Replace(p1, "]", "")
        p1 = Replace(p1, "[", "")
        p1 = Replace(p1, "{N}", "")

        p1 = p1.TrimEnd(" ")

        ' Nothing converts to 0 for an Integer, so each loop starts at the first list entry.
        For i = Nothing To gCFNum.Count - 1
            If LCase(p1.ToString()) = LCase(gCFNum(i).ToString()) Then
                isNumericField = True
                Exit Function
            Else
                isNumericField = False
            End If
        Next
        For i = Nothing To gCFMoney.Count - 1
            If LCase(p1.ToString()) = LCase(gCFMoney(i).ToString()) Then
                isNumericField = True
                Exit For
            Else
                isNumericField = False
            End If
        Next
    End Function

    ''' <summary>
    ''' Case-insensitive lookup in gCFStr after removing brackets and the {C} marker; trailing
    ''' spaces are not trimmed here, unlike isStrField, so "Name " does not match "Name".
    ''' </summary>
    Public Shared Function IsCharacterField(p1 As String) As Boolean
        IsCharacterField = False

        Dim i As Integer
        p1 = Replace(p1, "]", "")
        p1 = Replace(p1, "[", "")
        p1 = Replace(p1, "{C}", "")

        Try
        Catch ex As Exception
        End Try

        Try
            For i = Nothing To gCFStr.Count - 1
                If LCase(p1.ToString()) = LCase(gCFStr(i).ToString()) Then
                    IsCharacterField = True
                    Exit For
                Else
                    IsCharacterField = False
                End If
            Next
        Catch ey As Exception
        End Try
    End Function

    ''' <summary>
    ''' Matches only gCFMoney, after stripping brackets, {N} and trailing spaces.
    ''' </summary>
    Public Shared Function isMoneyField(p1 As String) As Boolean
        isMoneyField = False
        Dim i As Integer

        p1 = Replace(p1, "]", "")
        p1 = Replace(p1, "[", "")
        p1 = Replace(p1, "{N}", "")

        p1 = p1.TrimEnd(" ")


        For i = Nothing To gCFMoney.Count - 1
            If LCase(p1.ToString()) = LCase(gCFMoney(i).ToString()) Then
                isMoneyField = True
                Exit For
            Else
                isMoneyField = False
            End If
        Next
    End Function

    ''' <summary>
    ''' Same lookup as IsCharacterField but with trailing spaces trimmed and without a Try around
    ''' the loop.
    ''' </summary>
    Public Shared Function isStrField(p1 As String) As Boolean
        isStrField = False
        Dim i As Integer

        p1 = Replace(p1, "]", "")
        p1 = Replace(p1, "[", "")
        p1 = Replace(p1, "{C}", "")

        p1 = p1.TrimEnd(" ")
        For i = Nothing To gCFStr.Count - 1
            If LCase(p1.ToString()) = LCase(gCFStr(i).ToString()) Then
                isStrField = True
                Exit For
            Else
                isStrField = False
            End If
        Next
    End Function

    ''' <summary>
    ''' Case-insensitive lookup in gCFDate after removing brackets, the {D} marker and trailing
    ''' spaces.
    ''' </summary>
    Public Shared Function isDateField(p1 As String) As Boolean
        isDateField = False
        Dim i As Integer

        p1 = Replace(p1, "]", "")
        p1 = Replace(p1, "[", "")
        p1 = Replace(p1, "{D}", "")

        Try
            p1 = p1.TrimEnd(" ")
        Catch
        End Try

        For i = Nothing To gCFDate.Count - 1
            If LCase(p1.ToString()) = LCase(gCFDate(i).ToString()) Then
                isDateField = True
                Exit For
            Else
                isDateField = False
            End If
        Next
    End Function
End Class
