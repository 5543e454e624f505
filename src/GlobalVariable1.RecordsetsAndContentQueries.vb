' Builds SQL text for comparing a purchases table with a GSTR2 table, brackets column lists,
' converts between ADO recordsets and DataTables, and opens Excel workbooks as data sources
' through ADO. GSTR2_Orig picks its query from the shared gReintFld and the table names tabname
' and setabname, then sets the shared GFName, which AddSQLQuotes later reads. The
' GetContentFromDB123 functions run a caller's SQL against a workbook and return the recordset,
' and RecordSetToDataTable and ConvertToRecordset1 move those rows into or out of a DataTable.
' Callers that want a particular GFName behaviour in AddSQLQuotes must set it after any call to
' GSTR2_Orig.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports System.Reflection
Partial Public Class GlobalVariable1
    ''' <summary>
    ''' Text of every message box GetContentFromDB123Jet shows on failure; nothing in this class
    ''' assigns it.
    ''' </summary>
    Public Shared WINCER_Err_Msg As String

    ''' <summary>
    ''' Returns the query chosen by gReintFld, or Nothing when no case matches. Every case compares
    ''' purchases (pf, from tabname) with GSTR2 (sf, from setabname) on five key columns:
    ''' GSTIN_of_Supplier, Invoice_Number, Invoice_date, Invoice_Value and Rate.
    ''' </summary>
    Public Shared Function GSTR2_Orig() As String
        GSTR2_Orig = Nothing
        Select Case GlobalVariable1.gReintFld

            ' An inner join on all five keys, so a purchase row with two identical GSTR2 rows is
            ' returned twice, once per matching sf row.
            Case "Purchases matching fully with GSTR2"
                GSTR2_Orig = "Select " _
                             & "pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Reverse_Charge] as [p_Reverse_Charge], pf.[Invoice_Type] as [p_Invoice_Type],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], " _
                             & "pf.[SGST] as [p_SGST],pf.[Cess] as [p_Cess],pf.[Name_of_Supplier] as [p_Name_of_Supplier],pf.[State] as [p_State],pf.[VchType] as [p_VchType], pf.[VchNo] as [p_VchNo] " _
                             & "from [" & tabname & "] pf, [" & setabname & "] sf " _
                             & "where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] And pf.[Rate] = sf.[Rate]"

            ' NOT EXISTS keeps a purchase row when no GSTR2 row agrees on all five keys; a row
            ' differing in only one key, such as Rate 12 against 18, still counts as missing.
            Case "Purchases not available in GSTR2"
                GSTR2_Orig = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Reverse_Charge] as [p_Reverse_Charge], pf.[Invoice_Type] as [p_Invoice_Type],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], " _
                             & "pf.[SGST] as [p_SGST],pf.[Cess] as [p_Cess],pf.[Name_of_Supplier] as [p_Name_of_Supplier],pf.[State] as [p_State],pf.[VchType] as [p_VchType], pf.[VchNo] as [p_VchNo] " _
                             & "FROM [" & tabname & "] pf " _
                             & "WHERE NOT EXISTS(SELECT * FROM [" & setabname & "] sf WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] And pf.[Rate] = sf.[Rate])"

            ' The mirror of the previous case: GSTR2 rows with no purchase on all five keys,
            ' returned with s_ names and with the ITC eligibility and the four eligible tax
            ' columns instead of supplier name, state and voucher columns.
            Case "Purchases available in GSTR2 not available in purchases"
                GSTR2_Orig = "SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Reverse_Charge] as [s_Reverse_Charge], sf.[Invoice_Type] as [s_Invoice_Type],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], " _
                            & "sf.[SGST] as [s_SGST],sf.[Cess] as [s_Cess],sf.[Eligibility_For_ITC] as [s_Eligibility_For_ITC],sf.[IGST-E] as [s_IGST_E],sf.[CGST-E] as [s_CGST_E], " _
                            & "sf.[SGST-E] as [s_SGST_E], sf.[Cess-E] as [s_Cess_E] " _
                            & "FROM [" & setabname & "] sf " _
                            & "WHERE NOT EXISTS( SELECT * FROM [" & tabname & "] pf " _
                            & "WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] And pf.[Rate] = sf.[Rate])"

            ' Five single-key joins joined by UNION, each tagged with the key that matched. UNION
            ' drops only rows that are identical including Comments, so a purchase row agreeing
            ' with GSTR2 on both GSTIN and Rate appears twice, tagged 'GSTIN Matched' and 'Rate
            ' Matched', and a full match appears in all five parts.
            Case "Purchases partially matching with GSTR 2"
                GSTR2_Orig = "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Reverse_Charge] as [p_Reverse_Charge], pf.[Invoice_Type] as [p_Invoice_Type],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], " _
                              & "pf.[SGST] as [p_SGST],pf.[Cess] as [p_Cess],pf.[Name_of_Supplier] as [p_Name_of_Supplier],pf.[State] as [p_State],pf.[VchType] as [p_VchType], pf.[VchNo] as [p_VchNo],'GSTIN Matched' as [Comments] " _
                              & "from [" & tabname & "] pf, [" & setabname & "] sf " _
                              & "where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] " _
                              & "Union " _
                              & "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Reverse_Charge] as [p_Reverse_Charge], pf.[Invoice_Type] as [p_Invoice_Type],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], " _
                              & "pf.[SGST] as [p_SGST],pf.[Cess] as [p_Cess],pf.[Name_of_Supplier] as [p_Name_of_Supplier],pf.[State] as [p_State],pf.[VchType] as [p_VchType], pf.[VchNo] as [p_VchNo],'Invoice Number Matched' as [Comments] " _
                              & "from [" & tabname & "] pf, [" & setabname & "] sf " _
                              & "where pf.[Invoice_Number] = sf.[Invoice_Number] " _
                              & "Union " _
                              & "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Reverse_Charge] as [p_Reverse_Charge], pf.[Invoice_Type] as [p_Invoice_Type],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], " _
                              & "pf.[SGST] as [p_SGST],pf.[Cess] as [p_Cess],pf.[Name_of_Supplier] as [p_Name_of_Supplier],pf.[State] as [p_State],pf.[VchType] as [p_VchType], pf.[VchNo] as [p_VchNo],'Invoice Date Matched' as [Comments] " _
                              & "from [" & tabname & "] pf, [" & setabname & "] sf " _
                              & "where pf.[Invoice_date] = sf.[Invoice_date] " _
                              & "Union " _
                              & "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Reverse_Charge] as [p_Reverse_Charge], pf.[Invoice_Type] as [p_Invoice_Type],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], " _
                              & "pf.[SGST] as [p_SGST],pf.[Cess] as [p_Cess],pf.[Name_of_Supplier] as [p_Name_of_Supplier],pf.[State] as [p_State],pf.[VchType] as [p_VchType], pf.[VchNo] as [p_VchNo],'Invoice Value Matched' as [Comments] " _
                              & "from [" & tabname & "] pf, [" & setabname & "] sf " _
                              & "where pf.[Invoice_Value] = sf.[Invoice_Value] " _
                              & "Union " _
                              & "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Reverse_Charge] as [p_Reverse_Charge], pf.[Invoice_Type] as [p_Invoice_Type],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], " _
                              & "pf.[SGST] as [p_SGST],pf.[Cess] as [p_Cess],pf.[Name_of_Supplier] as [p_Name_of_Supplier],pf.[State] as [p_State],pf.[VchType] as [p_VchType], pf.[VchNo] as [p_VchNo],'Rate Matched' as [Comments] " _
                              & "from [" & tabname & "] pf, [" & setabname & "] sf " _
                              & "where pf.[Rate] = sf.[Rate] "
            ' Three parts joined by UNION: full matches, purchases only and GSTR2 only, each with
            ' the 13 shared columns plus Comments. The result takes its column names from the
            ' first SELECT, so 'Only In GSTR2' rows also come back under the p_ names.
            Case "Consolidate Matching"
                GSTR2_Orig = "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Reverse_Charge] as [p_Reverse_Charge], pf.[Invoice_Type] as [p_Invoice_Type],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], " _
                             & "pf.[SGST] as [p_SGST],pf.[Cess] as [p_Cess],'Available In Both' as [Comments] " _
                             & "from [" & tabname & "] pf, [" & setabname & "] sf " _
                             & "where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] And pf.[Rate] = sf.[Rate] " _
                             & "Union " _
                             & "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Reverse_Charge] as [p_Reverse_Charge], pf.[Invoice_Type] as [p_Invoice_Type],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], " _
                             & "pf.[SGST] as [p_SGST],pf.[Cess] as [p_Cess],'Only In Purchase' as [Comments] " _
                             & "FROM [" & tabname & "] pf " _
                             & "WHERE NOT EXISTS " _
                             & "(SELECT * " _
                             & "FROM [" & setabname & "] sf " _
                             & "WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] And pf.[Rate] = sf.[Rate]) " _
                             & "Union " _
                             & "SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Reverse_Charge] as [s_Reverse_Charge], sf.[Invoice_Type] as [s_Invoice_Type],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], " _
                             & "sf.[SGST] as [s_SGST],sf.[Cess] as [s_Cess],'Only In GSTR2' as [Comments] " _
                             & "FROM [" & setabname & "] sf " _
                             & "WHERE NOT EXISTS " _
                             & "(SELECT * " _
                             & "FROM [" & tabname & "] pf " _
                             & "WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] And pf.[Rate] = sf.[Rate])"

        End Select

        ' Set even when no case matched, so after any call AddSQLQuotes skips its 3_WayMatching
        ' trimming until GFName is changed again.
        GFName = "GSTR2Matching"

    End Function
    ''' <summary>
    ''' Wraps each comma-separated name in square brackets and joins them with commas, e.g.
    ''' "Rate,pf.[IGST],Sum(Cess)" becomes "[Rate],pf.[IGST],Sum(Cess)". Entries are not trimmed, so
    ''' "a, b" becomes "[a],[ b]", and a Nothing argument makes Split throw.
    ''' </summary>
    Public Shared Function AddSQLQuotes(ByVal gReIncrVal As String) As String
        Dim T1 As String
        T1 = gReIncrVal
        AddSQLQuotes = Nothing
        ' A trailing comma would leave an empty last entry after Split, so "a,b," would give
        ' "[a],[b],[]"; trimming first gives "[a],[b]". Only the 3_WayMatching mode trims it.
        If GFName = "3_WayMatching" Then
            T1 = T1.TrimEnd(",")
        End If
        For Each tmpstring As String In T1.Split(",")
            ' Entries with a dot, bracket or parenthesis are taken as already qualified, quoted or
            ' an expression and pass through unchanged.
            If tmpstring.Contains(".") Or tmpstring.Contains("(") Or tmpstring.Contains("[") Then
                AddSQLQuotes = AddSQLQuotes & tmpstring.ToString() & ","
            Else
                AddSQLQuotes = AddSQLQuotes & "[" & tmpstring.ToString() & "],"
            End If
        Next
        Try
            AddSQLQuotes = AddSQLQuotes.TrimEnd(",")
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Uses the OleDbDataAdapter.Fill overload that takes an ADO Recordset, so the rows are copied
    ''' into a new DataTable without opening any OLE DB connection.
    ''' </summary>
    Public Shared Function RecordSetToDataTable(ByVal objRS As ADODB.Recordset) As System.Data.DataTable
        Dim objDA As New OleDbDataAdapter
        Dim objDT As New System.Data.DataTable

        Try

            ' A failed Fill is passed on to the caller.
            objDA.Fill(objDT, objRS)
        Catch ex As Exception
            Throw
        End Try

        Return objDT
    End Function
    ''' <summary>
    ''' Builds a disconnected, client-side ADO recordset with one field per DataTable column, in the
    ''' same order, and one record per DataRow.
    ''' </summary>
    Public Shared Function ConvertToRecordset1(ByVal inTable As System.Data.DataTable) As ADODB.Recordset
        Dim result As ADODB.Recordset = New ADODB.Recordset()
        ' Set before Open so the recordset is built in memory on the client and needs no
        ' connection.
        result.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        Dim resultFields As ADODB.Fields = result.Fields
        Dim inColumns As System.Data.DataColumnCollection = inTable.Columns

        For Each inColumn As System.Data.DataColumn In inColumns
            ' Fields can only be appended while the recordset is closed, which is why this loop
            ' runs before Open. The column's .NET type is mapped by TranslateType, and AllowDBNull
            ' decides whether the field is nullable.
            resultFields.Append(inColumn.ColumnName, TranslateType(inColumn.DataType), inColumn.MaxLength, If(inColumn.AllowDBNull, ADODB.FieldAttributeEnum.adFldIsNullable, ADODB.FieldAttributeEnum.adFldUnspecified), Nothing)
        Next

        ' Missing.Value for both source and connection opens the recordset with only the fields
        ' appended above, so AddNew can then fill it in memory.
        result.Open(System.Reflection.Missing.Value, System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, 0)

        For Each inRow As System.Data.DataRow In inTable.Rows
            result.AddNew(System.Reflection.Missing.Value, System.Reflection.Missing.Value)

            For columnIndex As Integer = 0 To inColumns.Count - 1
                ' Values are copied by position, which is valid because the fields were appended
                ' in column order.
                resultFields(columnIndex).Value = inRow(columnIndex)
            Next
        Next

        Return result
    End Function
    ''' <summary>
    ''' Maps a .NET column type to the ADO data type used for the new field, comparing by the type's
    ''' full name. Any type not listed, such as System.Guid or System.Object, falls out of the
    ''' Select and gives the enum value 0; a Nothing type raises an error here, which is shown in a
    ''' message box before 0 is returned.
    ''' </summary>
    Public Shared Function TranslateType(ByRef type As System.Type) As ADODB.DataTypeEnum
        Try

            Select Case type.UnderlyingSystemType.ToString()
                Case "System.Boolean"
                    Return ADODB.DataTypeEnum.adBoolean
                Case "System.Byte"
                    Return ADODB.DataTypeEnum.adUnsignedTinyInt
                Case "System.Char"
                    Return ADODB.DataTypeEnum.adChar
                Case "System.DateTime"
                    Return ADODB.DataTypeEnum.adDate
                Case "System.Decimal"
                    ' Decimal columns become currency fields.
                    Return ADODB.DataTypeEnum.adCurrency
                Case "System.Double"
                    Return ADODB.DataTypeEnum.adDouble
                Case "System.Int16"
                    Return ADODB.DataTypeEnum.adSmallInt
                Case "System.Int32"
                    Return ADODB.DataTypeEnum.adInteger
                Case "System.Int64"
                    Return ADODB.DataTypeEnum.adBigInt
                Case "System.SByte"
                    Return ADODB.DataTypeEnum.adTinyInt
                Case "System.Single"
                    Return ADODB.DataTypeEnum.adSingle
                Case "System.UInt16"
                    Return ADODB.DataTypeEnum.adUnsignedSmallInt
                Case "System.UInt32"
                    Return ADODB.DataTypeEnum.adUnsignedInt
                Case "System.UInt64"
                    Return ADODB.DataTypeEnum.adUnsignedBigInt
                Case "System.String"
                    ' Strings become variable-length Unicode fields.
                    Return ADODB.DataTypeEnum.adVarWChar
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Late-bound version that reads an .xls workbook through the Excel ODBC driver. On success the
    ''' connection stays open because the returned recordset still uses it.
    ''' </summary>
    Public Shared Function GetContentFromDB123(strFileName, strSQLStatement)

        Dim objConn, objRec

        Try
            objConn = CreateObject("ADODB.Connection")
            objConn.Open("DRIVER={Microsoft Excel Driver (*.xls)};" & _
                   "DBQ=" & strFileName & ";Readonly=True")


            objRec = CreateObject("ADODB.Recordset")
            ' 3 is adUseClient, so the rows are fetched to the client when the recordset opens.
            objRec.CursorLocation = 3
            ' 1 and 3 are adOpenKeyset and adLockOptimistic; Readonly=True in the connection
            ' string still keeps the workbook from being changed.
            objRec.Open(strSQLStatement, objConn, 1, 3)
        Catch ex As Exception
            ' State 1 is adStateOpen. On failure the connection is closed and the error is passed
            ' on to the caller.
            If objConn IsNot Nothing AndAlso objConn.state = 1 Then objConn.Close()
            objConn = Nothing
            Throw
        End Try

        ' Reached only when both opens succeeded, since every error is rethrown above.
        Return objRec

    End Function
    ''' <summary>
    ''' Opens an .xlsx-style workbook through the ACE OLE DB provider with the first row as headers
    ''' (HDR=YES) and runs the caller's SQL against it. On any failure a message box shows
    ''' WINCER_Err_Msg and the function still returns rs, which is then an unopened Recordset, so
    ''' callers should check its State.
    ''' </summary>
    Public Shared Function GetContentFromDB123Jet(strFileName As String, strSQLStatement As String) As ADODB.Recordset

        Dim rs As New ADODB.Recordset
        Dim cnn As New ADODB.Connection
        Dim cnnStr As String
        ' With no file name given, the host Excel application's active workbook is queried, so
        ' that workbook must have been saved to disk for FullName to be a usable path.
        If strFileName = vbNullString Then
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            strFileName = s
        End If

        Try
            cnnStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFileName & ";" & "Extended Properties=""Excel 12.0 Xml;HDR=YES"""
            Dim strSQL As String
            strSQL = strSQLStatement

            rs = New ADODB.Recordset

            'Open connection.
            Try
                cnn.ConnectionString = cnnStr
                cnn.Mode = ADODB.ConnectModeEnum.adModeRead

                cnn.Open()
                Try

                    ' The recordset is opened with the connection string rather than cnn, so it
                    ' gets its own connection and closing cnn below does not close it.
                    rs.Open(strSQL, cnnStr, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                Catch ex As Exception
                    MessageBox.Show(WINCER_Err_Msg, "eCAAT", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                End Try

            Catch ex As Exception

                MessageBox.Show(WINCER_Err_Msg, "eCAAT", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            End Try

            cnn.Close()

        Catch ex As Exception
            MessageBox.Show(WINCER_Err_Msg, "eCAAT", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try

        ' The returned recordset keeps its own connection open; closing it is left to the caller.
        Return rs

    End Function
    ''' <summary>
    ''' Same query path as GetContentFromDB123Jet, but it requires a file name and swallows every
    ''' error silently. A failure returns an unopened Recordset with no message, so callers must
    ''' check its State before reading.
    ''' </summary>
    Public Shared Function GetContentFromDB123Jet1(strFileName As String, strSQLStatement As String) As ADODB.Recordset

        Dim rs As New ADODB.Recordset
        Dim cnn As New ADODB.Connection
        Dim cnnStr As String

        Try
            cnnStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFileName & ";" & "Extended Properties=""Excel 12.0 Xml;HDR=YES"""
            Dim strSQL As String
            strSQL = strSQLStatement

            rs = New ADODB.Recordset

            'Open connection.
            Try
                cnn.ConnectionString = cnnStr
                cnn.Mode = ADODB.ConnectModeEnum.adModeRead

                cnn.Open()

                ' As in GetContentFromDB123Jet, this opens a separate connection from the string,
                ' and cnn is closed afterwards.
                rs.Open(strSQL, cnnStr, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Catch ex As Exception

            End Try

            cnn.Close()

        Catch ex As Exception

        End Try
        ' When Open failed, the returned recordset is still closed; only its State shows that the
        ' query did not run.
        Return rs

    End Function


End Class
