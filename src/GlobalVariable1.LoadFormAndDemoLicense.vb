' Copies the active Excel sheet's data into a table in a local Access database. LoadForm records
' the active workbook path, sheet name and sheet index in shared fields, then reads table and
' column schemas into SchemaTable1 and SchemaTable2. LoadGlobalVariables_DemoLicense reuses the
' shared s and tabname, so LoadForm must run first. It drops any old table of the same name,
' copies the chosen columns with SELECT INTO, then numbers the rows and keeps only the first 5000.
Imports System.Data.OleDb

Partial Public Class GlobalVariable1

    Public Shared Function LoadForm() As String
        Dim oledbCon As New OleDbConnection
        Dim oCmd As OleDbCommand
        objExcel = Globals.ThisAddIn.Application
        Dim strMsg As String = ""
        s = objExcel.ActiveWorkbook.FullName
        objWorkBook = objExcel.ActiveWorkbook
        AVSheet = objExcel.ActiveSheet.Name
        AVSIndex = objExcel.ActiveSheet.index
        Dim dt As New DataTable()
        ' When gREeCAATDemo is True, the schemas are read from the Access file. Otherwise the
        ' workbook is opened as an Excel 12.0 source, and HDR=YES makes its first row supply the
        ' column names.
        If gREeCAATDemo = True Then
            oledbCon = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;Jet OLEDB:Database Password=;")
        Else
            oledbCon = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" + s + ";Extended Properties=" & Chr(34) & "Excel 12.0;HDR=YES;" & Chr(34))
        End If
        Dim i As Integer
        oledbCon.Open()
        SchemaTable1 = oledbCon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})
        Dim f As New DumyComboForm
        For i = 0 To SchemaTable1.Rows.Count - 1
            f.ComboBox1.Items.Add(SchemaTable1.Rows(i).Item("TABLE_NAME").ToString())
        Next i
        ' OLE DB shows a sheet as a table whose name ends in a dollar sign, so sheet Data becomes
        ' Data$. This name is also used later as the Access table name.
        tabname = AVSheet + "$"

        ' The restriction order is catalog, schema, table, column, so only the columns of tabname
        ' are returned.
        SchemaTable2 = oledbCon.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})
        oledbCon.Close()
        Return 0

    End Function
    ''' <summary>
    ''' DROP TABLE throws when the table is absent, and that error is ignored, so callers can call
    ''' this without checking first.
    ''' </summary>
    Public Shared Sub DropIfExists(tblno As String, Optional db As String = "C:\ProgramData\WINCER\T_CAAT\Wincer.mdb")

        Using oRecCon As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & db & ";Jet OLEDB:Database Password=;")
            oRecCon.Open()
            Dim oRecCmd As OleDbCommand = New OleDbCommand("DROP TABLE [" + tblno + "]", oRecCon)
            Try
                oRecCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

            oRecCmd.Cancel()
            oRecCon.Close()
        End Using
    End Sub

    Public Shared Function LoadGlobalVariables_DemoLicense() As String
        Try
            DropIfExists(tabname)
            Dim oledbCon As OleDbConnection = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" + s + ";Extended Properties=" & Chr(34) & "Excel 12.0;HDR=YES;" & Chr(34))
            oledbCon.Open()
            Dim SourlceFileName As String = Nothing

            Dim COlCount As Integer = 0

            ' When the two lists have the same count, gCFOrderFields sets the column order.
            ' Otherwise every name in gCFAllFields is used. The trailing comma is then trimmed, so
            ' "A,B," becomes "A,B".
            If gCFOrderFields.Count = gCFAllFields.Count Then
                For i As Integer = 0 To gCFOrderFields.Count - 1
                    SourlceFileName = SourlceFileName + gCFOrderFields(i).ToString + ","
                Next
            Else
                For i As Integer = 0 To gCFAllFields.Count - 1
                    SourlceFileName = SourlceFileName + gCFAllFields(i).ToString + ","
                Next
            End If
            SourlceFileName = SourlceFileName.TrimEnd(","c)
            ' The bracketed database path makes SELECT INTO create the table inside the Access
            ' file. This is why DropIfExists runs first, since SELECT INTO needs a table name that
            ' does not exist yet.
            QryString = "SELECT " & SourlceFileName & " INTO [;database=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb].[" & tabname & "] FROM [" & tabname & "]  "
            Dim oCmd As OleDbCommand = New OleDbCommand(QryString, oledbCon)
            oCmd.ExecuteNonQuery()
            oCmd.Cancel()
            oledbCon.Close()
            Using oRecCon As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;Jet OLEDB:Database Password=;")
                oRecCon.Open()
                QryString = Nothing
                ' The autoincrement column numbers the copied rows from 1, so deleting SC_NO
                ' greater than 5000 keeps only the first 5000 rows.
                QryString = "Alter table [" & tabname & "] add column [SC_NO] autoincrement"
                oCmd = New OleDbCommand(QryString, oRecCon)
                oCmd.ExecuteNonQuery()
                oCmd.Cancel()
                QryString = Nothing
                QryString = "Delete * From [" & tabname & "] Where [SC_NO]>5000"
                oCmd = New OleDbCommand(QryString, oRecCon)
                oCmd.ExecuteNonQuery()
                oCmd.Cancel()
                oRecCon.Close()
            End Using
        Catch ex As Exception

        End Try
        Return 0
    End Function

End Class
