' Builds the add-in's local Access database through ADOX and OleDb, then brings it up to date. One
' connection, opened from the connection string built at the start, runs a fixed sequence of
' CREATE TABLE, ALTER, UPDATE and INSERT statements. Tables that declare foreign keys are created
' after the tables they point at. Lookup rows and some current-user registry values are written
' only in the same step that creates their table. Near the end, the most-used-functions and menu
' tables are filled by SELECT INTO queries that read an Excel workbook, and that workbook is then
' deleted.
Imports System.IO
Imports PRISAREXLib
Imports System.Net.Http
Imports Newtonsoft.Json
Imports ADOX
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports ExcelDataReader
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Win32

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Creates Prisarex.mdb on first run, or brings an older one up to the current schema. Every
    ''' step has its own Try, so one failing step never stops the ones after it. A failed CREATE
    ''' TABLE is taken to mean the table already exists, and that is the only signal that triggers
    ''' the ALTER upgrades. Any other CREATE failure takes the same path. Nothing is reported to the
    ''' caller, so a failure here is silent.
    ''' </summary>
    Private Sub Create_Prisarex_Prk_Database_And_Related_Functions_To_Be_Loaded()
        Try
            ' Folder only; every connection string below appends \Prisarex.mdb to it, so the file
            ' and the folder must both be resolvable from GlobalVariable1.pfFolderPath.
            Dim file_Path_To_Create_Prisarex_Mdb As String = GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT"
            Dim catlog As New ADOX.Catalog
            Dim pwd_Str As String = Nothing
            Dim connection As OleDbConnection
            Try
                pwd_Str = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + file_Path_To_Create_Prisarex_Mdb + "\Prisarex.mdb;Jet OLEDB:Database Password=" & GlobalVariable1.pwd & ";"
                ' ADOX Catalog.Create makes a new empty database file protected by
                ' GlobalVariable1.pwd. On every start after the first, the file exists, this call
                ' throws, and the empty Catch lets the routine go on.
                catlog.Create("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + file_Path_To_Create_Prisarex_Mdb + "\Prisarex.mdb;Jet OLEDB:Database Password=" & GlobalVariable1.pwd & ";")
            Catch ex As Exception
            End Try
            connection = New OleDbConnection(pwd_Str)
            connection.Open()

            Try
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [SavedTemplate_Creation] (Temp_ID counter(1,1),[Template Name] varchar(255) NOT NULL,[Template_Type] varchar(255) NULL, [Template_Heading] varchar(255) NOT NULL,[Performed_Date] datetime NULL,[File_Info] YesNo,[Enterprise_Info] YesNo,[Index_Sheet] YesNo,[Test_Type] varchar(255) NULL,Result_WorkBook_Path varchar(255) NULL,Result_WorkBook_Open_Status YesNo,[TrendLine_Status] YesNo, PRIMARY KEY(Temp_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
                Try
                    Dim cmd2 As OleDbCommand = New OleDbCommand("Alter Table [SavedTemplate_Creation] ADD COLUMN Result_WorkBook_Path varchar(255);", connection)
                    cmd2.ExecuteNonQuery()
                    cmd2.Cancel()
                Catch ex2 As Exception
                End Try
                Try
                    Dim cmd3 As OleDbCommand = New OleDbCommand("Alter Table [SavedTemplate_Creation] Add Column [Result_WorkBook_Open_Status] YesNo;", connection)
                    cmd3.ExecuteNonQuery()
                    cmd3.Cancel()
                Catch ex2 As Exception
                End Try
                Try
                    Dim cmd4 As OleDbCommand = New OleDbCommand("Alter Table [SavedTemplate_Creation] Add Column [TrendLine_Status] YesNo;", connection)
                    cmd4.ExecuteNonQuery()
                    cmd4.Cancel()
                Catch ex2 As Exception
                End Try
            End Try

            Try
                ' Runs on every start, not just after creation; it rewrites the old 'By Menu'
                ' label. Rows already set to 'By Criteria' are not matched, so repeating it has no
                ' further effect.
                Dim cmd As OleDbCommand = New OleDbCommand("Update [SavedTemplate_Creation] set [Template_Type]='By Criteria'  where  [Template_Type]='By Menu' ", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' The FOREIGN KEY clause makes this CREATE depend on SavedTemplate_Creation
                ' existing. If that table is missing, this statement fails and the ALTER in the
                ' Catch is tried instead.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Auto_SaveTemplate] (Sc_No counter(1,1),[Temp_ID] integer NOT NULL,[Template Name] Memo,[FilePath] Memo,[TblNo] Memo,[ReviewNo] Memo,[TaskNo] Memo,[chkFunc] Memo,[typofFunc] Memo,[FirstFld] Memo,[SecFld] Memo,[MinVal] Memo,[MaxVal] Memo,[IncrVal] Memo,[PeriodType] Memo,[CondtoDisp] Memo,[Actualcond] Memo,[RngFrom] Memo,[RngTo] Memo,[ResultType] Memo,[TblName] Memo,[ActualTblName] Memo,[ActualFuncName] Memo,[TaskDate] datetime NULL,[GroupBy] Memo,[intFld] Memo,[gTopSummaryChk] Memo,[gRESelFld_ToDis] Memo,[gLowerBound] Memo,[gUpperBound] Memo,[Template_FuncName] Memo,[Template_Type] Memo,[Template_Heading] Memo, [T_ID] Memo,[AID] Memo,[Test_ID] Memo,[SavedTemplateName] Memo, PRIMARY KEY(Sc_No),  FOREIGN KEY(Temp_ID) REFERENCES SavedTemplate_Creation(Temp_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
                Try
                    Dim cmd As OleDbCommand = New OleDbCommand("Alter Table [Auto_SaveTemplate] ADD COLUMN T_ID varchar(255),AID varchar(255),Test_ID varchar(255), [SavedTemplateName] varchar(255) ;", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                Catch ex1 As Exception
                End Try
            End Try

            Try
                ' Created once, with no upgrade branch; a later column change here would need an
                ' ALTER of its own.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [ECE_Save_TemplateList] ([SavedTemplate] varchar (255) NOT NULL);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Like the previous table, this one has no key column and no upgrade branch, so
                ' duplicate rows are not prevented at the schema level.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [ECE_Save_Template] ([SavedTemplate] varchar (255) NOT NULL,[Filepath] varchar(255) NOT NULL,[TableName] varchar(255) NULL, [FunctionName] varchar(255) NOT NULL,[Results] varchar(255) NULL,[Performed_Date] datetime NULL);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Every column except Id is an unsized varchar. Id is an AutoNumber, but no
                ' PRIMARY KEY is declared on it.
                Dim cmd3 As OleDbCommand = New OleDbCommand("Create table ConfigAndSave (Id Counter(1,1) ,SettingsType varchar, CombineColumns varchar,SelectedColumnstoCombine varchar,ColumnDelimiter varchar,NewColumnNameCombinedCol varchar,OtherDelimiter varchar,DeleteColumnYesOrNoCombinedCol varchar,TotalMultipleColumns varchar,SelectedColumnsToAdd varchar,NewColumnNameMultiCollAdd varchar,DeleteColYesNoMultiColAdd varchar,TotalMultipleRows varchar,SumBasedOnColumns varchar,SelectedColumnsToAddRow varchar,DeleteColYesNoMultiRow varchar,DeleteSelectedColumns varchar,SelectedColToDelete varchar,FixDate varchar,SelectedColsToFixDate varchar,RemoveEmptyCols varchar, RemoveEmptyRows varchar,RenameColumns varchar,selectedColToRename varchar);", connection)
                cmd3.ExecuteNonQuery()
                cmd3.Cancel()
            Catch ex As Exception
            End Try

            Try
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [TCT_Template_Creation] (Temp_ID counter(1,1),[Template_Name] varchar(255) NOT NULL,[Template_Type] varchar(255) NULL, [Template_Heading] varchar(255) NOT NULL,[Performed_Date] datetime NULL,[File_Info] YesNo,[Enterprise_Info] YesNo,[Index_Sheet] YesNo,[Test_Type] varchar(255) NULL,Result_WorkBook_Path varchar(255) NULL,Result_WorkBook_Open_Status YesNo, PRIMARY KEY(Temp_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Autoincrement is the Access DDL synonym for counter, so id numbers rows from 1
                ' in the same way.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Tallylocations] (id Autoincrement,[Tallyloc] Varchar,[DataLoc] Varchar);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Memo columns hold long text; Temp_ID is its own AutoNumber and is not linked by
                ' key to any template table.
                Dim add1 As OleDbCommand = New OleDbCommand("Create Table [TCT_WorkNBackground] (Temp_ID counter(1,1),[TCT_Temp] Memo, [Function_Name] Memo,[Condition] Memo, [Task_Date] Datetime NULL, PRIMARY KEY(Temp_ID));", connection)
                add1.ExecuteNonQuery()
                add1.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' TCT_Temp_ID must match an existing TCT_Template_Creation.Temp_ID when a row is
                ' inserted, because of the declared foreign key.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [TCAAT_MultiThread] (Temp_ID counter(1,1),[Function_Name] Memo,[CompanyName] Memo,[Query_SOAP_Req] Memo,[Cond] Memo,[CheckOptions] Memo,[MonthWise] Memo,[IncrVal] Memo,[VchType] Memo,[Task_Date] Datetime NULL,[StartDate] Memo, [EndDate] Memo,[TCT_Temp_ID] integer NOT NULL,[CompanyNumber] Memo, PRIMARY KEY(Temp_ID),FOREIGN KEY(TCT_Temp_ID) REFERENCES TCT_Template_Creation(Temp_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
                Try
                    ' Adds CompanyNumber to a TCAAT_MultiThread table that was created before that
                    ' column was part of the CREATE statement above.
                    Dim cmd1 As OleDbCommand = New OleDbCommand("Alter Table [TCAAT_MultiThread] ADD COLUMN [CompanyNumber] Memo;", connection)
                    cmd1.ExecuteNonQuery()
                    cmd1.Cancel()
                Catch ex1 As Exception
                End Try
            End Try

            Try
                ' The CREATE has only the four base columns; the three workbook columns come from
                ' the ALTER that follows.
                Dim cmd As OleDbCommand = New OleDbCommand("Create table TCAAT_Act_Log(TblNo Memo,CompanyName Memo,Qry_SOAP Memo,TaskDate Datetime);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try
            ' The workbook columns the activity log writes are added to a new table as well as to an old one.
            Try
                Dim cmd4 As OleDbCommand = New OleDbCommand("Alter Table TCAAT_Act_Log ADD WorkbookName varchar(255),WorkSheetName varchar(255),FilePath varchar(255);", connection)
                cmd4.ExecuteNonQuery()
                cmd4.Cancel()
            Catch ex4 As Exception
            End Try

            Try
                ' Same four columns as TCAAT_Act_Log but with no later ALTER, so the two tables
                ' differ once the log is upgraded.
                Dim cmd As OleDbCommand = New OleDbCommand("Create table TCAAT_ReRunMst(TblNo Memo,CompanyName Memo,Qry_SOAP Memo,TaskDate Datetime);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' TblNo is text(255), while the other text columns are Memo. This table has no
                ' AutoNumber and no key.
                Dim cmd As OleDbCommand = New OleDbCommand("Create table ReRunMst(FilePath Memo,TblNo text(255),ReviewNo Memo,TaskNo Memo,chkFunc Memo,typofFunc Memo,FirstFld Memo,SecFld Memo,MinVal Memo,MaxVal Memo,IncrVal Memo,PeriodType Memo,CondtoDisp Memo,Actualcond Memo,RngFrom Memo,RngTo Memo,ResultType Memo,TblName Memo,ActualTblName Memo,ActualFuncName Memo,TaskDate Datetime,GroupBy Memo,intFld Memo,gTopSummaryChk Memo,gRESelFld_ToDis Memo);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Plain log table with no key. Each row records a function name, the sheet,
                ' workbook and path it ran on, and a timestamp.
                Dim cmd As OleDbCommand = New OleDbCommand("Create table eCAATActLog(FunctionName Memo,WorksheetName Memo,WorkbookName Memo,Filepath Memo,PerformedAt Datetime);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Create-only; rows carry a snapshot name, when it was taken and a file path, with
                ' no key.
                Dim cmd As OleDbCommand = New OleDbCommand("Create table [SnapShotDetails] (SnapShotName Memo,PerformedAt Datetime,FilePath Memo);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' sc_no is an AutoNumber, but no PRIMARY KEY is declared. Active_Status is a
                ' Yes/No flag.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Organization_Details] (sc_no counter(1,1),[Company_Name] text (255),[address] Memo,[city] text(255), [State] text(255),[Pincode] text(255),[email_address] text(255),[phone_no] text(255),[fax] text(255),[contact_person] text(255),[Active_Status] YesNo);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Assign_Id is numbered from 1 and is the value that Assignment_Team.Assignment_ID
                ' is meant to hold.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Assignment_Details] (Assign_Id counter(1,1),[Company_Name] text (255),[Assignment_Name] text (255),[Client_Name] text (255),[Assignment_Objective] Memo,[Start_Date] datetime NULL, [End_Date] datetime NULL);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Assignment_ID is NOT NULL, but no FOREIGN KEY is declared, so the database does
                ' not check it against Assignment_Details.Assign_Id.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Assignment_Team] (Team_Id counter(1,1),[Assignment_ID] integer NOT NULL,[User_Name] text (255),[Role] text (255));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Template_Creation] (Temp_ID counter(1,1),[Template_Name] varchar(255) NOT NULL,[Template_Type] varchar(255) NULL, [Template_Heading] varchar(255) NOT NULL,[Performed_Date] datetime NULL,[File_Info] YesNo,[Enterprise_Info] YesNo,[Index_Sheet] YesNo,[Test_Type] varchar(255) NULL,Result_WorkBook_Path varchar(255) NULL,Result_WorkBook_Open_Status YesNo, PRIMARY KEY(Temp_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
                Try
                    ' Only two upgrade ALTERs here. TrendLine_Status is added to
                    ' SavedTemplate_Creation but not to this table.
                    Dim cmd2 As OleDbCommand = New OleDbCommand("Alter Table [Template_Creation] ADD COLUMN Result_WorkBook_Path varchar(255);", connection)
                    cmd2.ExecuteNonQuery()
                    cmd2.Cancel()
                Catch ex2 As Exception
                End Try
                Try
                    Dim cmd3 As OleDbCommand = New OleDbCommand("Alter Table [Template_Creation] Add Column [Result_WorkBook_Open_Status] YesNo;", connection)
                    cmd3.ExecuteNonQuery()
                    cmd3.Cancel()
                Catch ex2 As Exception
                End Try
            End Try

            Try
                Dim cmd As OleDbCommand = New OleDbCommand("Update [Template_Creation] set [Template_Type]='By Criteria'  where  [Template_Type]='By Menu' ", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Depends on Template_Creation through the foreign key on Temp_ID. When the table
                ' already exists, the Catch adds the three id columns.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Template_ReRunMst] (Sc_No counter(1,1),[Temp_ID] integer NOT NULL,[TemplateName] Memo,[FilePath] Memo,[TblNo] Memo,[ReviewNo] Memo,[TaskNo] Memo,[chkFunc] Memo,[typofFunc] Memo,[FirstFld] Memo,[SecFld] Memo,[MinVal] Memo,[MaxVal] Memo,[IncrVal] Memo,[PeriodType] Memo,[CondtoDisp] Memo,[Actualcond] Memo,[RngFrom] Memo,[RngTo] Memo,[ResultType] Memo,[TblName] Memo,[ActualTblName] Memo,[ActualFuncName] Memo,[TaskDate] datetime NULL,[GroupBy] Memo,[intFld] Memo,[gTopSummaryChk] Memo,[gRESelFld_ToDis] Memo,[gLowerBound] Memo,[gUpperBound] Memo,[Template_FuncName] Memo,[Template_Type] Memo,[Template_Heading] Memo, [T_ID] Memo,[AID] Memo,[Test_ID] Memo,  PRIMARY KEY(Sc_No),  FOREIGN KEY(Temp_ID) REFERENCES Template_Creation(Temp_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
                Try
                    ' Adds T_ID, AID and Test_ID as varchar(255) in one statement under one Try.
                    ' The CREATE above declares these columns as Memo.
                    Dim cmd As OleDbCommand = New OleDbCommand("Alter Table [Template_ReRunMst] ADD COLUMN T_ID varchar(255),AID varchar(255),Test_ID varchar(255) ;", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                Catch ex1 As Exception
                End Try
            End Try

            Try
                ' Create-only, with no upgrade branch. Temp_ID must reference an existing
                ' Template_Creation row.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Template_EnterpriseInfo] (Sc_No counter(1,1),[Temp_ID] integer NOT NULL,[Template_Name] varchar(255) NULL,[Company_Name] varchar(250) NULL,[address] MEMO NULL,[TaskNo] varchar(255) NULL,[city] varchar(255) NULL,[State] varchar(255) NULL,[Pincode] varchar(255) NULL,[email_address] varchar(255) NULL,[phone_no] varchar(255) NULL,[fax] varchar(255) NULL,[contact_person] varchar(255) NULL,[Active_Status] YesNo,[Task_Date] datetime NULL,  PRIMARY KEY(Sc_No),  FOREIGN KEY(Temp_ID) REFERENCES Template_Creation(Temp_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                ' Captured once, so all four seeded rows get the same Create_Date.
                Dim date_Creation As Date = Now.Date
                ' The CREATE and the seed INSERTs share one Try. The four rows are written only
                ' when the table is new, so an existing table is never seeded twice. If one insert
                ' fails, the rest are skipped, and they are not retried on the next start because
                ' the CREATE then fails.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Template_Category] (CAT_ID counter(1,1), [Category_Name] varchar(255) NOT NULL,[Create_Date] datetime NULL, PRIMARY KEY(CAT_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                ' Access date literals between # signs are read month first. The invariant
                ' MM/dd/yyyy format keeps that order whatever the machine's culture is: the 5th of
                ' March becomes 03/05 followed by the year. On a new table, CAT_ID is numbered 1
                ' to 4 in insert order.
                cmd = New OleDbCommand("Insert into [Template_Category] ([Category_Name],[Create_Date]) values ('AnalyTIcs Tests',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Category] ([Category_Name],[Create_Date]) values ('Business Process Tests',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Category] ([Category_Name],[Create_Date]) values ('Compliance Tests',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Category] ([Category_Name],[Create_Date]) values ('Audit Tests',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

            Try
                Dim date_Creation As Date = Now.Date
                ' Test_Type must hold an existing Template_Category.CAT_ID, such as 1 to 4 from
                ' the seed above, so this table must be created after Template_Category.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Template_Type] (T_ID counter(1,1), [Type_Name] varchar(255) NOT NULL, [Description] varchar(255) NULL, [Create_Date] datetime NULL,[Test_Type] integer Not NULL, PRIMARY KEY(T_ID), FOREIGN KEY(Test_Type) REFERENCES Template_Category(CAT_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                Dim date_Creation As Date = Now.Date
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Template_Area] (AID counter(1,1),[T_ID] integer NOT NULL,[AreaName] varchar(255) NULL,[CreateDate] datetime NULL,PRIMARY KEY(AID), FOREIGN KEY(T_ID) REFERENCES Template_Type(T_ID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                Dim date_Creation As Date = Now.Date
                ' Declares two foreign keys, to Template_Type.T_ID and to Template_Area.AID, so it
                ' must come after both of those tables.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Template_Test] (Test_ID counter(1,1),[T_ID] integer NOT NULL,[AID] integer NOT NULL,[TestName] varchar(255) NULL,[TestCriteria] varchar(255) NULL,[CreateDate] datetime NULL,[TestRisk] varchar(255) NULL, PRIMARY KEY(Test_ID), FOREIGN KEY(T_ID) REFERENCES Template_Type(T_ID),FOREIGN KEY(AID) REFERENCES Template_Area(AID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Try
                Dim date_Creation As Date = Now.Date
                ' Same create-then-seed pattern as Template_Category. On a new table, the six
                ' criteria get CID 1 to 6 in the order they are inserted below.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Template_Criteria] (CID counter(1,1), [Criteria_Name] varchar(255) NOT NULL, [Create_Date] datetime NULL,  PRIMARY KEY(CID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Completeness',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Existence',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Valuation',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Correctness',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Disclosure',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Criteria] ([Criteria_Name],[Create_Date]) values ('Cut Off',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

            Try
                Dim date_Creation As Date = Now.Date
                ' Seeded once, on creation. RID runs 1, 2, 3 for the rows labelled High (3),
                ' Medium (2) and Low (1), so RID order is the reverse of the number shown in each
                ' label.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [Template_Risk] (RID counter(1,1), [Risk_Name] varchar(255) NOT NULL, [Create_Date] datetime NULL,  PRIMARY KEY(RID));", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [Template_Risk] ([Risk_Name],[Create_Date]) values ('High (3)',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Risk] ([Risk_Name],[Create_Date]) values ('Medium (2)',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("Insert into [Template_Risk] ([Risk_Name],[Create_Date]) values ('Low (1)',#" & date_Creation.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#);", connection)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

            Try
                Dim cmd As New OleDbCommand()
                Dim registryValueResult As String = Nothing
                Try
                    ' One Yes/No status row per panel. Its rows, the matching registry values and
                    ' the ribbon group visibility are all written by the branches below, which are
                    ' chosen by the value of registryValueResult.
                    cmd = New OleDbCommand("Create Table [EnableOfTCAATStatus] (sc_no counter(1,1), [Panel_Name] Text (255), [Panel_Status] YesNo);", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                Catch ex As Exception
                    ' The updates address rows by sc_no 1 to 3. These are the AutoNumbers given,
                    ' in order, to the Export, Import and Data Conversion rows inserted in the
                    ' matching branch further down.
                    If registryValueResult = "Both" Then
                        cmd = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=1", connection)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                        cmd = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=2", connection)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                        cmd = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=3", connection)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                        Try
                            Dim JavaVMPath As String = "MicrosoftWave3XL\\JavaVM"
                            Dim oRegKey As Microsoft.Win32.RegistryKey
                            oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                            oRegKey = oRegKey.CreateSubKey(JavaVMPath)
                            Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
                            oRegKey.SetValue("gReP1", "1")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
                            oRegKey.SetValue("gReP2", "1")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
                            oRegKey.SetValue("gReP3", "1")
                        Catch ex2 As Exception
                        End Try
                    ElseIf registryValueResult = "T-CAAT" Then
                        cmd = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=1", connection)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                        cmd = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 0 Where [sc_no]=2", connection)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                        cmd = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 0 Where [sc_no]=3", connection)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()

                        Try
                            Dim JavaVMPath As String = "MicrosoftWave3XL\\JavaVM"
                            Dim oRegKey As Microsoft.Win32.RegistryKey
                            oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                            oRegKey = oRegKey.CreateSubKey(JavaVMPath)
                            Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
                            oRegKey.SetValue("gReP1", "1")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
                            oRegKey.SetValue("gReP2", "0")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
                            oRegKey.SetValue("gReP3", "0")
                        Catch ex2 As Exception
                        End Try
                    ElseIf registryValueResult = "E2Tally-Soft" Then
                        cmd = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 0 Where [sc_no]=1", connection)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                        cmd = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=2", connection)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                        cmd = New OleDbCommand("Update [EnableOfTCAATStatus] Set [Panel_Status]= 1 Where [sc_no]=3", connection)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                        Try
                            Dim JavaVMPath As String = "MicrosoftWave3XL\\JavaVM"
                            Dim oRegKey As Microsoft.Win32.RegistryKey
                            oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                            oRegKey = oRegKey.CreateSubKey(JavaVMPath)
                            Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
                            oRegKey.SetValue("gReP1", "0")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
                            oRegKey.SetValue("gReP2", "1")
                            Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
                            oRegKey.SetValue("gReP3", "1")
                        Catch ex2 As Exception
                        End Try
                    End If
                End Try

                If registryValueResult = "Both" Then
                    cmd = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Export From Tally',1)", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                    cmd = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Import To Tally',1)", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                    cmd = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Data Conversion Tool',1)", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()

                    Try
                        Dim JavaVMPath As String = "MicrosoftWave3XL\\JavaVM"
                        Dim oRegKey As Microsoft.Win32.RegistryKey
                        oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                        oRegKey = oRegKey.CreateSubKey(JavaVMPath)
                        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
                        oRegKey.SetValue("gReP1", "1")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
                        oRegKey.SetValue("gReP2", "1")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
                        oRegKey.SetValue("gReP3", "1")
                    Catch ex2 As Exception
                    End Try
                ElseIf registryValueResult = "T-CAAT" Then
                    cmd = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Export From Tally',1)", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                    cmd = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Import To Tally',0)", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                    cmd = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Data Conversion Tool',0)", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()

                    Try
                        Dim JavaVMPath As String = "MicrosoftWave3XL\\JavaVM"
                        Dim oRegKey As Microsoft.Win32.RegistryKey
                        oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                        oRegKey = oRegKey.CreateSubKey(JavaVMPath)
                        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
                        oRegKey.SetValue("gReP1", "1")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
                        oRegKey.SetValue("gReP2", "0")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
                        oRegKey.SetValue("gReP3", "0")
                    Catch ex2 As Exception
                    End Try
                ElseIf registryValueResult = "E2Tally-Soft" Then
                    cmd = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Export From Tally',0)", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                    cmd = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Import To Tally',1)", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                    cmd = New OleDbCommand("Insert Into [EnableOfTCAATStatus] ([Panel_Name],[Panel_Status]) Values ('Data Conversion Tool',1)", connection)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()

                    Try
                        Dim JavaVMPath As String = "MicrosoftWave3XL\\JavaVM"
                        Dim oRegKey As Microsoft.Win32.RegistryKey
                        oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                        oRegKey = oRegKey.CreateSubKey(JavaVMPath)
                        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
                        oRegKey.SetValue("gReP1", "0")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
                        oRegKey.SetValue("gReP2", "1")
                        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
                        oRegKey.SetValue("gReP3", "1")
                    Catch ex2 As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try

            Try
                ' Create and seed share one Try. On a new table, the ten panel rows get sc_no 1 to
                ' 10 in insert order, each with status 1.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [TCAATPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Configure',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Documents',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Accounting',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Inventory',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('CostCentre',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Payroll',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('GST',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Reports',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()

                ' Reached only when the CREATE and all ten inserts succeed, so the registry values
                ' are written once, for a new table, and are not reset on later starts.
                Dim JavaVMPath As String = "MicrosoftWave3XL\\JavaVM"
                Dim oRegKey As Microsoft.Win32.RegistryKey
                ' OpenSubKey with True opens the current user's Software key for writing.
                ' CreateSubKey opens the subkey if it exists or creates it, so repeating these
                ' lines is harmless.
                oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                oRegKey = oRegKey.CreateSubKey(JavaVMPath)
                ' Ten values, gReP1 to gReP10, are set to the string "1", the same count as the
                ' panel rows seeded above.
                oRegKey.SetValue("gReP1", "1")
                oRegKey.SetValue("gReP2", "1")
                oRegKey.SetValue("gReP3", "1")
                oRegKey.SetValue("gReP4", "1")
                oRegKey.SetValue("gReP5", "1")
                oRegKey.SetValue("gReP6", "1")
                oRegKey.SetValue("gReP7", "1")
                oRegKey.SetValue("gReP8", "1")
                oRegKey.SetValue("gReP9", "1")
                oRegKey.SetValue("gReP10", "1")


            Catch ex As Exception
            End Try

            Try
                ' Same pattern as TCAATPanel_Details but with nine rows, sc_no 1 to 9, and no
                ' registry writes.
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [TCAATProPanel_Details] (sc_no counter(1,1),[Panel_Name] text (255),[Panel_Status] YesNo);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Configure',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Profile',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Accounting',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Inventory',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('CostCentre',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Registers',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Analyse',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Documents',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                cmd = New OleDbCommand("Insert into [TCAATProPanel_Details] ([Panel_Name],[Panel_Status]) values ('Utilities',1)", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
            End Try

            Dim result As String = Nothing
            Try
                ' This CREATE has no Panel, Menu, Plan or Status columns. Any failure at all, not
                ' only an existing table, sets result to "Existing".
                Dim cmd As OleDbCommand = New OleDbCommand("Create Table [eCAAT_MostUsedFunctions] (sc_no counter(1,1),[Function_Name] text (255),[NoOfOccurance] Long,[LastUsed] Datetime);", connection)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                result = "Created"
            Catch ex As Exception
                result = "Existing"
            End Try

            Try
                Dim task_Schdlr As OleDbCommand = New OleDbCommand("Create Table [Task_Schedular] (SL_NO counter(1,1),TaskName Varchar(255) NOT NULL,Author Varchar(255) NOT NULL,Description Memo NULL,TaskType Varchar(255) NULL,  TriggerType Varchar(255) NULL,StartBoundary Varchar(255) NULL,Recur_value Varchar(10) NULL,SCH_WeekDay_Names Varchar(255) NULL,SCH_Month_Names Varchar(255) NULL,  SCH_Days Varchar(255) NULL,Random_Delay bit,Random_Delay_Value Varchar(255) NULL,Task_Repeat bit,Task_Repeat_Value Varchar(255) NULL,  Task_Repeat_Duration Varchar(255) NULL,After_Task_Repeat_Duration bit,Trigger_Execution_TimeLimit_Status bit,  Trigger_Execution_TimeLimit_Value Varchar(255) NULL,EndBoundary_Status bit,  EndBoundary_Value Varchar(255) NULL,Trigger_Enabled bit,Actions Varchar(255) NULL,Program_or_Script Varchar(255) NULL,Arguments Varchar(255) NULL,  Idle_Status bit,Computer_Idle_Value Varchar(255) NULL,Computer_Wait_Idle_Value Varchar(255) NULL,Ceases_To_be_Idle bit,Restart_idle_resumes bit,  Computer_is_on_AC_Power bit,Computer_is_on_Battery_Power bit,Wake_the_Computer bit,Allow_Demand bit,Missed_Task_Run_As_Possible bit,  Task_Fails_Restart_every_Status bit,Task_Fails_Restart_every_Time Varchar(255) NULL,Task_Fails_Restart_every_Attempt Varchar(255) NULL,  Settings_Execution_Time_Limit_Status bit,Settings_Execution_Time_Limit Varchar(255) NULL,Allow_Hard_Terminate bit,Delete_task_After_Status bit,  Delete_task_After_Value Varchar(255) NULL,Multiple_Instance_Option Varchar(255) NULL,Created_Date datetime,Status bit,[Wakeup_Mode] varchar(255),[SchedulerType] Varchar(20) NULL,PRIMARY KEY(SL_NO));", connection)
                task_Schdlr.ExecuteNonQuery()
                task_Schdlr.Cancel()
            Catch ex As Exception
                Try
                    Dim task_Schdlr As OleDbCommand = New OleDbCommand("Alter Table [Task_Schedular] Add Column [Wakeup_Mode] Varchar(255) NULL;", connection)
                    task_Schdlr.ExecuteNonQuery()
                    task_Schdlr.Cancel()
                Catch ex1 As Exception
                End Try

                Try
                    Dim task_Schdlr As OleDbCommand = New OleDbCommand("Alter Table [Task_Schedular] Add Column [SchedulerType] Varchar(20) NULL;", connection)
                    task_Schdlr.ExecuteNonQuery()
                    task_Schdlr.Cancel()
                Catch ex1 As Exception
                End Try
            End Try

            Try
                Dim strSql As String = Nothing
                Dim reader As OleDbDataReader
                Dim bolMenuListExists As Boolean = False
                ' A second connection to the same file and password. It is used for the probe and
                ' the drop, and it is disposed at End Using.
                Using cnPopul As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + file_Path_To_Create_Prisarex_Mdb + "\Prisarex.mdb;Jet OLEDB:Database Password=" & GlobalVariable1.pwd & ";")
                    cnPopul.Open()
                    If result = "Existing" Then
                        Try
                            strSql = "Select Top 1 [Panel] from [eCAAT_MostUsedFunctions] order by [NoOfOccurance] desc"
                            Using cmSel As New OleDbCommand(strSql, cnPopul)
                                reader = cmSel.ExecuteReader
                                ' With Top 1, at most one row comes back. Reading it is enough to
                                ' show the table has data.
                                While reader.Read
                                    bolMenuListExists = True
                                End While
                                reader.Close()
                            End Using
                        Catch ex As Exception
                        End Try
                    End If
                    If bolMenuListExists = False Then
                        strSql = Nothing
                        strSql = "Drop Table [eCAAT_MostUsedFunctions]"
                        Using cm As New OleDbCommand(strSql, cnPopul)
                            cm.ExecuteNonQuery()
                        End Using
                        ' HDR=Yes makes the first worksheet row the column names, so the bracketed
                        ' names in the query must match those headers exactly.
                        Using cnExcel As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx;Extended Properties=""Excel 12.0;HDR=Yes;""")
                            Using cmPopul As New OleDbCommand
                                cmPopul.Connection = cnExcel
                                ' SELECT INTO with the [MS Access;database=...] target creates
                                ' eCAAT_MostUsedFunctions in Prisarex.mdb from the Most_Used
                                ' sheet. This is why the old table is dropped first. The
                                ' expression now as [LastUsed] stamps every imported row with the
                                ' current time.
                                cmPopul.CommandText = "Select [sc_no],[Panel],[Menu],[Function_Name],[NoOfOccurance],now as [LastUsed],[Plan],[Status] Into [MS Access;database=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb].[eCAAT_MostUsedFunctions] from [Most_Used$] "
                                If cnExcel.State = ConnectionState.Open Then cnExcel.Close()
                                cnExcel.Open()
                                cmPopul.ExecuteNonQuery()
                            End Using
                        End Using
                    End If
                    connection.Close()
                End Using
            Catch ex As Exception
            End Try

            Try
                Using cnExcel As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx;Extended Properties=""Excel 12.0;HDR=Yes;""")
                    Using cmPopul As New OleDbCommand
                        cmPopul.Connection = cnExcel
                        ' Builds Menu_List in Prisarex.mdb from the workbook's eCAAT sheet with
                        ' SELECT INTO, reading the same workbook as the import above.
                        cmPopul.CommandText = "Select [ID],[Panel],[Menu],[Function],[Plan],[Status] Into [MS Access;database=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb].[Menu_List] from [eCAAT$] "
                        If cnExcel.State = ConnectionState.Open Then cnExcel.Close()
                        cnExcel.Open()
                        cmPopul.ExecuteNonQuery()
                    End Using
                End Using
                ' The workbook is deleted on success here and on failure in the Catch. Both
                ' imports must therefore run before this point, because neither can read the file
                ' after it is gone.
                File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx")
            Catch ex As Exception
                File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx")
            End Try

            ' Final close, reached when every earlier step either succeeded or was caught inside
            ' its own Try.
            connection.Close()
        Catch ex As Exception
        End Try
    End Sub

End Class
