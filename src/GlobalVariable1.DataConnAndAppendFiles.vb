' Shared helpers for an Excel add-in. They check or uncheck list items, set up the help file and
' reset report globals. They also open OLE DB or ADO connections either to a fixed Access
' database, when gREeCAATDemo is True, or to a workbook read as an Excel data source. The query
' helpers leave their scalar result in resultqry, and GetContentFromDB writes a recordset onto a
' worksheet through a QueryTable. The append routines expect tabname, gReSecFld, gReActualcond and
' AppendSecTblList to be set first. They add one new sheet, pass the primary table's recordset to
' NewSheet, then pass each qualifying secondary table's recordset to NewSheet1.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Xml
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class GlobalVariable1


    Public Shared Sub EnableDisableMenuAfterExcelView()

    End Sub

    ''' <summary>
    ''' Walks indexes 0 to Count-1 and checks each item; on an empty list the loop body never runs.
    ''' </summary>
    Public Shared Sub SelectAll(ByVal ChkListBox As CheckedListBox)
        Dim xi As Integer = 0
        For xi = 0 To ChkListBox.Items.Count - 1
            ChkListBox.SetItemChecked(xi, True)
        Next
    End Sub
    ''' <summary>
    ''' Mirror of SelectAll that clears every check mark; an empty list is left as is.
    ''' </summary>
    Public Shared Sub UnSelectAll(ByVal ChkListBox As CheckedListBox)
        Dim xi As Integer = 0
        For xi = 0 To ChkListBox.Items.Count - 1
            ChkListBox.SetItemChecked(xi, False)
        Next
    End Sub

    ''' <summary>
    ''' Each call replaces HelpProvider1 with a new provider pointed at eCAAT.chm in the host Excel
    ''' application's Path folder, and records that path in gHelpFile.
    ''' </summary>
    Public Shared Sub CreateHelpFile()
        HelpProvider1 = New HelpProvider
        gHelpFile = Globals.ThisAddIn.Application.Path & "\eCAAT.chm"
        HelpProvider1.HelpNamespace = gHelpFile
    End Sub

    ''' <summary>
    ''' Instance field in an otherwise Shared class, so it is reached only through a GlobalVariable1
    ''' instance; it starts as True.
    ''' </summary>
    Public gOptionsPrint_DateTime As Boolean = True
    ''' <summary>
    ''' Shared backing store for IsitForSampling, so every caller sees the same single flag.
    ''' </summary>
    Private Shared _IsitForSampling As Boolean
    Public Shared Property IsitForSampling() As Boolean
        Get
            Return _IsitForSampling
        End Get
        Set(ByVal value As Boolean)
            _IsitForSampling = value
        End Set
    End Property

    ''' <summary>
    ''' Clears the report-building globals and gives gRESelFld_ToDis a fresh empty ArrayList; the
    ''' Integer 0 returned is converted to the String "0".
    ''' </summary>
    Public Shared Function EmptyGlobalVariables() As String
        gmin = Nothing
        gmax = Nothing
        gReFirstFld = Nothing
        gReActualcond = Nothing
        gReCondtoDisp = Nothing
        gReGroupBy = Nothing
        gReGroupByQry = Nothing
        gReGroupCmd = Nothing
        gReIncrVal = Nothing
        gReintFld = Nothing
        gReMaxVal = Nothing
        gReMinVal = Nothing
        gRePeriodType = Nothing
        gReRngFrom = Nothing
        gReRngTo = Nothing
        gReSecFld = Nothing
        gReMinVal1 = Nothing
        gReMaxVal1 = Nothing
        gRESelFld_ToDis = New ArrayList
        gCFTopLastOptions = Nothing
        Return 0
    End Function
    ''' <summary>
    ''' Same reset as EmptyGlobalVariables except that gRESelFld_ToDis keeps its contents.
    ''' </summary>
    Public Shared Function EmptyGlobalVariables1() As String
        gmin = Nothing
        gmax = Nothing
        gReFirstFld = Nothing
        gReActualcond = Nothing
        gReCondtoDisp = Nothing
        gReGroupBy = Nothing
        gReGroupByQry = Nothing
        gReGroupCmd = Nothing
        gReIncrVal = Nothing
        gReintFld = Nothing
        gReMaxVal = Nothing
        gReMinVal = Nothing
        gRePeriodType = Nothing
        gReRngFrom = Nothing
        gReRngTo = Nothing
        gReSecFld = Nothing
        gReMinVal1 = Nothing
        gReMaxVal1 = Nothing
        gCFTopLastOptions = Nothing
        Return 0
    End Function
    ''' <summary>
    ''' Opens and at once closes a connection, so its only effect is to throw if the source cannot
    ''' be opened. It also stores the active workbook path in s, which AppendFiles1 later uses to
    ''' read secondary tables.
    ''' </summary>
    Public Shared Sub DataConn()

        Dim data_cn As New OleDbConnection

        Dim dt_Data As New DataTable
        Dim dt_cols As New DataTable
        Dim app As Excel.Application = Globals.ThisAddIn.Application
        Dim wb, zero As Object
        Dim tit As String = ""
        s = app.ActiveWorkbook.FullName
        wb = app.ActiveWorkbook
        Dim sht_name As String = app.ActiveSheet.Name
        Dim sht_index As Integer = app.ActiveSheet.index
        Dim dt_table As New DataTable

        ' The demo flag selects the fixed Access file; otherwise the active workbook is read
        ' through ACE with HDR=YES, so the first row supplies column names.
        If gREeCAATDemo = True Then
            data_cn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
        Else
            data_cn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
        End If

        data_cn.Open()
        data_cn.Close()

    End Sub

    Public Shared Function GetConnectionStringTree() As String
        Dim conStr As String
        Try
            ' Replace removes every "\License" occurrence, e.g. "C:\Data\License" becomes
            ' "C:\Data" and the source becomes "C:\Data\PRISAREX\T_CAAT\Tree_DB.mdb"; gWinPwd
            ' supplies the password.
            Dim folderPath As String = pfFolderPath.Replace("\License", Nothing)
            conStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & folderPath & "\PRISAREX\T_CAAT\Tree_DB.mdb;Jet OLEDB:Database Password=" & gWinPwd & ";"
        Catch ex As Exception
            ' On failure the Integer 0 is converted, so callers receive the string "0".
            conStr = 0
        End Try
        Return conStr
    End Function

    ''' <summary>
    ''' Results go only to resultqry; the return value is always 0. The demo flag decides whether
    ''' strFileName is used at all.
    ''' </summary>
    Public Shared Function DataExecution(ByVal strFileName As Object, ByVal strSQLStatement As Object) As Object
        Dim data_cn As OleDbConnection
        If gREeCAATDemo = True Then
            data_cn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
        Else
            data_cn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" + strFileName + ";Extended Properties=""Excel 12.0;HDR=YES;""")
        End If
        data_cn.Open()
        Dim reader As OleDbDataReader = Nothing
        Try
            Dim cmd As New OleDbCommand(strSQLStatement, data_cn)
            cmd.CommandType = CommandType.Text
            reader = cmd.ExecuteReader()
            ' Each row overwrites resultqry, so it ends holding column 0 of the last row; with no
            ' rows it keeps its earlier value.
            While reader.Read()
                resultqry = reader(0).ToString
            End While
        Finally
            ' Finally releases the reader and connection even when the command throws; with no
            ' Catch, the exception still reaches the caller.
            If reader IsNot Nothing Then reader.Close()
            data_cn.Close()
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' ADO variant that returns column 0 of the first row as text. On any exception it shows
    ''' PRISAREX_Err_Msg and returns whatever resultqry already held.
    ''' </summary>
    Public Shared Function DataExecutionJet(ByVal strFileName As Object, ByVal strSQLStatement As Object) As Object
        Dim rs As ADODB.Recordset
        Dim cn As New ADODB.Connection
        Dim strSQL, strConn As String
        If gREeCAATDemo = True Then
            strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
        Else
            strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFileName & ";Extended Properties=""Excel 12.0 Xml;HDR=YES"""
        End If
        strSQL = strSQLStatement
        rs = New ADODB.Recordset
        Try
            cn.ConnectionString = strConn
            cn.Mode = ADODB.ConnectModeEnum.adModeRead
            cn.Open()
            rs.Open(strSQL, strConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            resultqry = rs.Fields(0).Value.ToString
            Return resultqry
        Catch ex As Exception
            MessageBox.Show(PRISAREX_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' State 0 is adStateClosed, so only objects that actually opened are closed, and
            ' cleanup cannot throw after a failed Open.
            If rs.State <> 0 Then rs.Close()
            If cn.State <> 0 Then cn.Close()
        End Try
        Return resultqry
    End Function

    ''' <summary>
    ''' Reads through the legacy Excel ODBC driver in read-only mode with a client-side cursor (3),
    ''' keyset cursor (1) and optimistic locking (3). The result is added as a QueryTable at A1 and
    ''' refreshed to write the rows.
    ''' </summary>
    Public Shared Function GetContentFromDB(ByVal strFileName As Object, ByVal strSQLStatement As Object, ByVal SNo As Object) As Object
        Dim qt As Excel.QueryTable
        Dim cn As Object = Nothing
        Dim rs As Object = Nothing
        cn = CreateObject("ADODB.Connection")
        cn.Open("DRIVER={Microsoft Excel Driver (*.xls)};DBQ=" & strFileName & ";Readonly=True")
        Try
            rs = CreateObject("ADODB.Recordset")
            rs.CursorLocation = 3
            rs.Open(strSQLStatement, cn, 1, 3)
            Dim sheetIndex As Integer
            ' SNo counts from zero while Worksheets counts from one, so SNo 0 targets the first
            ' worksheet.
            sheetIndex = SNo + 1
            qt = Globals.ThisAddIn.Application.Worksheets(sheetIndex).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(sheetIndex).Range("A1"))
            qt.Refresh()
        Finally
            If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
            cn.Close()
        End Try
        cn = Nothing
        Return 0
    End Function

#Region "Get Content from DB Tree"

    ''' <summary>
    ''' Reads the primary table from the active workbook and the secondary tables from the path in
    ''' s. Unlike the two routines below, it does not skip tabname when it appears in
    ''' AppendSecTblList. If the primary query returns no rows, a message is shown and no sheet is
    ''' added.
    ''' </summary>
    Public Shared Function AppendFiles1() As String

        Dim str As String = "select " & gReSecFld & " FROM [" & tabname & "]"
        GFName = "AppendFiles"
        Dim rs As Object = GetContentFromDB123Jet(Globals.ThisAddIn.Application.ActiveWorkbook.FullName, str)
        ' BOF and EOF are both True only for an empty recordset.
        If rs.BOF And rs.EOF Then
            MessageBox.Show("No Records met the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            ' The new sheet goes after the sheet named PriName and becomes the active sheet, which
            ' the rename below relies on.
            Dim new_wk_sht As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(PriName))
            Dim new_sht_nm As String = GFName & CountValue(GFName)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = new_sht_nm
            Catch ex As Exception
                ' If the name is taken or invalid, the current second is appended, e.g.
                ' "AppendFiles2_47"; this second attempt is not caught.
                Globals.ThisAddIn.Application.ActiveSheet.Name = new_sht_nm & "_" & DateTime.Now.Second
            End Try

            ' Trim drops leading and trailing $ from table names, so "Sheet1$" is stored as
            ' "Sheet1".
            Append_WS_Name = tabname.Trim("$")
            NewSheet(rs)
            For i As Integer = 0 To AppendSecTblList.Count - 1
                ' gReActualcond is appended only to secondary-table queries; the primary query
                ' carries no condition.
                str = "select " & gReSecFld & " FROM [" & AppendSecTblList(i).ToString & "] " & gReActualcond & ""
                rs = GetContentFromDB123Jet(s, str)
                Append_WS_Name = AppendSecTblList(i).Trim("$")
                NewSheet1(rs)
            Next
        End If

        Return str

    End Function
    ''' <summary>
    ''' Like AppendFiles1, but the new sheet goes after the last sheet, secondary tables are read
    ''' from TB_FilePath, and the table matching tabname is skipped so it is not appended twice.
    ''' </summary>
    Public Shared Function Multi_TB_AppendFiles() As String

        Dim secsql As String = Nothing
        Dim str As String = "select " & gReSecFld & " FROM [" & tabname & "]"
        secsql = tabname
        GFName = "AppendFiles"
        Dim rs As Object = GetContentFromDB123Jet(Globals.ThisAddIn.Application.ActiveWorkbook.FullName, str)
        If rs.BOF And rs.EOF Then
            MessageBox.Show("No Records met the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Dim new_wk_sht As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.Sheets.Count))
            Dim new_sht_nm As String = GFName & CountValue(GFName)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = new_sht_nm
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = new_sht_nm & "_" & DateTime.Now.Second
            End Try

            Append_WS_Name = tabname.Trim("$")
            NewSheet(rs)
            For i As Integer = 0 To AppendSecTblList.Count - 1
                If AppendSecTblList(i).ToString = secsql Then
                    Continue For
                Else
                    str = "select " & gReSecFld & " FROM [" & AppendSecTblList(i).ToString & "] " & gReActualcond & ""
                    rs = GetContentFromDB123Jet(TB_FilePath, str)
                    Append_WS_Name = AppendSecTblList(i).Trim("$")
                    NewSheet1(rs)
                End If
            Next
        End If

        Return str

    End Function
    ''' <summary>
    ''' All reads go through GetContentFromDB123Jet_TB against TB_FilePath. A failed rename is
    ''' swallowed, so the new sheet keeps Excel's default name.
    ''' </summary>
    Public Shared Function TB_AppendFiles() As String
        Dim str As String = "select " & gReSecFld & " FROM [" & tabname & "]"
        GFName = "AppendFiles"
        Dim rs As ADODB.Recordset = GetContentFromDB123Jet_TB(TB_FilePath, str)
        If rs.BOF And rs.EOF Then
            MessageBox.Show("No Records met the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim new_wk_sht As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.Sheets.Count))
            Dim new_sht_nm As String = GFName & CountValue(GFName)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = new_sht_nm
            Catch ex As Exception
            End Try

            Append_WS_Name = tabname.Trim("$")
            NewSheet(rs)
            For i As Integer = 0 To AppendSecTblList.Count - 1
                Dim SheetName As String = Nothing
                SheetName = AppendSecTblList(i).ToString
                If SheetName = tabname Then
                    Continue For
                Else
                    ' Normalises the name before the lookup, e.g. "Trial-Bal_2$" becomes "Trial
                    ' Bal 2"; only tables whose normalised name is in TB_ShtName are appended.
                    SheetName = SheetName.Trim("$")
                    SheetName = SheetName.Replace("-", " ")
                    SheetName = SheetName.Replace("_", " ")
                    If TB_ShtName.Contains(SheetName) Then
                        str = "select " & gReSecFld & " FROM [" & AppendSecTblList(i).ToString & "] " & gReActualcond & ""
                        rs = GetContentFromDB123Jet_TB(TB_FilePath, str)
                        Append_WS_Name = AppendSecTblList(i).Trim("$")
                        NewSheet1(rs)
                    End If
                End If
            Next
        End If
        ' Returns the last SQL built, which is the primary query when no secondary table was
        ' appended.
        Return str
    End Function

#End Region
End Class
