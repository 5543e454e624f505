' Prepares the local environment for the Excel add-in each time this form's background worker
' runs: stale files and old application-version folders are removed, two Access databases under
' the common application data folder are created or upgraded, lookup rows and registry flags are
' seeded, and the user's Excel ribbon customization files are edited. Control passes from
' Start_Up_Process_with_Initial_Step to the worker's DoWork handler, which calls
' Start_Up_Process_when_Excel_Loads. That function sets the shared pfFolderPath field first and
' then calls the database builders, which build their paths from it. Schema work follows an
' attempt-and-recover pattern: each CREATE TABLE runs in its own Try, and when the table already
' exists the catch either does nothing or issues ALTER TABLE statements that add newer columns.
' Nearly every step swallows its own exceptions, so one failure does not stop the next step, and
' the form closes itself when the worker finishes.
Imports System.Text
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Security.AccessControl
''' <summary>
''' The form's visible job is limited to staying open while the startup pass runs on
''' BackgroundWorker1 and closing when that pass completes.
''' </summary>
Public Class Frm_Start_up_Events

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Start_Up_Process_with_Initial_Step used to execute the background worker.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Start_Up_Process_with_Initial_Step()
        ' Entry point for the startup work. The IsBusy check is needed because RunWorkerAsync
        ' throws InvalidOperationException when it is called on a worker that is still running; a
        ' second call during a pass shows a warning instead and leaves the running pass untouched.
        ' Only errors raised while starting the worker reach the catch below; errors inside the
        ' work itself are handled inside the worker's own code.
        Try
            ' Start the background worker if it's not already running
            If Not BackgroundWorker1.IsBusy Then
                ' RunWorkerAsync returns at once. DoWork then runs on a thread-pool thread, and
                ' when it ends RunWorkerCompleted is raised, which closes this form. Because the
                ' file and database work runs off the calling thread, the caller is not blocked
                ' while it runs.
                BackgroundWorker1.RunWorkerAsync()
            Else
                ' Handle the case when the background worker is already running
                MessageBox.Show("The background process is already running.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            ' Handle any exceptions that occur during the execution of Start_Up_Process_with_Initial_Step
            MessageBox.Show("An error occurred while starting the process: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Runs on the worker thread. The function's return value is ignored and e.Result is left
    ''' unset. Because that function catches its own exceptions, DoWork normally ends without an
    ''' error, so RunWorkerCompleted receives e.Error as Nothing.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        '###########Background worker used to escalte the heavy operation which is going to run in the background while the execution will happen further.  (Begin)##############
        'Initial Waiting Step
        Call Start_Up_Process_when_Excel_Loads()
    End Sub

    ''' <summary>
    ''' DoWork never calls ReportProgress, so this handler has no work to do.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
    End Sub

    ''' <summary>
    ''' Closes the startup form once the background pass ends, whatever the outcome. The handler
    ''' does not inspect e.Error or e.Cancelled, so success and failure look the same to the user.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            Me.Close()
        Catch ex As Exception
            Me.Close()
        End Try
    End Sub





    ''' <summary>
    ''' Start_Up_Process_when_Excel_Loads added to delete old files after the version update.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Start_Up_Process_when_Excel_Loads() As Object
        ' Runs the whole startup sequence in a fixed order: file cleanup, the main database
        ' builder, the tree database builder, OrgNameDetails, removal of older version folders,
        ' pruning of undo files, and the ribbon-file edit. Each block has its own Try with an
        ' empty or recovering catch, so a failure in one block is skipped silently and the next
        ' block still runs. The outer Try only catches what escapes those blocks. The result is
        ' always 0, returned as Object, and DoWork discards it.
        Try
            ' pfFolderPath is shared with the two database builders below, which build every path
            ' from it, so it must be assigned before they are called. Several later blocks use a
            ' literal C:\ProgramData path instead. Those blocks refer to the same folder only when
            ' CommonApplicationData resolves to that location.
            pfFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Try
                ' The settings file is removed on every start when it is present. A delete that
                ' fails, for example because the file is locked or access is denied, is ignored by
                ' the empty catch, and startup continues.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Scpath.ini") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\Scpath.ini")
                End If
            Catch myException As Exception
            End Try
            Dim g_connection As String
            g_connection = GetConnectionStringTree()
            Try
                ' The help-file path is published through TCAAT_gReHelpFile only when the compiled
                ' help file is present. Otherwise the field is set to Nothing, so code that reads
                ' it can test for Nothing before trying to open help.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\TCAAT.chm") Then
                    TCAAT_gReHelpFile = pfFolderPath & "\PRISAREX\T_CAAT\TCAAT.chm"
                Else
                    TCAAT_gReHelpFile = Nothing
                End If
            Catch myException As Exception
            End Try
            Try
                ' Like the settings file above, the auto-load text file is deleted on each start
                ' when found, and any failure to delete it is ignored.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\CMPAutoLoad.TXT") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\CMPAutoLoad.TXT")
                End If
            Catch myException As Exception
            End Try
            'Batch file used to hide the software
            Try


                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\WinCAAT_Enable_Disable_Software.bat") Then
                Else
                End If

            Catch myException As Exception
            End Try
            If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Enable_Disable_WinCAAT_Software.xlsm") Then
            Else
            End If
            ' The order of these three calls matters. The main builder first renames any packaged
            ' .prk database files to .mdb. When the tree builder then checks whether its .mdb
            ' exists, a shipped tree database therefore counts as existing and is only hidden, not
            ' created. OrgNameDetails runs after both databases have been prepared.
            Call Create_Prisarex_Prk_Database_And_Related_Functions_To_Be_Loaded()
            Call Create_Tree_DB_file_And_Create_Folders_in_ProgramDATA()
            Call OrgNameDetails()

            'Delete old files from ProgramData startup
            Try
                Dim versionnumber As String = Nothing
                versionnumber = myVersion
                versionnumber = versionnumber.Replace(".", "_")
                ' Older application-version folders are found here. Each subfolder's path has the
                ' fixed prefix stripped and its underscores turned into dots, and the result is
                ' compared with myVersion. Only folders whose names parse as a Version lower than
                ' the current one are collected. The current version, newer versions and folders
                ' whose names do not parse are all kept.
                Dim AppfilesPath As String = "C:\ProgramData\PRISAREX\T_CAAT\Application Files\"
                Dim al As ArrayList = New ArrayList()
                If System.IO.Directory.Exists(AppfilesPath) = True Then
                    For Each Dir As String In System.IO.Directory.GetDirectories(AppfilesPath)
                        Dim temp As String = Dir
                        Dim temVersion As String = ""
                        temVersion = myVersion
                        temp = temp.Replace("C:\ProgramData\PRISAREX\T_CAAT\Application Files\T_CAAT", "")
                        temp = temp.Replace("_", ".")
                        Dim curVer As Version = Nothing
                        Dim dirVer As Version = Nothing
                        If Version.TryParse(temVersion, curVer) AndAlso Version.TryParse(temp, dirVer) AndAlso curVer > dirVer Then
                            'Old file will be remove to the arraylist.
                            al.Add(Dir)
                        End If
                    Next
                End If
                ' Each collected folder is deleted from the inside out: files in the ar-SA and
                ' hi-IN subfolders first, then the folder's own files, then every remaining
                ' subfolder recursively, and finally the folder itself. Each stage has its own
                ' Try. A missing language subfolder makes GetFiles throw
                ' DirectoryNotFoundException, which only skips that stage. When the list is empty,
                ' the loop body never runs.
                For i = 0 To al.Count - 1
                    If System.IO.Directory.Exists(al(i).ToString) Then
                        Try
                            Dim lstfiles() As String = System.IO.Directory.GetFiles(al(i).ToString() & "\ar-SA")
                            For Each stfile As String In lstfiles
                                System.IO.File.Delete(stfile)
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            Dim lstfiles() As String = System.IO.Directory.GetFiles(al(i).ToString() & "\hi-IN")
                            For Each stfile As String In lstfiles
                                System.IO.File.Delete(stfile)
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' GetFiles with the trailing backslash still lists only the files
                            ' directly inside the version folder. Files in its subfolders are
                            ' handled by the recursive stage that follows.
                            Dim lstfiles() As String = System.IO.Directory.GetFiles(al(i).ToString() & "\")
                            For Each stfile As String In lstfiles
                                System.IO.File.Delete(stfile)
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' Directory.Delete with True removes each subfolder together with all
                            ' of its contents, which also covers any language folders other than
                            ' the two emptied above.
                            Dim lstDirs() As String = System.IO.Directory.GetDirectories(al(i).ToString() & "\")
                            For Each stDir As String In lstDirs
                                System.IO.Directory.Delete(stDir, True)
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' The non-recursive Delete succeeds only when the folder is already
                            ' empty, which the stages above arrange. If both this call and the
                            ' retry in the catch throw, the exception leaves the loop and reaches
                            ' the outer catch below, so the remaining collected folders are not
                            ' processed in that run.
                            System.IO.Directory.Delete(al(i).ToString)
                        Catch ex As Exception
                            System.IO.Directory.Delete(al(i).ToString & "\")
                        End Try

                    End If
                Next
            Catch ex As Exception

            End Try


            Try
                ' Undo files are kept per Windows user, under a folder named after
                ' Environment.UserName. When that folder does not exist, GetFiles throws
                ' DirectoryNotFoundException and the empty catch skips pruning.
                Dim dirInfo As New DirectoryInfo("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\UndoFiles")
                ' GetFiles returns only the files directly in the folder, so subfolders and their
                ' contents are never pruned.
                Dim ListofFolder() As FileInfo = dirInfo.GetFiles
                For Each Folders In ListofFolder
                    ' TimeSpan.Days counts whole days and drops the remainder. A file created 7
                    ' days and 23 hours ago gives 7 and is kept, while one created 8 days ago
                    ' gives 8 and is deleted. A file that cannot be deleted throws out of the
                    ' loop, and the files after it go unchecked in that run.
                    If (Now - Folders.CreationTime).Days > 7 Then
                        Folders.Delete()
                    End If
                Next
            Catch ex As Exception

            End Try


            Dim g_line As String = Nothing
            Try
                ' Excel keeps ribbon and quick access toolbar customizations in Excel.officeUI
                ' files. This block edits both the Local and the Roaming copy for the current
                ' user, with paths built from the USERPROFILE environment variable. Each file is
                ' read fully and the reader is closed before a writer reopens the same path,
                ' because the writer truncates the file when it opens it.
                Dim xlFile As String = Environ("USERPROFILE") & "\AppData\Local\Microsoft\Office\Excel.officeUI"
                If System.IO.File.Exists(xlFile) = True Then
                    Dim objReader As New System.IO.StreamReader(xlFile)
                    ' Read entire file
                    Dim g_Filer As String = objReader.ReadToEnd()
                    g_line = g_Filer
                    objReader.Close()
                    ' Contains and Replace here are ordinal and case-sensitive. The replacement
                    ' text does not contain the search text, because of the inserted underscore,
                    ' so after one rewrite the next start finds nothing to replace and leaves the
                    ' file alone. Replace changes every occurrence, including those inside longer
                    ' names that begin with the search text.
                    If g_Filer.Contains("eCAAT") Then
                        g_line = g_line.Replace("eCAAT", "e_CAAT_Tab1_Stat")
                        ' The StreamWriter constructor that takes only a path truncates the
                        ' existing file and writes UTF-8 without a byte order mark. WriteLine
                        ' appends a line break after the text, so each rewrite adds one at the end
                        ' of the file.
                        Dim oWrite As New System.IO.StreamWriter(xlFile)
                        oWrite.WriteLine(g_line)
                        oWrite.Close()
                    End If

                End If
                ' Read Local file path in Roaming ( Excel.OfficeUI ) to check if Office 2007 (eCAAT => e_CAAT_Tab1_Stat) Added/replaced or Not
                Dim xlFileRO As String = Environ("USERPROFILE") & "\AppData\Roaming\Microsoft\Office\Excel.officeUI"
                ' The same check and rewrite are applied to the Roaming copy. g_line is reassigned
                ' from this file before it is used, so nothing from the Local copy carries over.
                If System.IO.File.Exists(xlFileRO) = True Then
                    Dim objReader As New System.IO.StreamReader(xlFileRO)
                    ' Read entire file
                    Dim g_Filer As String = objReader.ReadToEnd()
                    g_line = g_Filer
                    objReader.Close()
                    If g_Filer.Contains("eCAAT") Then
                        g_line = g_line.Replace("eCAAT", "e_CAAT_Tab1_Stat")
                        Dim oWrite As New System.IO.StreamWriter(xlFileRO)
                        oWrite.WriteLine(g_line)
                        oWrite.Close()
                    End If
                End If
            Catch myException As Exception
            End Try
        Catch ex As Exception
            ' Handle any exceptions that occur during initialization
        End Try
        ' The return value is always 0, whatever succeeded or failed above.
        Return 0
    End Function


    ''' <summary>
    ''' SavefromResources to save file in the RC file into folder path.
    ''' </summary>
    ''' <param name="filepath"></param>
    ''' <param name="file"></param>
    ''' <remarks></remarks>
    Sub SavefromResources(ByVal filepath As String, ByVal file As Object)

        ' CType throws InvalidCastException unless file is a Byte array, such as a binary
        ' resource. WriteAllBytes is called with append True, so when filepath already exists the
        ' bytes go after its current content instead of replacing it. A caller that wants a fresh
        ' copy must delete the file first. A missing parent folder makes the call throw, and this
        ' method does not catch that.
        Dim fileBytes As Byte() = CType(file, Byte())
        My.Computer.FileSystem.WriteAllBytes(filepath, fileBytes, True)

    End Sub
    ''' <summary>
    ''' SavefromResources to save batch file in the RC file into folder path.
    ''' </summary>
    ''' <param name="filepath"></param>
    ''' <param name="file"></param>
    ''' <remarks></remarks>
    Sub SavefromResources_BatFile(ByVal filepath As String, ByVal file As Object)
        ' The text variant: file must be a String, such as a text resource, or CType throws.
        ' WriteAllText with append True adds the text at the end of an existing file, so writing
        ' twice to the same path leaves two copies of the content.
        Dim fileBytes As String = CType(file, String)
        My.Computer.FileSystem.WriteAllText(filepath, fileBytes, True)
    End Sub

    ''' <summary>
    ''' proce to create prisarex.prk to prisarex.mdb
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Create_Prisarex_Prk_Database_And_Related_Functions_To_Be_Loaded()
        ' Packaged databases ship with a .prk extension and are turned into .mdb files here,
        ' before anything opens them. GetFiles with *.prk lists only the files directly in the
        ' folder, and the name test is case-sensitive. Example: a path ending in \Tree_DB.prk
        ' becomes \Tree_DB.mdb. File.Move throws IOException when the .mdb already exists. The
        ' empty catch then ends the loop, so any .prk files later in the list stay unrenamed in
        ' that run.
        Try
            Dim Number_Files() As String = Directory.GetFiles(pfFolderPath & "\PRISAREX\T_CAAT", "*.prk")
            Dim Pre_File_Name As String
            For Each f_file As String In Number_Files
                If (f_file.Contains("Prisarex.prk") Or f_file.Contains("Tree_DB.prk")) Then
                    Pre_File_Name = f_file.Replace(".prk", ".mdb")
                    File.Move(f_file, Pre_File_Name)
                End If
            Next
        Catch ex As Exception

        End Try
        Try
            Dim Path_WW As String
            Path_WW = pfFolderPath & "\PRISAREX\T_CAAT"
            ' ADOX.Catalog.Create makes a new empty Access file from a connection string. When the
            ' file already exists, Create throws and the catch below still hides the file. In both
            ' cases ConnStr has already been assigned, and the Open further down relies on that.
            Dim _adoxCat As New ADOX.Catalog

            Dim _oleDbConnection As OleDbConnection
            Dim ConnStr As String = Nothing
            Try

                ' ConnStr must be set before Create runs. When Create throws, the catch does not
                ' set ConnStr, and the shared connection below is built from this value.
                ConnStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path_WW & "\Prisarex.mdb" & ";Jet OLEDB:Database Password=" & ";"
                _adoxCat.Create("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path_WW & "\Prisarex.mdb" & ";Jet OLEDB:Database Password=" & ";")
                Try
                    Dim tmpFile As String = Path_WW & "\Prisarex.mdb"
                    Dim FData As System.IO.FileInfo = New System.IO.FileInfo(tmpFile)
                    ' Assigning Attributes replaces the whole attribute set rather than adding one
                    ' flag. The file ends up with Hidden only, and any ReadOnly or Archive flag it
                    ' had is cleared. A failure to change the attributes is ignored.
                    FData.Attributes = FileAttributes.Hidden
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Try
                    Dim tmpFile As String = Path_WW & "\Prisarex.mdb"
                    Dim FData As System.IO.FileInfo = New System.IO.FileInfo(tmpFile)
                    FData.Attributes = FileAttributes.Hidden
                Catch myException As Exception
                End Try
            End Try

            ' One connection serves every schema step that follows. If Open fails, the exception
            ' goes to the method's outer catch, and none of the tables below are created or
            ' upgraded in that run.
            _oleDbConnection = New OleDbConnection(ConnStr)
            _oleDbConnection.Open()

            '----Creating Journal Report---------
            Try
                ' Every table in this method is created by an unconditional CREATE TABLE. On the
                ' first run the statement succeeds. On later runs the table exists,
                ' ExecuteNonQuery throws, and the catch either does nothing or applies upgrades.
                ' Cancel after the command has completed has nothing to stop. All nine columns
                ' here are declared Not Null, so inserts must supply every one of them.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Journal_Report] ([JobCode] varchar(255) Not Null,[Analysis1] varchar(255) Not Null,[Analysis2] varchar(255) Not Null,[Analysis3] varchar(255) Not Null,[Analysis4] varchar(255) Not Null,[Analysis5] varchar(255) Not Null,[Analysis6] varchar(255) Not Null,[BaseCurrency] varchar(255) Not Null,[CurrencyCode] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try

            '---Creating Menu Favourite for Panel CAAT Enterprise------
            Try
                ' The favourite tables created here and in the next three blocks share one layout
                ' of required panel, menu and function names. Each table keeps the favourites of
                ' one panel family, and an existing table is left untouched.
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCAATEnt_Favourite] ([Panel_Name] varchar(255) Not Null,[Menu_Name] varchar(255) Not Null,[Function_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '---Creating Menu Favourite for Panel CAAT Professional------
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCAATPro_Favourite] ([Panel_Name] varchar(255) Not Null,[Menu_Name] varchar(255) Not Null,[Function_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '---Creating Menu Favourite for Panel CAAT BI------
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCAATBI_Favourite] ([Panel_Name] varchar(255) Not Null,[Menu_Name] varchar(255) Not Null,[Function_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '---Creating Menu Favourite for Panel CAAT Template Script------
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCAATTS_Favourite] ([Panel_Name] varchar(255) Not Null,[Menu_Name] varchar(255) Not Null,[Function_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '---Creating Menu Favourite for Panel T-CAAT------
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [TCAAT_Favourite] ([Panel_Name] varchar(255) Not Null,[Menu_Name] varchar(255) Not Null,[Function_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '---Creating SavedTemplate_Creation---
            Try
                ' Counter(1,1) makes Id an AutoNumber that starts at 1 and steps by 1. Every other
                ' column is declared varchar without a length, and no primary key is declared on
                ' this table.
                Dim _oleDbCommand As New OleDbCommand("Create table ConfigAndSave (Id Counter(1,1) ,SettingsType varchar, CombineColumns varchar,SelectedColumnstoCombine varchar,ColumnDelimiter varchar,NewColumnNameCombinedCol varchar,OtherDelimiter varchar,DeleteColumnYesOrNoCombinedCol varchar,TotalMultipleColumns varchar,SelectedColumnsToAdd varchar,NewColumnNameMultiCollAdd varchar,DeleteColYesNoMultiColAdd varchar,TotalMultipleRows varchar,SumBasedOnColumns varchar,SelectedColumnsToAddRow varchar,DeleteColYesNoMultiRow varchar,DeleteSelectedColumns varchar,SelectedColToDelete varchar,FixDate varchar,SelectedColsToFixDate varchar,RemoveEmptyCols varchar, RemoveEmptyRows varchar,RenameColumns varchar,selectedColToRename varchar);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '----Creating MultipleRerun_SavedtemplateList--
            Try
                ' The template list holds names only. The companion table below records the file,
                ' function, result and time for each template, using Template_Name as the shared
                ' value, but no key links the two tables.
                Dim _oleDbCommand As New OleDbCommand("Create Table [MultipleRerun_SavedtemplateList] ([Template_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating MultipleRerun_Savetemplate--
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [MultipleRerun_Savetemplate] ([Template_Name] varchar(255) Not Null,[FileName] varchar(255) Not Null,[FunctionName] varchar(255) Not Null,[Results] varchar(255) Not Null,[PerformedAt] Datetime);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '----Creating SaveTemplateLogicSelection for eCAAT (To handle the criteria selected logic)--
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [SaveTemplateLogicSelection] ([Template_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating SavedTemplate_Creation for eCAAT, eCAAT Pro, SCAAT---
            Try
                ' Creation fails when the table already exists. In that case the catch adds the
                ' three newest columns to an existing table that lacks them. Each ALTER has its
                ' own Try, so the error for a column that is already present does not stop the
                ' others from being added. A brand-new table gets all three columns from this
                ' CREATE and never reaches the catch.
                Dim _oleDbCommand As New OleDbCommand("Create Table [SavedTemplate_Creation] (Temp_ID counter(1,1),[Template Name] varchar(255) NOT NULL,[Template_Type] varchar(255) NULL, [Template_Heading] varchar(255) NOT NULL,[Performed_Date] datetime NULL,[File_Info] YesNo,[Enterprise_Info] YesNo,[Index_Sheet] YesNo,[Test_Type] varchar(255) NULL,Result_WorkBook_Path varchar(255) NULL,Result_WorkBook_Open_Status YesNo,[TrendLine_Status] YesNo, PRIMARY KEY(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    'Create new column 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [SavedTemplate_Creation] ADD COLUMN Result_WorkBook_Path varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [SavedTemplate_Creation] Add Column [Result_WorkBook_Open_Status] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [SavedTemplate_Creation] Add Column [TrendLine_Status] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
            End Try
            '----Creating Auto_SaveTemplate for eCAAT, eCAAT Pro, SCAAT---
            Try
                ' The foreign key on Temp_ID points at SavedTemplate_Creation, which is why that
                ' table is created earlier in the sequence; the CREATE here fails when the
                ' referenced table does not yet exist. Every row here must carry a Temp_ID that
                ' exists in the parent table.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Auto_SaveTemplate] (Sc_No counter(1,1),[Temp_ID] integer NOT NULL,[Template Name] Memo,[FilePath] Memo,[TblNo] Memo,[ReviewNo] Memo,[TaskNo] Memo,[chkFunc] Memo,[typofFunc] Memo,[FirstFld] Memo,[SecFld] Memo,[MinVal] Memo,[MaxVal] Memo,[IncrVal] Memo,[PeriodType] Memo,[CondtoDisp] Memo,[Actualcond] Memo,[RngFrom] Memo,[RngTo] Memo,[ResultType] Memo,[TblName] Memo,[ActualTblName] Memo,[ActualFuncName] Memo,[TaskDate] datetime NULL,[GroupBy] Memo,[intFld] Memo,[gTopSummaryChk] Memo,[gRESelFld_ToDis] Memo,[gLowerBound] Memo,[gUpperBound] Memo,[Template_FuncName] Memo,[Template_Type] Memo,[Template_Heading] Memo, [T_ID] Memo,[AID] Memo,[Test_ID] Memo,[SavedTemplateName] Memo, PRIMARY KEY(Sc_No),  FOREIGN KEY(Temp_ID) REFERENCES SavedTemplate_Creation(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception
                Try
                    'Create new column 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Auto_SaveTemplate] ADD COLUMN T_ID varchar(255),AID varchar(255),Test_ID varchar(255), [SavedTemplateName] varchar(255) ;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try
            End Try
            '----Creating ECE_Save_TemplateList for eCAAT, eCAAT Pro, T-CAAT---
            Try
                ' When the list table already exists, the catch adds Menu_Name. If the column is
                ' already present, that ALTER fails and its error is ignored too, so repeating
                ' this on every start changes nothing. The detail table below follows the same
                ' pattern.
                Dim _oleDbCommand As New OleDbCommand("Create Table [ECE_Save_TemplateList] ([SavedTemplate] varchar (255) NOT NULL);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [ECE_Save_TemplateList] Add Column [Menu_Name] varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch ex1 As Exception

                End Try
            End Try
            '----Creating ECE_Save_Template for eCAAT, eCAAT Pro, T-CAAT---
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [ECE_Save_Template] ([SavedTemplate] varchar (255) NOT NULL,[Filepath] varchar(255) NOT NULL,[TableName] varchar(255) NULL, [FunctionName] varchar(255) NOT NULL,[Results] varchar(255) NULL,[Performed_Date] datetime NULL);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [ECE_Save_Template] Add Column [Menu_Name] varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch ex1 As Exception

                End Try
            End Try
            '----Creating SCAAT_SaveTemplateLogicSelection for SCAAT (To handle the criteria selected logic)--
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [SCAAT_SaveTemplateLogicSelection] ([Template_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

            Catch ex As Exception

            End Try
            '----Creating Auto_SCAAT_SaveTemplate for SCAAT Save as Template---
            Try
                ' This table has the same layout as the auto-save table above, with the same
                ' foreign key to SavedTemplate_Creation and the same column upgrade in its catch.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Auto_SCAAT_SaveTemplate] (Sc_No counter(1,1),[Temp_ID] integer NOT NULL,[Template Name] Memo,[FilePath] Memo,[TblNo] Memo,[ReviewNo] Memo,[TaskNo] Memo,[chkFunc] Memo,[typofFunc] Memo,[FirstFld] Memo,[SecFld] Memo,[MinVal] Memo,[MaxVal] Memo,[IncrVal] Memo,[PeriodType] Memo,[CondtoDisp] Memo,[Actualcond] Memo,[RngFrom] Memo,[RngTo] Memo,[ResultType] Memo,[TblName] Memo,[ActualTblName] Memo,[ActualFuncName] Memo,[TaskDate] datetime NULL,[GroupBy] Memo,[intFld] Memo,[gTopSummaryChk] Memo,[gRESelFld_ToDis] Memo,[gLowerBound] Memo,[gUpperBound] Memo,[Template_FuncName] Memo,[Template_Type] Memo,[Template_Heading] Memo, [T_ID] Memo,[AID] Memo,[Test_ID] Memo,[SavedTemplateName] Memo, PRIMARY KEY(Sc_No),  FOREIGN KEY(Temp_ID) REFERENCES SavedTemplate_Creation(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

            Catch ex As Exception
                Try
                    'Create new column 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Auto_SCAAT_SaveTemplate] ADD COLUMN T_ID varchar(255),AID varchar(255),Test_ID varchar(255), [SavedTemplateName] varchar(255) ;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try

            End Try


            '----Creating SC_Save_TemplateList for SCAAT---
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [SC_Save_TemplateList] ([SavedTemplate] varchar (255) NOT NULL,[Menu_Name] varchar(255));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating SC_Save_Template for SCAAT---
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [SC_Save_Template] ([SavedTemplate] varchar (255) NOT NULL,[Filepath] varchar(255) NOT NULL,[TableName] varchar(255) NULL, [FunctionName] varchar(255) NOT NULL,[Results] varchar(255) NULL,[Performed_Date] datetime NULL,[Menu_Name] varchar(255));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating TC_SaveTemplateLogicSelection for T-CAAT (To handle the criteria selected logic)--
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [TC_SaveTemplateLogicSelection] ([Template_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating TC_Template_Creation for T-CAAT Save as Template---
            Try
                ' This is the parent of the two tables below that reference its Temp_ID. It must
                ' be created before them, or their foreign keys cannot resolve.
                Dim _oleDbCommand As New OleDbCommand("Create Table [TCT_Template_Creation] (Temp_ID counter(1,1),[Template_Name] varchar(255) NOT NULL,[Template_Type] varchar(255) NULL, [Template_Heading] varchar(255) NOT NULL,[Performed_Date] datetime NULL,[File_Info] YesNo,[Enterprise_Info] YesNo,[Index_Sheet] YesNo,[Test_Type] varchar(255) NULL,Result_WorkBook_Path varchar(255) NULL,Result_WorkBook_Open_Status YesNo, PRIMARY KEY(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating TC_Auto_SaveTemplate for T-CAAT Save as Template---
            Try
                ' Despite the shared column name, Temp_ID here is this table's own AutoNumber key.
                ' The link to the parent row is TCT_Temp_ID.
                Dim _oleDbCommand As New OleDbCommand("Create Table [TC_Auto_SaveTemplate] (Temp_ID counter(1,1),[Function_Name] Memo,[CompanyName] Memo,[Query_SOAP_Req] Memo,[Cond] Memo,[CheckOptions] Memo,[MonthWise] Memo,[IncrVal] Memo,[VchType] Memo,[Task_Date] Datetime NULL,[StartDate] Memo, [EndDate] Memo,[TCT_Temp_ID] integer NOT NULL,[CompanyNumber] Memo, PRIMARY KEY(Temp_ID),FOREIGN KEY(TCT_Temp_ID) REFERENCES TCT_Template_Creation(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    'Create new column 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [TC_Auto_SaveTemplate] ADD COLUMN [SavedTemplateName] varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try
            End Try
            '----Creating TC_Save_TemplateList for T-CAAT (To Handle the saved template for T-CAAT)--
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [TC_Save_TemplateList] ([SavedTemplate] varchar (255) Not Null,[Menu_Name] varchar(255) Not Null);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating TC_Save_Template for T-CAAT Save as Template---
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [TC_Save_Template] ([SavedTemplate] varchar (255) NOT NULL,[FunctionName] varchar(255) NOT NULL,[CompanyName] varchar(255) NULL, [SelectOptions] varchar(255) NOT NULL,[Task_Date] datetime NULL,[Menu_Name] varchar(255));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----To resolve Savedtemplate under by Criteria----
            Try
                ' A data fix that runs on every start: rows labelled 'By Menu' are relabelled 'By
                ' Criteria'. After the first run no rows match, so later runs update nothing. If
                ' the table does not exist, the error is ignored.
                Dim _oleDbCommand As New OleDbCommand("Update [SavedTemplate_Creation] set [Template_Type]='By Criteria' Where  [Template_Type]='By Menu' ", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '----Creating Tallylocations for T-CAAT (To map the tally pro path)--
            Try
                ' Autoincrement is accepted by Jet as an AutoNumber type, so id numbers the rows
                ' from 1. The two location columns are unsized text.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Tallylocations] (id Autoincrement,[Tallyloc] Varchar,[DataLoc] Varchar);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '----Creating TCT_WorkNBackground for T-CAAT Transfer to Cloud---
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [TCT_WorkNBackground] (Temp_ID counter(1,1),[TCT_Temp] Memo, [Function_Name] Memo,[Condition] Memo, [Task_Date] Datetime NULL, PRIMARY KEY(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            Try
                ' This table copies the layout of the auto-save table above it, including the
                ' foreign key to TCT_Template_Creation. Its catch adds CompanyNumber to an
                ' existing copy of the table that lacks it.
                Dim _oleDbCommand As New OleDbCommand("Create Table [TCAAT_MultiThread] (Temp_ID counter(1,1),[Function_Name] Memo,[CompanyName] Memo,[Query_SOAP_Req] Memo,[Cond] Memo,[CheckOptions] Memo,[MonthWise] Memo,[IncrVal] Memo,[VchType] Memo,[Task_Date] Datetime NULL,[StartDate] Memo, [EndDate] Memo,[TCT_Temp_ID] integer NOT NULL,[CompanyNumber] Memo, PRIMARY KEY(Temp_ID),FOREIGN KEY(TCT_Temp_ID) REFERENCES TCT_Template_Creation(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    'Create new column 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [TCAAT_MultiThread] ADD COLUMN [CompanyNumber] Memo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try
            End Try
            '----Creating TCAAT_Act_Log for T-CAAT (Activity log will be added here)--
            Try
                ' When the activity log table already exists, the catch adds the workbook name,
                ' worksheet name and file path columns in one ALTER statement. If that statement
                ' fails, its error is ignored.
                Dim _oleDbCommand As New OleDbCommand("Create table TCAAT_Act_Log(TblNo Memo,CompanyName Memo,Qry_SOAP Memo,TaskDate Datetime);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception
                Try
                    'Create new column
                    Dim _oleDbCommand As New OleDbCommand("Alter Table TCAAT_Act_Log ADD WorkbookName varchar(255),WorkSheetName varchar(255),FilePath varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try

            End Try
            '----Creating TCAAT_ReRunMst for T-CAAT (Rerun master will be stored here)--
            Try
                ' When the rerun table already exists, the catch adds ActualFuncName. An error
                ' because the column is already present is ignored. The rerun master table that
                ' follows uses the same pattern to add ActualFunctionName.
                Dim _oleDbCommand As New OleDbCommand("Create table TCAAT_ReRunMst(TblNo Memo,CompanyName Memo,Qry_SOAP Memo,TaskDate Datetime);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    'Create new column 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [TCAAT_ReRunMst] ADD COLUMN [ActualFuncName] varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
            End Try
            '----Creating ReRunMst for eCAAT (This is used as a backend table for re-run popup windows to get create and stored the master details of tables which sre used for eCAAT and eCAAT Pro rerun process)--
            Try
                Dim _oleDbCommand As New OleDbCommand("Create table ReRunMst(FilePath Memo,TblNo text(255),ReviewNo Memo,TaskNo Memo,chkFunc Memo,typofFunc Memo,FirstFld Memo,SecFld Memo,MinVal Memo,MaxVal Memo,IncrVal Memo,PeriodType Memo,CondtoDisp Memo,Actualcond Memo,RngFrom Memo,RngTo Memo,ResultType Memo,TblName Memo,ActualTblName Memo,ActualFuncName Memo,TaskDate Datetime,GroupBy Memo,intFld Memo,gTopSummaryChk Memo,gRESelFld_ToDis Memo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [ReRunMst] ADD COLUMN [ActualFunctionName] varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try

            End Try
            '----Creating eCAATActLog for eCAAT (This is used as a backend table for re-run popup windows to get create and stored the master details of tables which sre used for eCAAT and eCAAT Pro rerun process)--
            Try
                ' The activity-log and snapshot tables in this and the next two blocks are only
                ' created. An existing copy is never altered, so column changes to them take
                ' effect only in new databases.
                Dim _oleDbCommand As New OleDbCommand("Create table eCAATActLog(FunctionName Memo,WorksheetName Memo,WorkbookName Memo,Filepath Memo,PerformedAt Datetime);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating SnapShotDetails for eCAAT for Table Snapshot creation

            Try
                Dim _oleDbCommand As New OleDbCommand("Create table [SnapShotDetails] (SnapShotName Memo,PerformedAt Datetime,FilePath Memo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating SnapShotFolderLocation for eCAAT for Table Snapshot creation

            Try
                Dim _oleDbCommand As New OleDbCommand("Create table [SnapShotSaveLocation] (SaveLocation Memo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating Organization_Details for eCAAT and T-CAAT----
            Try
                ' sc_no is an AutoNumber, but no primary key is declared on it. Active_Status is a
                ' YesNo flag stored as a Jet boolean.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Organization_Details] (sc_no counter(1,1),[Company_Name] text (255),[address] Memo,[city] text(255), [State] text(255),[Pincode] text(255),[email_address] text(255),[phone_no] text(255),[fax] text(255),[contact_person] text(255),[Active_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

            Catch ex As Exception

            End Try

            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [Assignment_Details] (Assign_Id counter(1,1),[Company_Name] text (255),[Assignment_Name] text (255),[Client_Name] text (255),[Assignment_Objective] Memo,[Start_Date] datetime NULL, [End_Date] datetime NULL);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

            Catch ex As Exception

            End Try
            ' Assignment_ID is required, but it is not declared as a foreign key, so the database
            ' does not check that a team row points at an existing assignment.
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [Assignment_Team] (Team_Id counter(1,1),[Assignment_ID] integer NOT NULL,[User_Name] text (255),[Role] text (255));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

            Catch ex As Exception

            End Try

            '----Creating Template_Creation for eCAAT, eCAAT Pro, SCAAT Save as Template---
            '# checking to existing table column missed and added   
            Try
                ' Template_Creation must exist before the trendline, rerun and enterprise-info
                ' tables below, because each of them declares a foreign key to its Temp_ID. For an
                ' existing table, the catch adds the three newer columns one at a time, so one
                ' column that is already present does not block the others.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_Creation] (Temp_ID counter(1,1),[Template_Name] varchar(255) NOT NULL,[Template_Type] varchar(255) NULL, [Template_Heading] varchar(255) NOT NULL,[Performed_Date] datetime NULL,[File_Info] YesNo,[Enterprise_Info] YesNo,[Index_Sheet] YesNo,[Test_Type] varchar(255) NULL,Result_WorkBook_Path varchar(255) NULL,Result_WorkBook_Open_Status YesNo,[TrendLine_Status] YesNo, PRIMARY KEY(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    'Create new column 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation] ADD COLUMN Result_WorkBook_Path varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation] Add Column [Result_WorkBook_Open_Status] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation] Add Column [TrendLine_Status] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try

            End Try

            '# Trendline table creation
            Try
                ' Each trendline settings row points to one template through Temp_ID. The seven
                ' ALTERs in the catch bring an existing table up to the current column set. Each
                ' ALTER has its own Try, so a column that is already present is skipped by its own
                ' error.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_Creation_TrendLine] (Sc_No counter(1,1),[Temp_ID] integer NOT NULL,[Count] integer NOT NULL,[Variance] integer NOT NULL,[PeriodType] Memo,[SummaryField] Memo,[DrawOption] Memo,[ChartWrkSheetOption] Memo,[ChartWrkSheetPosition] Memo, [PriMaryFldOrderby] Memo,[SecMaryFldOrderby] Memo,[Result_TabName] varchar(255),[TrendLine_Count] YesNo,[TrendLine_Sum] YesNo,[TrendLine_Average] YesNo,[TrendLine_Min] YesNo,[TrendLine_Max] YesNo,[TrendLine_MVF] YesNo,[TrendLine_SparklineOption]  varchar(255), PRIMARY KEY(Sc_No),  FOREIGN KEY(Temp_ID) REFERENCES Template_Creation(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    'Create new column
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation_TrendLine] ADD COLUMN [Result_TabName] varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try
                '# add new columns in the old table
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation_TrendLine] Add Column [TrendLine_Count] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation_TrendLine] Add Column [TrendLine_Sum] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation_TrendLine] Add Column [TrendLine_Average] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation_TrendLine] Add Column [TrendLine_Min] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation_TrendLine] Add Column [TrendLine_Max] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation_TrendLine] Add Column [TrendLine_MVF] YesNo;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try
                Try
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_Creation_TrendLine] Add Column [TrendLine_SparklineOption]  varchar(255);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try

            End Try
            '----To resolve Savedtemplate under by Criteria----
            Try
                ' The same relabelling as for the saved-template table, applied to
                ' Template_Creation. It runs on every start and changes nothing once no 'By Menu'
                ' rows remain.
                Dim _oleDbCommand As New OleDbCommand("Update [Template_Creation] set [Template_Type]='By Criteria'  where  [Template_Type]='By Menu' ", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
            Catch ex As Exception

            End Try
            '----Creating Template_ReRunMst for eCAAT, eCAAT Pro, SCAAT Save as Template---
            Try
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_ReRunMst] (Sc_No counter(1,1),[Temp_ID] integer NOT NULL,[TemplateName] Memo,[FilePath] Memo,[TblNo] Memo,[ReviewNo] Memo,[TaskNo] Memo,[chkFunc] Memo,[typofFunc] Memo,[FirstFld] Memo,[SecFld] Memo,[MinVal] Memo,[MaxVal] Memo,[IncrVal] Memo,[PeriodType] Memo,[CondtoDisp] Memo,[Actualcond] Memo,[RngFrom] Memo,[RngTo] Memo,[ResultType] Memo,[TblName] Memo,[ActualTblName] Memo,[ActualFuncName] Memo,[TaskDate] datetime NULL,[GroupBy] Memo,[intFld] Memo,[gTopSummaryChk] Memo,[gRESelFld_ToDis] Memo,[gLowerBound] Memo,[gUpperBound] Memo,[Template_FuncName] Memo,[Template_Type] Memo,[Template_Heading] Memo, [T_ID] Memo,[AID] Memo,[Test_ID] Memo,  PRIMARY KEY(Sc_No),  FOREIGN KEY(Temp_ID) REFERENCES Template_Creation(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

            Catch ex As Exception
                Try
                    'Create new column 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Template_ReRunMst] ADD COLUMN T_ID varchar(255),AID varchar(255),Test_ID varchar(255) ;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception
                End Try

            End Try

            '----Creating Template_EnterpriseInfo for SCAAT for Save as Template except standard functions---
            Try
                ' Holds the organization details stored with a template. Its Temp_ID must match a
                ' Template_Creation row.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_EnterpriseInfo] (Sc_No counter(1,1),[Temp_ID] integer NOT NULL,[Template_Name] varchar(255) NULL,[Company_Name] varchar(250) NULL,[address] MEMO NULL,[TaskNo] varchar(255) NULL,[city] varchar(255) NULL,[State] varchar(255) NULL,[Pincode] varchar(255) NULL,[email_address] varchar(255) NULL,[phone_no] varchar(255) NULL,[fax] varchar(255) NULL,[contact_person] varchar(255) NULL,[Active_Status] YesNo,[Task_Date] datetime NULL,  PRIMARY KEY(Sc_No),  FOREIGN KEY(Temp_ID) REFERENCES Template_Creation(Temp_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try

            '----Creating Template_Category for SCAAT Create a Template---
            Try
                Dim wdate As Date = Now.Date
                ' Lookup tables are seeded inside the same Try as their CREATE. On later starts
                ' the CREATE throws and the INSERTs are skipped, so the default rows are written
                ' only once and are never duplicated. On a fresh table the four categories receive
                ' CAT_IDs 1 to 4 in insert order, and the type table below refers to these IDs.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_Category] (CAT_ID counter(1,1), [Category_Name] varchar(255) NOT NULL,[Create_Date] datetime NULL, PRIMARY KEY(CAT_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                ' The custom format already puts the month first, which Jet's #...# date literals
                ' expect. The invariant culture is still needed, because in a custom format string
                ' the slash is replaced by the current culture's date separator; a culture that
                ' uses dots would otherwise produce a literal Jet cannot read as intended.
                _oleDbCommand = New OleDbCommand("Insert into [Template_Category] ([Category_Name],[Create_Date]) values ('AnalyTIcs Tests',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Category] ([Category_Name],[Create_Date]) values ('Business Process Tests',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Category] ([Category_Name],[Create_Date]) values ('Compliance Tests',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Category] ([Category_Name],[Create_Date]) values ('Audit Tests',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()

            Catch ex As Exception

            End Try
            '----Creating Template_Type for SCAAT Create a Template---
            Try

                Dim wdate As Date = Now.Date
                ' Each type row belongs to a category through Test_Type, a foreign key to
                ' Template_Category(CAT_ID). Unlike the category table, no default types are
                ' inserted.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_Type] (T_ID counter(1,1), [Type_Name] varchar(255) NOT NULL, [Description] varchar(255) NULL, [Create_Date] datetime NULL,[Test_Type] integer Not NULL, PRIMARY KEY(T_ID), FOREIGN KEY(Test_Type) REFERENCES Template_Category(CAT_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating Template_Area for SCAAT Create a Template---
            Try
                Dim wdate As Date = Now.Date
                ' An area belongs to a type through T_ID, and the test table below refers to both
                ' a type and an area. The foreign keys therefore require the creation order type,
                ' then area, then test.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_Area] (AID counter(1,1),[T_ID] integer NOT NULL,[AreaName] varchar(255) NULL,[CreateDate] datetime NULL,PRIMARY KEY(AID), FOREIGN KEY(T_ID) REFERENCES Template_Type(T_ID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try

            '----Creating Template_Test for SCAAT Create a Template---
            Try
                Dim wdate As Date = Now.Date
                ' Both T_ID and AID are required foreign keys. Nothing in the schema checks that
                ' the area's own T_ID matches the test's T_ID.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_Test] (Test_ID counter(1,1),[T_ID] integer NOT NULL,[AID] integer NOT NULL,[TestName] varchar(255) NULL,[TestCriteria] varchar(255) NULL,[CreateDate] datetime NULL,[TestRisk] varchar(255) NULL, PRIMARY KEY(Test_ID), FOREIGN KEY(T_ID) REFERENCES Template_Type(T_ID),FOREIGN KEY(AID) REFERENCES Template_Area(AID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception

            End Try
            '----Creating Template_Criteria for SCAAT Create a Template---
            Try
                Dim wdate As Date = Now.Date
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_Criteria] (CID counter(1,1), [Criteria_Name] varchar(255) NOT NULL, [Create_Date] datetime NULL,  PRIMARY KEY(CID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                ' Six default criteria are inserted once, on the run that creates the table. On a
                ' fresh table they receive CIDs 1 to 6 in this order.
                _oleDbCommand = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Completeness',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Existence',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Valuation',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Correctness',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Disclosure',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Cut Off',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()


            Catch ex As Exception

            End Try
            '----Creating Template_Risk for SCAAT Create a Template---
            Try
                Dim wdate As Date = Now.Date
                Dim _oleDbCommand As New OleDbCommand("Create Table [Template_Risk] (RID counter(1,1), [Risk_Name] varchar(255) NOT NULL, [Create_Date] datetime NULL,  PRIMARY KEY(RID));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                ' Three default risk levels are inserted, with RIDs 1 to 3 on a fresh table. The
                ' number in each name is part of the stored text, not a separate column.
                _oleDbCommand = New OleDbCommand("Insert into [Template_Risk] ([Risk_Name],[Create_Date]) values ('High (3)',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Risk] ([Risk_Name],[Create_Date]) values ('Medium (2)',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand = New OleDbCommand("Insert into [Template_Risk] ([Risk_Name],[Create_Date]) values ('Low (1)',#" & wdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            '----Creating EnableOfTCAATStatus for Interface Style(eCAAT, T-CAAT173, eCAAT BI, ), and Panel Hide function for eCAAT Pro---
            Try
                Dim _oleDbCommand As New OleDbCommand()
                Dim gBoxvar_Res_TC As String = Nothing

                Try
                    _oleDbCommand = New OleDbCommand("Create Table [EnableOfTCAATStatus] (sc_no counter(1,1), [Panel_Name] Text (255), [Panel_Status] YesNo);", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch ex As Exception
                    If gBoxvar_Res_TC = "Both" Then
                        _oleDbCommand = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=1", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                        _oleDbCommand = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=2", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                        _oleDbCommand = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=3", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()

                        Try
                            Dim gReBoot As String
                            Dim YourRegKey As RegistryKey
                            ' read the key
                            gReBoot = "MicrosoftWave3XL\\JavaVM"
                            YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                            ' add any subkey
                            YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                            Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
                            YourRegKey.SetValue("gReP1", "1")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
                            YourRegKey.SetValue("gReP2", "1")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
                            YourRegKey.SetValue("gReP3", "1")
                        Catch ex1 As Exception
                        End Try
                        '----tCAAT Coding end here for Panel Hide
                    ElseIf gBoxvar_Res_TC = "T-CAAT" Then
                        _oleDbCommand = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=1", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                        _oleDbCommand = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 0 Where [sc_no]=2", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                        _oleDbCommand = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 0 Where [sc_no]=3", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()

                        Try
                            Dim gReBoot As String
                            Dim YourRegKey As RegistryKey
                            ' read the key
                            gReBoot = "MicrosoftWave3XL\\JavaVM"
                            YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                            ' add any subkey
                            YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                            Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
                            YourRegKey.SetValue("gReP1", "1")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
                            YourRegKey.SetValue("gReP2", "0")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
                            YourRegKey.SetValue("gReP3", "0")
                        Catch ex1 As Exception
                        End Try
                        '----tCAAT Coding end here for Panel Hide
                    ElseIf gBoxvar_Res_TC = "T-CAAT" Then ' For Setting eCAATBI
                        _oleDbCommand = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 0 Where [sc_no]=1", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                        _oleDbCommand = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=2", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                        _oleDbCommand = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=3", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()

                        Try
                            Dim gReBoot As String
                            Dim YourRegKey As RegistryKey
                            ' read the key
                            gReBoot = "MicrosoftWave3XL\\JavaVM"
                            YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                            ' add any subkey
                            YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                            Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
                            YourRegKey.SetValue("gReP1", "0")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
                            YourRegKey.SetValue("gReP2", "1")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
                            YourRegKey.SetValue("gReP3", "1")
                        Catch ex1 As Exception
                        End Try
                        '----tCAAT BI Coding end here for Panel Hide
                    End If

                    Exit Try
                End Try
                If gBoxvar_Res_TC = "Both" Then
                    _oleDbCommand = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Export From Tally',1)", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                    _oleDbCommand = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Import To Tally',1)", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                    _oleDbCommand = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Data Conversion Tool',1)", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                    Try
                        Dim gReBoot As String
                        Dim YourRegKey As RegistryKey
                        ' read the key
                        gReBoot = "MicrosoftWave3XL\\JavaVM"
                        YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                        ' add any subkey
                        YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
                        YourRegKey.SetValue("gReP1", "1")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
                        YourRegKey.SetValue("gReP2", "1")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
                        YourRegKey.SetValue("gReP3", "1")
                    Catch ex As Exception
                    End Try

                    '----End here
                ElseIf gBoxvar_Res_TC = "T-CAAT" Then
                    _oleDbCommand = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Export From Tally',1)", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                    _oleDbCommand = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Import To Tally',0)", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                    _oleDbCommand = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Data Conversion Tool',0)", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()

                    Try
                        Dim gReBoot As String
                        Dim YourRegKey As RegistryKey
                        ' read the key
                        gReBoot = "MicrosoftWave3XL\\JavaVM"
                        YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                        ' add any subkey
                        YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
                        YourRegKey.SetValue("gReP1", "1")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
                        YourRegKey.SetValue("gReP2", "0")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
                        YourRegKey.SetValue("gReP3", "0")
                    Catch ex As Exception
                    End Try
                    '----End here for tCAAT
                ElseIf gBoxvar_Res_TC = "T-CAAT" Then 'This code for eCAAT BI
                    _oleDbCommand = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Export From Tally',0)", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                    _oleDbCommand = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Import To Tally',1)", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                    _oleDbCommand = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Data Conversion Tool',1)", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                    Try
                        Dim gReBoot As String
                        Dim YourRegKey As RegistryKey
                        ' read the key
                        gReBoot = "MicrosoftWave3XL\\JavaVM"
                        YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                        ' add any subkey
                        YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
                        YourRegKey.SetValue("gReP1", "0")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
                        YourRegKey.SetValue("gReP2", "1")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
                        YourRegKey.SetValue("gReP3", "1")
                    Catch ex As Exception
                    End Try
                    '----End here for eCAAT BI
                End If
            Catch ex As Exception

            End Try
            '----Creating TCAATPanel_Details for Panel hide for T-CAAT---
            Try
                ' The panel-visibility table is created with its ten default rows, all enabled, in
                ' one Try. The INSERTs and the registry writes follow the CREATE, so they happen
                ' only on the run that creates the table. Once the table exists, the CREATE throws
                ' and the whole block is skipped, so later starts do not reset changes to panel
                ' status or to the registry flags.
                Dim _oleDbCommand As New OleDbCommand("Create Table [TCAATPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Configure',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Documents',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Accounting',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Inventory',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('CostCentre',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Payroll',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('GST',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Reports',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                ' HKEY_CURRENT_USER\Software is opened for writing. The True argument is required,
                ' because CreateSubKey on a read-only parent throws UnauthorizedAccessException.
                ' CreateSubKey opens the subkey when it already exists and creates it otherwise.
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                Dim softKey As RegistryKey = YourRegKey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                ' The parent key handle is released as soon as the child key is open; the child
                ' handle stays valid on its own.
                softKey.Close()
                ' The flags are stored as REG_SZ string values of "1", one for each panel row
                ' inserted above, ten in all. Every panel block below writes to the same registry
                ' key and reuses value names counting up from gReP1. Any block that runs on a
                ' given start therefore leaves its names set to "1".
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
                YourRegKey.SetValue("gReP6", "1")
                YourRegKey.SetValue("gReP7", "1")
                YourRegKey.SetValue("gReP8", "1")
                YourRegKey.SetValue("gReP9", "1")
                YourRegKey.SetValue("gReP10", "1")
                YourRegKey.Close()
            Catch ex As Exception

            End Try
            '----Creating TCAATProPanel_Details for Panel hide for T-CAAT Professional---
            Try
                ' The same pattern for a nine-panel table: the CREATE, nine enabled rows and nine
                ' registry flags, all only on the run that creates the table.
                Dim _oleDbCommand As New OleDbCommand("Create Table [TCAATProPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Configure',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Accounting',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Inventory',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('CostCentre',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Registers',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Documents',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Utilities',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
                YourRegKey.SetValue("gReP6", "1")
                YourRegKey.SetValue("gReP7", "1")
                YourRegKey.SetValue("gReP8", "1")
                YourRegKey.SetValue("gReP9", "1")
            Catch ex As Exception

            End Try

            Try
            Catch ex As Exception

            End Try
            '----Creating eCAATProPanel_Details for Panel hide for eCAAT Professional---
            Try
                ' Eight panel rows, all enabled, matched by flags gReP1 to gReP8 in the shared
                ' key. Everything here is skipped once the table exists.
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCAATProPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Curate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Investigate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Relate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Sampling',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Documents',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Tools',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
                YourRegKey.SetValue("gReP6", "1")
                YourRegKey.SetValue("gReP7", "1")
                YourRegKey.SetValue("gReP8", "1")
            Catch ex As Exception

            End Try
            '----Creating sCTemplatePanel_Details for Panel hide for SCAAT---
            Try
                ' Five panel rows and five matching flags, written only when this table is first
                ' created.
                Dim _oleDbCommand As New OleDbCommand("Create Table [sCTemplatePanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [sCTemplatePanel_Details] ([Panel_Name],[Panel_Status]) values ('Connect To Database',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [sCTemplatePanel_Details] ([Panel_Name],[Panel_Status]) values ('By Criteria',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [sCTemplatePanel_Details] ([Panel_Name],[Panel_Status]) values ('By Trendline',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [sCTemplatePanel_Details] ([Panel_Name],[Panel_Status]) values ('By Function',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [sCTemplatePanel_Details] ([Panel_Name],[Panel_Status]) values ('Document',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
            Catch ex As Exception

            End Try
            '----Creating TCTempPanel_Details for Panel hide for T-CAAT Transfer To Cloud---
            Try
                ' Five panel rows and flags gReP1 to gReP5, written only on the run that creates
                ' this table.
                Dim _oleDbCommand As New OleDbCommand("Create Table [TCTempPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('Configure',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('Documents',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('By Process',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('By Functions',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('Utilities',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
            Catch ex As Exception

            End Try


            '######
            '----Creating TCTempPanel_Details for Panel hide for T-CAAT Transfer To Cloud---
            Try
                ' The same five-panel pattern under a separate table name. Its rows differ from
                ' the table above: Document takes the place of Documents and appears in a
                ' different position.
                Dim _oleDbCommand As New OleDbCommand("Create Table [TCTempPanel_Details_Pro] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details_Pro] ([Panel_Name],[Panel_Status]) values ('Configure',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details_Pro] ([Panel_Name],[Panel_Status]) values ('By Process',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details_Pro] ([Panel_Name],[Panel_Status]) values ('By Functions',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details_Pro] ([Panel_Name],[Panel_Status]) values ('Document',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [TCTempPanel_Details_Pro] ([Panel_Name],[Panel_Status]) values ('Utilities',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
            Catch ex As Exception

            End Try

            '----Creating eCTempPanel_Details for Panel hide for eCAAT Create a Template---
            Try
                ' Six panel rows and six matching flags, written together only on the run that
                ' creates the table.
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCTempPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('By Criteria',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('By Trendline',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('By Function',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('By Template',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('Document',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCTempPanel_Details] ([Panel_Name],[Panel_Status]) values ('Utilities',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
                YourRegKey.SetValue("gReP6", "1")
            Catch ex As Exception

            End Try


            '----Creating eCTempPanel_Details for Panel hide for eCAAT Create a Template---
            Try
                ' Three panel rows and three flags. As in the other panel blocks, they are written
                ' only when the CREATE succeeds.
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCTempPanel_Details_Pro] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCTempPanel_Details_Pro] ([Panel_Name],[Panel_Status]) values ('By Criteria',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                _oleDbCommand = New OleDbCommand("Insert into [eCTempPanel_Details_Pro] ([Panel_Name],[Panel_Status]) values ('By Function',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                _oleDbCommand = New OleDbCommand("Insert into [eCTempPanel_Details_Pro] ([Panel_Name],[Panel_Status]) values ('Tools',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()



                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")

            Catch ex As Exception

            End Try
            '----Creating eCAATBIPanel_Details for Panel hide for eCAAT BI---
            Try
                ' Six panel rows, all enabled, and flags gReP1 to gReP6, written only on the run
                ' that creates the table.
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCAATBIPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATBIPanel_Details] ([Panel_Name],[Panel_Status]) values ('Curate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATBIPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATBIPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATBIPanel_Details] ([Panel_Name],[Panel_Status]) values ('Investigate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATBIPanel_Details] ([Panel_Name],[Panel_Status]) values ('Document',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATBIPanel_Details] ([Panel_Name],[Panel_Status]) values ('Tools',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
                YourRegKey.SetValue("gReP6", "1")
            Catch ex As Exception

            End Try
            '----Creating eCAATTSPanel_Details for Panel hide for eCAAT Template Script---
            Try

                ' Five panel rows and five flags. Because they sit in the same Try as the CREATE,
                ' an existing table keeps its current rows.
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCAATTSPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATTSPanel_Details] ([Panel_Name],[Panel_Status]) values ('Curate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATTSPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATTSPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATTSPanel_Details] ([Panel_Name],[Panel_Status]) values ('Document',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATTSPanel_Details] ([Panel_Name],[Panel_Status]) values ('Utilities',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
            Catch ex As Exception

            End Try
            '----Creating SCAATPanel_Details for Panel hide for SCAAT Investigate---
            Try
                ' Six panel rows and flags gReP1 to gReP6, written only on the run that creates
                ' the table.
                Dim _oleDbCommand As New OleDbCommand("Create Table [SCAATPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [SCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Connect To Database',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [SCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Curate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [SCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [SCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [SCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Investigate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [SCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Document',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
                YourRegKey.SetValue("gReP6", "1")
            Catch ex As Exception

            End Try

            '----Creating GSTCAATPanel_Details for Panel hide for GST CAAT---
            Try
                ' Eight panel rows and flags gReP1 to gReP8, written only on the run that creates
                ' the table.
                Dim _oleDbCommand As New OleDbCommand("Create Table [GSTCAATPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [GSTCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Configure',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [GSTCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [GSTCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Accounting',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [GSTCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Inventory',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [GSTCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Reports',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [GSTCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('GST',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                _oleDbCommand = New OleDbCommand("Insert into [GSTCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                _oleDbCommand = New OleDbCommand("Insert into [GSTCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Documents',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
                YourRegKey.SetValue("gReP6", "1")
                YourRegKey.SetValue("gReP7", "1")
                YourRegKey.SetValue("gReP8", "1")
            Catch ex As Exception

            End Try
            '----Creating eCAATPanel_Details for Panel hide for eCAAT Investigate---
            Try

                ' Seven panel rows and flags gReP1 to gReP7. This is the last panel block, and
                ' like the others it runs only on the start that creates its table.
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCAATPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Curate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Investigate',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Document',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()
                _oleDbCommand = New OleDbCommand("Insert into [eCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Utilities',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                _oleDbCommand = New OleDbCommand("Insert into [eCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Tools',1)", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                Dim gReBoot As String
                Dim YourRegKey As RegistryKey
                ' read the key
                gReBoot = "MicrosoftWave3XL\\JavaVM"
                YourRegKey = Registry.CurrentUser.OpenSubKey("Software", True)
                ' add any subkey
                YourRegKey = YourRegKey.CreateSubKey(gReBoot)
                YourRegKey.SetValue("gReP1", "1")
                YourRegKey.SetValue("gReP2", "1")
                YourRegKey.SetValue("gReP3", "1")
                YourRegKey.SetValue("gReP4", "1")
                YourRegKey.SetValue("gReP5", "1")
                YourRegKey.SetValue("gReP6", "1")
                YourRegKey.SetValue("gReP7", "1")
            Catch ex As Exception

            End Try
            ' gVarResult records whether the most-used table was created in this run ("Created")
            ' or already existed ("Existing"). The migration block below uses it to decide whether
            ' to probe the existing table before rebuilding it.
            Dim gVarResult As String = Nothing
            '----Creating eCAAT_MostUsedFunctions for eCAAT Most Used Functions---
            Try
                ' The four-column table created here is only temporary on a first run. The block
                ' below drops it and rebuilds it from the workbook, adding the Panel, Menu, Plan
                ' and Status columns.
                Dim _oleDbCommand As New OleDbCommand("Create Table [eCAAT_MostUsedFunctions] (sc_no counter(1,1),[Function_Name] text (255),[NoOfOccurance] Long,[LastUsed] Datetime);", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()

                gVarResult = "Created"
            Catch ex As Exception
                gVarResult = "Existing"
            End Try
            '----Creating Task Schedular for T-CAAT for scheduling---
            Try
                ' Boolean options are Jet bit columns, and most other settings are stored as text,
                ' even numeric ones such as the recurrence value, which is limited to ten
                ' characters. When the table already exists, the catch adds the two columns
                ' introduced later, each in its own Try.
                Dim _oleDbCommand As New OleDbCommand("Create Table [Task_Schedular] (SL_NO counter(1,1),TaskName Varchar(255) NOT NULL,Author Varchar(255) NOT NULL,Description Memo NULL,TaskType Varchar(255) NULL,  TriggerType Varchar(255) NULL,StartBoundary Varchar(255) NULL,Recur_value Varchar(10) NULL,SCH_WeekDay_Names Varchar(255) NULL,SCH_Month_Names Varchar(255) NULL,  SCH_Days Varchar(255) NULL,Random_Delay bit,Random_Delay_Value Varchar(255) NULL,Task_Repeat bit,Task_Repeat_Value Varchar(255) NULL,  Task_Repeat_Duration Varchar(255) NULL,After_Task_Repeat_Duration bit,Trigger_Execution_TimeLimit_Status bit,  Trigger_Execution_TimeLimit_Value Varchar(255) NULL,EndBoundary_Status bit,  EndBoundary_Value Varchar(255) NULL,Trigger_Enabled bit,Actions Varchar(255) NULL,Program_or_Script Varchar(255) NULL,Arguments Varchar(255) NULL,  Idle_Status bit,Computer_Idle_Value Varchar(255) NULL,Computer_Wait_Idle_Value Varchar(255) NULL,Ceases_To_be_Idle bit,Restart_idle_resumes bit,  Computer_is_on_AC_Power bit,Computer_is_on_Battery_Power bit,Wake_the_Computer bit,Allow_Demand bit,Missed_Task_Run_As_Possible bit,  Task_Fails_Restart_every_Status bit,Task_Fails_Restart_every_Time Varchar(255) NULL,Task_Fails_Restart_every_Attempt Varchar(255) NULL,  Settings_Execution_Time_Limit_Status bit,Settings_Execution_Time_Limit Varchar(255) NULL,Allow_Hard_Terminate bit,Delete_task_After_Status bit,  Delete_task_After_Value Varchar(255) NULL,Multiple_Instance_Option Varchar(255) NULL,Created_Date datetime,Status bit,[Wakeup_Mode] varchar(255),[SchedulerType] Varchar(20) NULL,PRIMARY KEY(SL_NO));", _oleDbConnection)
                _oleDbCommand.ExecuteNonQuery()
                _oleDbCommand.Cancel()


            Catch ex As Exception
                Try
                    'Create new columns 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Task_Schedular] Add Column [Wakeup_Mode] Varchar(255) NULL;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
                '#current time schedule
                Try
                    'Create new columns 
                    Dim _oleDbCommand As New OleDbCommand("Alter Table [Task_Schedular] Add Column [SchedulerType] Varchar(20) NULL;", _oleDbConnection)
                    _oleDbCommand.ExecuteNonQuery()
                    _oleDbCommand.Cancel()
                Catch myException As Exception

                End Try
            End Try
            '----Check for Moved data from The existing table to new table---
            Try
                Dim Sql_text As String = Nothing
                Dim MyReader2 As OleDbDataReader
                Dim isAlreadyExist As Boolean = False
                ' A second connection to the same database file handles the migration, separate
                ' from the shared one, and the Finally block disposes it.
                Dim _oleDbConnection1 As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path_WW & "\Prisarex.mdb" & ";Jet OLEDB:Database Password=" & ";")
                Try


                    _oleDbConnection1.Open()
                    'Check the data in the new table has already existing data or not 
                    If gVarResult = "Existing" Then
                        ' This probe checks for an existing, populated table of the imported
                        ' shape. The query names Panel, a column that only the workbook import
                        ' creates. Against the four-column table from the CREATE the query fails,
                        ' and against an empty imported table it returns no rows. In both cases
                        ' isAlreadyExist stays False and the table is rebuilt.
                        Try
                            Sql_text = "Select Top 1 [Panel] from [eCAAT_MostUsedFunctions] order by [NoOfOccurance] desc"
                            Dim sqlAddProp3 As OleDbCommand = New OleDbCommand(Sql_text, _oleDbConnection1)
                            Using sqlAddProp3
                                MyReader2 = sqlAddProp3.ExecuteReader
                                Do While MyReader2.Read
                                    isAlreadyExist = True
                                Loop
                                MyReader2.Close()
                            End Using
                        Catch ex As Exception

                        End Try
                    End If
                    ' Worked cases: on a fresh database the CREATE above succeeds, gVarResult is
                    ' Created, the probe is skipped, and the table is dropped and reimported. On a
                    ' later start gVarResult is Existing, the probe finds a row, and the table
                    ' keeps its usage counts. If the workbook is missing, the drop still happens,
                    ' the import fails into the outer catch, and the next start recreates the
                    ' table and tries again.
                    If isAlreadyExist = False Then
                        Sql_text = Nothing
                        Sql_text = "Drop Table [eCAAT_MostUsedFunctions]"
                        Using sqlAddProp3 As OleDbCommand = New OleDbCommand(Sql_text, _oleDbConnection1)
                            sqlAddProp3.ExecuteNonQuery()
                        End Using
                        Dim cn As OleDbConnection
                        ' The workbook is read through the ACE provider as an Excel 12.0 source.
                        ' HDR=Yes makes its first row supply the column names, so the bracketed
                        ' names in the query must match that header row.
                        cn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx;Extended Properties=""Excel 12.0;HDR=Yes;""")
                        Using cn
                            Using cmd As New OleDbCommand()
                                cmd.Connection = cn
                                ' SELECT ... INTO with a bracketed MS Access database reference
                                ' creates the target table in the .mdb and copies the sheet rows
                                ' into it in one statement. The now as [LastUsed] expression
                                ' stamps every imported row with the time of the import.
                                cmd.CommandText = "Select [sc_no],[Panel],[Menu],[Function_Name],[NoOfOccurance],now as [LastUsed],[Plan],[Status] Into [MS Access;database=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb].[eCAAT_MostUsedFunctions] from [Most_Used$] "

                                ' A freshly constructed connection is closed, so this branch does
                                ' not run here, and Open follows unconditionally.
                                If (cn.State = ConnectionState.Open) Then
                                    cn.Close()
                                End If
                                cn.Open()
                                cmd.ExecuteNonQuery()
                            End Using
                        End Using
                    End If
                    ' The shared connection from the start of this method is closed here and again
                    ' after the menu import. Close on an OleDbConnection that is already closed
                    ' does nothing.
                    _oleDbConnection.Close()

                Finally
                    ' Dispose closes the migration connection whether or not the block above
                    ' completed.
                    If _oleDbConnection1 IsNot Nothing Then

                        ' (You must also explicitly call Dispose if you don't do this, as
                        ' the Using statement calls Dispose for you.)
                        CType(_oleDbConnection1, IDisposable).Dispose()
                    End If

                End Try

            Catch ex As Exception

            End Try
            '----Create New Table for TASK Schedular using Excel file---
            Try
                Dim cn As OleDbConnection
                ' The menu list is imported from the workbook's sheet into a new Menu_List table.
                ' SELECT INTO fails when that table already exists, and control then moves to the
                ' catch.
                cn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx;Extended Properties=""Excel 12.0;HDR=Yes;""")
                Using cn
                    Using cmd As New OleDbCommand()
                        cmd.Connection = cn
                        cmd.CommandText = "Select [ID],[Panel],[Menu],[Function],[Plan],[Status] Into [MS Access;database=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb].[Menu_List] from [eCAAT$] "

                        If (cn.State = ConnectionState.Open) Then
                            cn.Close()
                        End If
                        cn.Open()
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
                '----Deleting WinCAAT_Menu_List.xlsx file for eCAAT---
                File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx")

            Catch ex As Exception
                ' The workbook is deleted whether the import succeeded or failed, so both imports
                ' from it happen only on the start that finds it. For that reason the most-used
                ' import above must stay ahead of this block. File.Delete does not throw when the
                ' file is already gone.
                File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx")
            End Try
            ' This closes the shared connection on the paths that did not reach the earlier Close.
            _oleDbConnection.Close()
        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Builds the tree database only when it is missing. When the file is present, the method only
    ''' re-applies the Hidden attribute. When it is absent, the method creates the License folder,
    ''' grants folder permissions, creates the password-protected file with ADOX and adds its seven
    ''' tables. The password comes from the shared gWinPwd field, so any other code that opens this
    ''' file must use the same value.
    ''' </summary>
    Private Sub Create_Tree_DB_file_And_Create_Folders_in_ProgramDATA()
        Dim Path_WW As String = pfFolderPath & "\PRISAREX\T_CAAT"
        Dim mypath As String = Nothing
        ' The connection is only constructed here, not opened. It is opened only on the branch
        ' that has just created the file.
        mypath = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path_WW & "\Tree_DB.mdb" & ";Jet OLEDB:Database Password=" & gWinPwd & ";"
        Dim _oleDbConnection As OleDbConnection
        _oleDbConnection = New OleDbConnection(mypath)
        Try
            'TREE_DB is used to connection eCAAT with SCAAT and eCAAT BI 
            If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Tree_DB.mdb") Then
                ' An existing tree database is only hidden again on each start. None of its tables
                ' are checked or added, so schema changes to this file reach only new databases.
                Try
                    Dim tmpFile As String = Path_WW & "\Tree_DB.mdb"
                    Dim FData As System.IO.FileInfo = New System.IO.FileInfo(tmpFile)
                    FData.Attributes = FileAttributes.Hidden
                Catch ex As Exception

                End Try
            Else
                Try
                    'Creating Folders in ProgramData
                    Try
                        Dim DirectoryCat As String = Nothing
                        ' CreateDirectory also creates any missing parent folders, so all three
                        ' paths granted below exist after this call, which GetAccessControl
                        ' requires. Permissions are applied to the outermost folder first and then
                        ' to the inner ones.
                        DirectoryCat = pfFolderPath & "\PRISAREX\T_CAAT\License"
                        IO.Directory.CreateDirectory(DirectoryCat)
                        GiveFUllPermissionsToFolder(pfFolderPath & "\PRISAREX", "Everyone")
                        GiveFUllPermissionsToFolder(pfFolderPath & "\PRISAREX\T_CAAT", "Everyone")
                        GiveFUllPermissionsToFolder(pfFolderPath & "\PRISAREX\T_CAAT\License", "Everyone")

                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                    End Try
                    Dim _adoxCat As New ADOX.Catalog
                    ' Create fails when the file already exists, but this branch is reached only
                    ' after File.Exists returned False. The catalog reference is dropped right
                    ' afterwards, and the shared connection, built from the same path and
                    ' password, is then opened on the new file.
                    _adoxCat.Create("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path_WW & "\Tree_DB.mdb" & ";Jet OLEDB:Database Password=" & gWinPwd & ";")
                    _adoxCat = Nothing
                    _oleDbConnection.Open()

                    '#Creating Java table in the Tree_DB.mdb file in C:\ProgramData\PRISAREX\T_CAAT\Tree_DB.prk
                    Using _oleDbCommand1 As New OleDbCommand("create table Java([CompID] Memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[WPPS] Memo)", _oleDbConnection)
                        _oleDbCommand1.ExecuteNonQuery()
                        _oleDbCommand1.Cancel()
                    End Using

                    '###########################################################


                    Using _oleDbCommand As New OleDbCommand("Create table Java_e ([CompID] memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[UserId] Memo,[OFID] Memo,[MFID] Memo,[YFID] Memo,[Yahoo] Memo,[UUID]  Memo,[KLID] Memo,[Digit16] Memo,[MainSID] Memo,[LANG] Memo)", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()

                    End Using
                    Using _oleDbCommand As New OleDbCommand("Create table Java_T ([CompID] memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[UserId] Memo,[OFID] Memo,[MFID] Memo,[YFID] Memo,[Yahoo] Memo,[UUID]  Memo,[KLID] Memo,[Digit16] Memo,[TMAID] Memo,[LANG] Memo)", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                    End Using
                    Using _oleDbCommand As New OleDbCommand("Create table Java_CE ([CompID] memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[UserId] Memo,[OFID] Memo,[MFID] Memo,[YFID] Memo,[Yahoo] Memo,[UUID]  Memo,[KLID] Memo,[Digit16] Memo,[eCTAID] Memo,[LANG] Memo)", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                    End Using

                    Using _oleDbCommand As New OleDbCommand("Create table Java_IB ([CompID] memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[UserId] Memo,[OFID] Memo,[MFID] Memo,[YFID] Memo,[Yahoo] Memo,[UUID]  Memo,[KLID] Memo,[Digit16] Memo,[TBISID] Memo,[LANG] Memo)", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                    End Using
                    '############################################################
                    Using _oleDbCommand As New OleDbCommand("Create table Java_ST ([CompID] memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[UserId] Memo,[OFID] Memo,[MFID] Memo,[YFID] Memo,[Yahoo] Memo,[UUID]  Memo,[KLID] Memo,[Digit16] Memo,[TTSID] Memo,[LANG] Memo)", _oleDbConnection)
                        _oleDbCommand.ExecuteNonQuery()
                        _oleDbCommand.Cancel()
                    End Using
                    Try
                        ' Only this last table is created inside its own Try, so a failure here
                        ' does not stop the file from being hidden.
                        Using _oleDbCommand As New OleDbCommand("Create table Java_CT ([CompID] memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[UserId] Memo,[OFID] Memo,[MFID] Memo,[YFID] Memo,[Yahoo] Memo,[UUID]  Memo,[KLID] Memo,[Digit16] Memo,[TCTAID] Memo,[LANG] Memo)", _oleDbConnection)
                            _oleDbCommand.ExecuteNonQuery()
                            _oleDbCommand.Cancel()
                        End Using
                    Catch ex As Exception

                    End Try

                    Try
                        Dim tmpFile As String = Path_WW & "\Tree_DB.mdb"
                        Dim FData As System.IO.FileInfo = New System.IO.FileInfo(tmpFile)
                        ' As in the main database builder, assigning Hidden replaces all other
                        ' attributes of the file.
                        FData.Attributes = FileAttributes.Hidden
                    Catch myException As Exception

                    End Try

                Catch ex As Exception

                End Try
            End If

            ' Close does nothing when the connection was never opened, as on the branch that finds
            ' the file already present.
            _oleDbConnection.Close()
        Catch ex As Exception
            ' On an error that escapes the branches, the connection is closed and the message is
            ' written to the console output.
            _oleDbConnection.Close()
            Console.WriteLine(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds an inheritable allow rule to a folder's access control list. GetAccessControl throws
    ''' DirectoryNotFoundException when CurentPath does not exist, and writing the changes needs
    ''' permission to alter the folder's security. Neither case is caught here, so the caller's Try
    ''' must handle them.
    ''' </summary>
    Public Shared Sub GiveFUllPermissionsToFolder(ByVal CurentPath As String, Optional ByVal DomainUser As String = "Everyone")
        ' create your directory path
        Dim myDirectory As String = CurentPath
        Dim Result As String = "Everyone"
        ' create new Directory Information object based on your Directory path
        Dim DirInfo As New System.IO.DirectoryInfo(myDirectory)
        ' get your directory's security and store to DirSecurity variable
        Dim DirSecurity As System.Security.AccessControl.DirectorySecurity = DirInfo.GetAccessControl(AccessControlSections.Access)
        Dim FullControlId As Integer = 0
        ' The integer is passed as the rule's FileSystemRights mask. ContainerInherit with
        ' ObjectInherit and PropagationFlags.None make the rule apply to the folder, its
        ' subfolders and its files. AddAccessRule merges the rule into the descriptor, and
        ' SetAccessRule then replaces all allow rules for the same identity with this one. Calling
        ' the method again therefore leaves a single rule for that identity rather than
        ' duplicates. SetAccessControl writes the result back to the folder.
        FullControlId = 2032127
        ' create new file system access rule object to represent inherited full control for the defined user
        Dim AccessRule As System.Security.AccessControl.FileSystemAccessRule = New System.Security.AccessControl.FileSystemAccessRule(Result, FullControlId, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow)
        ' add your FileSystemAccessRule to the security settings
        DirSecurity.AddAccessRule(AccessRule)
        ' set the new access settings to your System.Security.AccessControl.DirectorySecurity
        DirSecurity.SetAccessRule(AccessRule)
        ' apply your System.Security.AccessControl.DirectorySecurity to you directory
        DirInfo.SetAccessControl(DirSecurity)
    End Sub

End Class
