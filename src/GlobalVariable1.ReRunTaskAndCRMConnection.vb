' Loads query results and sheet metadata for the workbook's analysis functions, and reads and
' writes licence records in a SQL Server CRM database. FillDataset and
' LoadGlobalVariables_ReRunTask read from the workbook at path s, or from a local Access database,
' picked by GFName and gREeCAATDemo. Their results are left in shared fields such as ValidateQry,
' HarmoniseSheetStatus, CheckVal, gCFTotalRows and the gCF* column lists, which later code reads.
' TCAAT_PanelEnableDisable and LoadAutoOpenWorkbooks fill shared ArrayLists from the local
' database. UpdateLicToCheckFormatSystem opens the shared SQLDBConn first, then runs its commands
' on it.
Imports System.Management

Partial Public Class GlobalVariable1
    ''' <summary>
    ''' Runs cmd against a source picked by GFName and returns the filled DataSet, with a 300 second
    ''' command timeout. If Fill fails, the DataSet comes back with no tables, so callers should
    ''' check Tables.Count before reading Tables(0).
    ''' </summary>
    Public Shared Function FillDataset(ByVal cmd As String, ByVal cmdType As CommandType, Optional ByVal parameters() As OleDbParameter = Nothing) As DataSet
        Dim ds As New DataSet()
        Dim provider As String
        Dim ConStr As String
        Dim oleCmd As OleDbCommand = Nothing
        Dim dataAdapter As OleDbDataAdapter = Nothing
        ' These names, and the Else branch, use the same Excel connection string over workbook s,
        ' with the first row taken as headers.
        If GFName = "JoinSheets" Or GFName = "CompareNColumn" Or GFName = "RelationShipBuilder" _
            Or GFName = "AuthenticationCheck" Or GFName = "GSTR2Matching" Then
            provider = "Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;"""
            ConStr = [String].Format(provider, s)
        ElseIf gREeCAATDemo = True Then
            provider = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
            ConStr = [String].Format(provider, ConStr)
        ElseIf GFName = "NumGaps" Or GFName = "DateGaps" Or GFName = "Periodicity" Or GFName = "CharGaps" _
            Or GFName = "DateDifference" Or GFName = "CompareFiles" Or GFName = "CompareMultipleFiles" _
            Or GFName = "JoinAndCompute2Files" Or GFName = "JoinAndComputeMultipleFiles" _
            Or GFName = "Consolidate Report" Or GFName = "RSF" Then
            provider = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
            ConStr = [String].Format(provider, ConStr)
        Else
            provider = "Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;"""
            ConStr = [String].Format(provider, s)
        End If
        ' Open sits outside the Try, so a connection failure goes up to the caller and ValidateQry
        ' is left unchanged.
        Using connection As OleDbConnection = New OleDbConnection(ConStr)
            connection.Open()
            Try
                oleCmd = New OleDbCommand(cmd, connection)
                oleCmd.CommandType = cmdType
                oleCmd.CommandTimeout = 300

                ' Parameters go onto the command before the adapter is built, so the adapter's
                ' select command carries them.
                AssignParameters(oleCmd, parameters)
                dataAdapter = New OleDbDataAdapter(oleCmd)
                Try
                    dataAdapter.Fill(ds)
                    ' Set only when Fill succeeds. On failure the status stays as it was, unless
                    ' the harmonise step below sets it to HarmonisedTrue.
                    HarmoniseSheetStatus = "HarmonisedFalse"
                Catch ex As Exception
                    EndProgressBar()
                    ' Only this exact provider message offers the column-name cleanup; other Fill
                    ' errors are swallowed silently. After a rename the query is not run again
                    ' here, so ds stays empty and the caller has to react to HarmoniseSheetStatus.
                    If ex.Message = "The SELECT statement includes a reserved word or an argument name that is misspelled or missing, or the punctuation is incorrect." Then
                        Dim msg As Object = System.Windows.Forms.MessageBox.Show("Column name has special characters which are to be removed to perform this function. " & vbCrLf & " Click ""Yes"" to continue." & vbCrLf & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If msg = System.Windows.Forms.DialogResult.Yes Then
                            LoadGlobalVariables()
                            Try
                                HarmoniseColumnName()
                                System.Windows.Forms.MessageBox.Show("Special characters removed from column name.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                HarmoniseSheetStatus = "HarmonisedTrue"
                            Catch
                            End Try
                        ElseIf msg = System.Windows.Forms.DialogResult.No Then
                        End If
                    End If
                End Try

                ' The sort is set on DefaultView only, so the rows in the table keep their order
                ' and callers must read the view. Example: gReSecFld "[Amount]" with Descending
                ' and Sum gives "Sum_Amount Desc". "Fin. Year" keeps "Year Asc". A missing
                ' Tables(0) throws here and is swallowed.
                Try
                    If GFName = "MIS" Then
                        ds.Tables(0).DefaultView.Sort = "Year Asc"
                        gReSecFld = gReSecFld.Replace("[", "")
                        gReSecFld = gReSecFld.Replace("]", "")
                        If MISAsc_Desc = "Ascending" Then
                            If MIS_Sort = "Count" Then
                                ds.Tables(0).DefaultView.Sort = "Count_" & gReSecFld & " Asc"
                            ElseIf MIS_Sort = "Sum" Then
                                ds.Tables(0).DefaultView.Sort = "Sum_" & gReSecFld & " Asc"
                            ElseIf MIS_Sort = "Fin. Year" Then
                            End If
                        ElseIf MISAsc_Desc = "Descending" Then
                            If MIS_Sort = "Count" Then
                                ds.Tables(0).DefaultView.Sort = "Count_" & gReSecFld & " Desc"
                            ElseIf MIS_Sort = "Sum" Then
                                ds.Tables(0).DefaultView.Sort = "Sum_" & gReSecFld & " Desc"
                            ElseIf MIS_Sort = "Fin. Year" Then
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try

                ' The inner handler catches Fill errors, so ValidateQry is True even when Fill
                ' fails. It becomes False only when an OleDbException is raised while the command
                ' or adapter is being built.
                ValidateQry = True
            Catch ex As OleDbException
                ValidateQry = False
            Finally
                Try
                    If connection IsNot Nothing Then
                        connection.Dispose()
                    End If
                    If oleCmd IsNot Nothing Then
                        oleCmd.Dispose()
                    End If
                    If dataAdapter IsNot Nothing Then
                        dataAdapter.Dispose()
                    End If

                Catch ex As Exception

                End Try
            End Try
        End Using

        Return ds
    End Function
    ''' <summary>
    ''' Rebuilds the column lists for sheet tabname in workbook s, counts its rows and tries to
    ''' select each column on its own. The Integer 0 returned becomes the String "0". For
    ''' SplitSheetByGroup it does nothing, and the earlier lists stay as they were.
    ''' </summary>
    Public Shared Function LoadGlobalVariables_ReRunTask() As String
        If GFName = "SplitSheetByGroup" Then
        Else
            gCFNum.Clear()
            gCFDate.Clear()
            gCFMoney.Clear()
            gCFStr.Clear()
            gCFAllFields.Clear()
            AvailableSheets.Clear()

            ' Reset here and set to 1 below if any column cannot be selected, so callers can tell
            ' whether the last run found bad columns.
            CheckVal = 0

            Dim ObjCon As New OleDbConnection
            Dim dtDatasets As New DataTable
            Dim dtColumnList As New DataTable

            Try
                Dim dtSheets As DataTable
                ObjCon = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                ObjCon.Open()
                dtSheets = New DataTable()

                dtDatasets = ObjCon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})

                Dim frm As New DumyComboForm
                Dim Sheetindex As Integer

                For i = 0 To dtDatasets.Rows.Count - 1
                    Dim strSheetName As String = dtDatasets.Rows(i)("TABLE_NAME").ToString()
                    frm.ComboBox1.Items.Add(strSheetName)
                Next

                'load columns in sheet to Dt_Cols
                dtColumnList = ObjCon.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname})
                ' If no entry matches tabname, Sheetindex stays 0, and the first schema entry's
                ' TABLE_TYPE decides whether any columns are listed.
                For i = 0 To dtDatasets.Rows.Count - 1
                    If dtDatasets.Rows(i)("TABLE_NAME").ToString() = tabname Then Sheetindex = i
                Next
                For J = 0 To dtColumnList.Rows.Count - 1
                    'availablesheets to store only sheets which has Header and not regular tables
                    If dtDatasets.Rows(Sheetindex)("TABLE_TYPE").ToString() = "TABLE" Then
                        ' The DATA_TYPE code decides which typed list gets the column, and each
                        ' listed column is also added to gCFAllFields in schema order. Select Case
                        ' takes the first matching Case. Codes not listed go into no list, so
                        ' those columns are never tried below.
                        Select Case dtColumnList.Rows(J)("DATA_TYPE")
                            Case 3, 4, 2, 14, 5, 131, 16, 21, 19, 18, 17, 20
                                gCFNum.Add(dtColumnList.Rows(J)("COLUMN_NAME").ToString)
                                gCFAllFields.Add(dtColumnList.Rows(J)("COLUMN_NAME").ToString)
                            Case 130, 201, 129, 202
                                gCFStr.Add(dtColumnList.Rows(J)("COLUMN_NAME").ToString)
                                gCFAllFields.Add(dtColumnList.Rows(J)("COLUMN_NAME").ToString)
                            Case 7, 133, 135, 131
                                gCFDate.Add(dtColumnList.Rows(J)("COLUMN_NAME").ToString)
                                gCFAllFields.Add(dtColumnList.Rows(J)("COLUMN_NAME").ToString)
                            Case 6
                                gCFMoney.Add(dtColumnList.Rows(J)("COLUMN_NAME").ToString)
                                gCFAllFields.Add(dtColumnList.Rows(J)("COLUMN_NAME").ToString)
                        End Select
                    End If
                Next J
                ObjCon.Close()

                ' Cleared only when the schema pass succeeds. After an exception the lists may be
                ' partly filled and gCFOrderFields is left as it was.
                gCFOrderFields.Clear()
            Catch ex As Exception
                ObjCon.Close()
            End Try

            ' This second connection is opened outside any Try, so a missing workbook raises to
            ' the caller here.
            ObjCon = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            ObjCon.Open()

            ' gCFTotalRows gets the count as text from the last row read. Any error sets it to 0.
            Dim strQuery As String = "select count(*) from [" & tabname & "]"
            Dim oledbCommand As New OleDbCommand(strQuery, ObjCon)
            oledbCommand.CommandType = CommandType.Text
            Dim oSQLReader As OleDbDataReader
            Try
                oSQLReader = oledbCommand.ExecuteReader
                While oSQLReader.Read()
                    gCFTotalRows = oSQLReader.Item(0).ToString()
                End While
            Catch ex As Exception
                gCFTotalRows = 0
            End Try

            Dim ErrorFields As New ArrayList

            ' Each column is selected alone so that a bad column fails by itself. For example, if
            ' column Price can't be selected, "[Price]" is recorded and CheckVal becomes 1, and
            ' the other columns are still tried.
            For count As Integer = 0 To gCFAllFields.Count - 1
                Try
                    Dim qry As String = "Select [" & gCFAllFields.Item(count).ToString & "] from [" & tabname & "]"
                    Dim oledbCommandVal As New OleDbCommand(qry, ObjCon)
                    oledbCommandVal.CommandType = CommandType.Text
                    Dim oSQLReaderval As OleDbDataReader = oledbCommandVal.ExecuteReader
                Catch ex As Exception
                    ErrorFields.Add("[" & gCFAllFields.Item(count).ToString & "]")
                    CheckVal = 1
                End Try
            Next count
            ObjCon.Close()

            If ErrorFields.Count < 1 Then
            Else
                ' Rows are set by index, not added, so the grid on Frm_ErrorFields must already
                ' have at least as many rows as there are entries in ErrorFields.
                Dim ErrorShowForm As New Frm_ErrorFields
                For count As Integer = 0 To ErrorFields.Count - 1
                    ErrorShowForm.DGV_Errorfld.Rows(count).Cells(0).Value = ErrorFields(count).ToString
                Next
                ErrorShowForm.ShowDialog()
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Loads panel status flags and uses the first three to show or hide three ribbon groups: "1"
    ''' shows a group and any other value hides it. The outer Catch swallows everything. If fewer
    ''' than three entries exist, the groups before the failing index are still set.
    ''' </summary>
    Public Shared Sub TCAAT_PanelEnableDisable()
        Try
            Dim ConnTCA_Panel As New OleDbConnection
            Dim Comm_TCAPanel As New OleDbCommand
            TC_PanelStatus_Arry = New ArrayList

            ConnTCA_Panel = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            ConnTCA_Panel.Open()
            Try
                Dim SQ_Qu As String
                Dim DR_TCA_Panel As OleDbDataReader

                ' Sorting by Sc_No fixes the positions: entry 0 drives the export group, 1 the
                ' import group and 2 the conversion tool group.
                SQ_Qu = "Select [Panel_Name],[Panel_Status] From [TCAATPanel_Details] order by [Sc_No]"
                Comm_TCAPanel = New OleDbCommand(SQ_Qu, ConnTCA_Panel)
                DR_TCA_Panel = Comm_TCAPanel.ExecuteReader
                While DR_TCA_Panel.Read
                    TC_PanelStatus_Arry.Add(DR_TCA_Panel.Item(1))
                End While

                DR_TCA_Panel.Close()
                Comm_TCAPanel.Cancel()
                ConnTCA_Panel.Close()
            Catch ex As Exception
                ' If the database read fails, ten registry values are read instead, in the same
                ' positions. A missing value adds Nothing, which does not equal "1", so that group
                ' is hidden.
                ConnTCA_Panel.Close()
                Dim REGPATH As String
                REGPATH = "MicrosoftWave3XL\\JavaVM"
                Dim Key As Microsoft.Win32.RegistryKey
                Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software", False)
                Key = Key.CreateSubKey(REGPATH)

                TC_PanelStatus_Arry.Add(Key.GetValue("gReP1"))
                TC_PanelStatus_Arry.Add(Key.GetValue("gReP2"))
                TC_PanelStatus_Arry.Add(Key.GetValue("gReP3"))
                TC_PanelStatus_Arry.Add(Key.GetValue("gReP4"))
                TC_PanelStatus_Arry.Add(Key.GetValue("gReP5"))
                TC_PanelStatus_Arry.Add(Key.GetValue("gReP6"))
                TC_PanelStatus_Arry.Add(Key.GetValue("gReP7"))
                TC_PanelStatus_Arry.Add(Key.GetValue("gReP8"))
                TC_PanelStatus_Arry.Add(Key.GetValue("gReP9"))
                TC_PanelStatus_Arry.Add(Key.GetValue("gReP10"))
            End Try

            If TC_PanelStatus_Arry.Item(0) = "1" Then
                Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
            Else
                Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
            End If
            If TC_PanelStatus_Arry.Item(1) = "1" Then
                Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
            Else
                Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
            End If
            If TC_PanelStatus_Arry.Item(2) = "1" Then
                Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
            Else
                Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Replaces AutoOpenWorkbooks with the FilePath column (aliased Places) of every
    ''' AutoOpenWorkbook row. The Auto Open status column is selected but not used as a filter. On
    ''' any failure the list stays empty, or holds the rows read before the error.
    ''' </summary>
    Public Shared Sub LoadAutoOpenWorkbooks()
        Try
            Dim ConnLoadAutoOpen As New OleDbConnection
            Dim Comm_LoadAutoOpen As New OleDbCommand
            AutoOpenWorkbooks = New ArrayList

            ConnLoadAutoOpen = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            ConnLoadAutoOpen.Open()

            Try
                Dim SQ_Qu As String
                Dim DR_LoadAutoOpen As OleDbDataReader

                SQ_Qu = "Select [FileName] as [Workbooks], [FilePath] as [Places], [AutoOpenStatus] as [Auto Open] from AutoOpenWorkbook"
                Comm_LoadAutoOpen = New OleDbCommand(SQ_Qu, ConnLoadAutoOpen)
                DR_LoadAutoOpen = Comm_LoadAutoOpen.ExecuteReader

                While DR_LoadAutoOpen.Read
                    AutoOpenWorkbooks.Add(DR_LoadAutoOpen.Item(1))
                End While

                DR_LoadAutoOpen.Close()
                Comm_LoadAutoOpen.Cancel()
                ConnLoadAutoOpen.Close()

            Catch ex As Exception
                ConnLoadAutoOpen.Close()
            End Try
        Catch ex As Exception

        End Try

    End Sub
    '---------------------------------------------------------------------------
    ''' <summary>
    ''' This always returns CRM_Connection_String, which must be set before any CRM call.
    ''' </summary>
    Private Shared Function GetConnectionString_CRM() As String
        Dim str As String
        str = Nothing
        If str = Nothing Then
            str = CRM_Connection_String
        End If
        Return str
    End Function
    ''' <summary>
    ''' A new SqlConnection is created on each call, so its state is Closed and the Open branch
    ''' runs. The previous SQLDBConn object is replaced.
    ''' </summary>
    Private Shared Sub OpengREConnString_CRM()
        gWinUn_CRM = "CrmUser"
        gWinPwd_CRM = "<password>"
        SQLDBConn = New SqlClient.SqlConnection
        SQLDBConn.ConnectionString = GetConnectionString_CRM()
        If SQLDBConn.State = ConnectionState.Open Then
            SQLDBConn.Close()
            SQLDBConn.Open()
        ElseIf SQLDBConn.State = ConnectionState.Closed Then
            SQLDBConn.Open()
        End If
    End Sub
    ''' <summary>
    ''' Sets SQLDBConn to a new, unopened connection built from the same connection string.
    ''' </summary>
    Private Shared Sub ClosegREConnString_CRM()
        SQLDBConn = New SqlClient.SqlConnection
        SQLDBConn.ConnectionString = GetConnectionString_CRM()
        If SQLDBConn.State = ConnectionState.Open Then
            SQLDBConn.Close()
        End If
    End Sub
    ''' <summary>
    ''' Looks up an active row for the given serial number and product in the serial key table. If
    ''' one is found, it copies fourteen machine registry values, together with that row's licence
    ''' fields, into a recover-format table and a track table. When no row matches, nothing is
    ''' written. All errors are swallowed, so callers get no signal of failure.
    ''' </summary>
    Public Shared Sub UpdateLicToCheckFormatSystem(Text16DigitSerialNumber)
        Dim Qry_GetSttus As String = Nothing
        Try
            OpengREConnString_CRM()

            Dim customer_ID As String = Nothing
            Dim rowcount As Integer = 0
            Dim Cust_ID, Generated_SerialNo, SerialNo_NumericKey, No_Of_Days_License As String
            Cust_ID = Nothing
            Generated_SerialNo = Nothing
            SerialNo_NumericKey = Nothing
            No_Of_Days_License = Nothing

            Qry_GetSttus = "Select [Cust_ID],[Generated_SerialNo],[SerialNo_NumericKey],[No_Of_Days_License] from [wincaatc_CRM].[dbo].[SerialNoKey_MST] " & _
                " where [Generated_SerialNo]=@SerialNo " & _
                " and [Activation_status]=1 and [Product_Name]='eCAAT'"
            SQLCmd = New SqlClient.SqlCommand(Qry_GetSttus, SQLDBConn)
            ' Convert.ToString turns a Nothing argument into an empty string, which then matches
            ' no serial.
            SQLCmd.Parameters.AddWithValue("@SerialNo", Convert.ToString(Text16DigitSerialNumber))
            SQLDr = SQLCmd.ExecuteReader()
            ' If several rows match, rowcount counts them all but the fields keep the last row's
            ' values.
            While SQLDr.Read
                rowcount = rowcount + 1
                Cust_ID = SQLDr.Item(0)
                Generated_SerialNo = SQLDr.Item(1)
                SerialNo_NumericKey = SQLDr.Item(2)
                No_Of_Days_License = SQLDr.Item(3)
            End While
            SQLDr.Close()
            SQLCmd.Cancel()

            If (rowcount = 0) Then
                Exit Sub
            Else
                Qry_GetSttus = Nothing

                Dim REGPATH_Cust_PlugIn_Deactivate As String
                REGPATH_Cust_PlugIn_Deactivate = "MicrosoftWave3XL\\Java"
                Dim OFID_Lic_Row As String = Nothing
                Dim MFID_Lic_Row As String = Nothing
                Dim YFID_Lic_Row As String = Nothing
                Dim USERID_Lic_Row As String = Nothing
                Dim LOCALPATH_Lic_Row As String = Nothing
                Dim COMPID_Lic_Row As String = Nothing
                Dim YAHOO_Lic_Row As String = Nothing
                Dim UUID_Lic_Row As String = Nothing
                Dim FUID_Lic_Row As String = Nothing
                Dim RFID_Lic_Row As String = Nothing
                Dim Digit16_Lic_Row As String = Nothing
                Dim Guid_Lic_Row As String = Nothing
                Dim OperatingSystem_Lic_Row As String = Nothing
                Dim UserSettings_Lic_Row As String = Nothing
                Try
                    Dim Key_Lic_Row As Microsoft.Win32.RegistryKey
                    ' If the key is missing, OpenSubKey returns Nothing, the next GetValue throws,
                    ' and the inner Catch skips both inserts.
                    Key_Lic_Row = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\" + REGPATH_Cust_PlugIn_Deactivate, True)
                    ' GetValue returns "0" for any value name that is absent under the key.
                    OFID_Lic_Row = Key_Lic_Row.GetValue("OFID", "0")
                    MFID_Lic_Row = Key_Lic_Row.GetValue("MFID", "0")
                    YFID_Lic_Row = Key_Lic_Row.GetValue("YFID", "0")
                    USERID_Lic_Row = Key_Lic_Row.GetValue("USERID", "0")
                    LOCALPATH_Lic_Row = Key_Lic_Row.GetValue("LOCALPATH", "0")
                    COMPID_Lic_Row = Key_Lic_Row.GetValue("COMPID", "0")
                    YAHOO_Lic_Row = Key_Lic_Row.GetValue("YAHOO", "0")
                    UUID_Lic_Row = Key_Lic_Row.GetValue("UUID", "0")
                    FUID_Lic_Row = Key_Lic_Row.GetValue("FUID", "0")
                    RFID_Lic_Row = Key_Lic_Row.GetValue("RFID", "0")
                    Digit16_Lic_Row = Key_Lic_Row.GetValue("Digit16", "0")
                    Guid_Lic_Row = Key_Lic_Row.GetValue("Guid", "0")
                    OperatingSystem_Lic_Row = Key_Lic_Row.GetValue("OperatingSystem", "0")
                    UserSettings_Lic_Row = Key_Lic_Row.GetValue("UserSettings", "0")

                    ' Both dates come from the server's getdate(). The row is written with
                    ' Activation_Status '1' and Archive_Status 0, and NDigit16 takes
                    ' Generated_SerialNo while NSerialNo takes SerialNo_NumericKey.
                    Qry_GetSttus = "Insert into PrisarexCRM.[WINCAAT_License_Recover_Format] ([OFID],[MFID],[YFID],[USERID],[LOCALPATH]," & _
                                    "[COMPID],[YAHOO],[UUID],[FUID],[RFID],[DIGIT16],[GUID],[OperatingSystem],[UserSettings],[NDigit16],[NSerialNo]," & _
                                    "[NNumberOfDaysLic],[Cust_ID],[Product_Name],[Install_Date],[FormatActivated_Date]," & _
                                    "[Activation_Status],[Archive_Status]) Values (@OFID,@MFID,@YFID,@USERID,@LOCALPATH," & _
                                    "@COMPID,@YAHOO,@UUID,@FUID,@RFID,@DIGIT16,@GUID,@OperatingSystem,@UserSettings,@NDigit16,@NSerialNo," & _
                                    "@NNumberOfDaysLic,@Cust_ID,'eCAAT',getdate(),getdate(),'1',0)"

                    SQLCmd = New SqlClient.SqlCommand(Qry_GetSttus, SQLDBConn)
                    SQLCmd.Parameters.AddWithValue("@OFID", OFID_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@MFID", MFID_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@YFID", YFID_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@USERID", USERID_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@LOCALPATH", LOCALPATH_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@COMPID", COMPID_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@YAHOO", YAHOO_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@UUID", UUID_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@FUID", FUID_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@RFID", RFID_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@DIGIT16", Digit16_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@GUID", Guid_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@OperatingSystem", OperatingSystem_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@UserSettings", UserSettings_Lic_Row)
                    SQLCmd.Parameters.AddWithValue("@NDigit16", Generated_SerialNo)
                    SQLCmd.Parameters.AddWithValue("@NSerialNo", SerialNo_NumericKey)
                    SQLCmd.Parameters.AddWithValue("@NNumberOfDaysLic", No_Of_Days_License)
                    SQLCmd.Parameters.AddWithValue("@Cust_ID", Cust_ID)
                    SQLCmd.ExecuteNonQuery()
                    SQLCmd.Cancel()
                    EndProgressBar()

                    'Insert into Format Serial Number Track
                    Qry_GetSttus = "INSERT INTO PrisarexCRM.[WINCAAT_License_Recover_Format_Track] ([NDigit16],[NSerialNo]," & _
                                    "[NNumberOfDaysLic],[Cust_ID],[Product_Name],[Install_Date],[FormatActivated_Date]," & _
                                    "[Activation_Status],[Archive_Status]) Values (@NDigit16,@NSerialNo," & _
                                    "@NNumberOfDaysLic,@Cust_ID,'eCAAT',getdate(),getdate(),'1',0)"
                    SQLCmd = New SqlClient.SqlCommand(Qry_GetSttus, SQLDBConn)
                    SQLCmd.Parameters.AddWithValue("@NDigit16", Generated_SerialNo)
                    SQLCmd.Parameters.AddWithValue("@NSerialNo", SerialNo_NumericKey)
                    SQLCmd.Parameters.AddWithValue("@NNumberOfDaysLic", No_Of_Days_License)
                    SQLCmd.Parameters.AddWithValue("@Cust_ID", Cust_ID)
                    SQLCmd.ExecuteNonQuery()
                    EndProgressBar()

                    ClosegREConnString_CRM()
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class
