' Sets up the add-in's working folders and database under GlobalVariable1.pfFolderPath, and
' responds to Excel application events. On first run, setup creates a password-protected Access
' database with three tables and opens the shared folders to Everyone. It then creates per-user
' folders named after Environment.UserName. Helpers compute a repeated digit sum and convert text
' to and from hex with Rijndael from the Encryption library, using a password string as the key.
' Event handlers check protection flags on GlobalVariable1 to block right-click, save and print,
' clear Current_TabName when a sheet changes, and remove menus on shutdown or when a workbook
' deactivates.
Imports System.IO
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Security.Cryptography

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

#Region " Folders creation and file validation "

    Private Sub Create_Tree_DB_file_And_Create_Folders_in_ProgramDATA()
        Dim FldrPath As String
        FldrPath = GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT"
        Dim connstring As String = Nothing
        ' This string is only used to open the database just created below. If Tree_DB.mdb already
        ' exists, the connection is never opened.
        connstring = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & FldrPath & "\Tree_DB.mdb;Jet OLEDB:Database Password=" & GlobalVariable1.gWinPwd & ";"
        Dim con As New OleDbConnection(connstring)
        Try
            ' The database and its tables are created only when the file is absent. An existing
            ' file is left as it is, whatever tables it holds.
            If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\Tree_DB.mdb") = True Then
            Else
                Try
                    ' CreateDirectory also makes every missing parent, so this one call builds
                    ' PRISAREX, T_CAAT and License. Permissions are then granted from the top
                    ' folder down.
                    Directory.CreateDirectory(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\License")
                    GiveFUllPermissionsToFolder(GlobalVariable1.pfFolderPath & "\PRISAREX", "Everyone")
                    GiveFUllPermissionsToFolder(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT", "Everyone")
                    GiveFUllPermissionsToFolder(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\License", "Everyone")
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try

                Dim cat As New ADOX.Catalog()
                ' If folder creation failed above, Create throws. The outer Catch then closes the
                ' connection and skips every per-user folder step below.
                cat.Create("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & FldrPath & "\Tree_DB.mdb;Jet OLEDB:Database Password=" & GlobalVariable1.gWinPwd & ";")
                cat = Nothing

                con.Open()

                Using cmd1 As New OleDbCommand("create table Java([CompID] Memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[WPPS] Memo)", con)
                    cmd1.ExecuteNonQuery()
                    cmd1.Cancel()
                End Using

                Using cmd2 As New OleDbCommand("Create table Java_T ([CompID] memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[UserId] Memo,[OFID] Memo,[MFID] Memo,[YFID] Memo,[Yahoo] Memo,[UUID]  Memo,[KLID] Memo,[Digit16] Memo,[TMAID] Memo,[LANG] Memo)", con)
                    cmd2.ExecuteNonQuery()
                    cmd2.Cancel()
                End Using

                'Change Template
                Try
                    ' This table has its own Try, so a failure here still lets the per-user
                    ' folders be created.
                    Using cmd3 As New OleDbCommand("Create table Java_CT ([CompID] memo,[FUID] Memo,[RFID] Memo,[WID] Memo,[UserId] Memo,[OFID] Memo,[MFID] Memo,[YFID] Memo,[Yahoo] Memo,[UUID]  Memo,[KLID] Memo,[Digit16] Memo,[TCTAID] Memo,[LANG] Memo)", con)
                        cmd3.ExecuteNonQuery()
                        cmd3.Cancel()
                    End Using
                Catch ex As Exception
                End Try


            End If
            'Temp Folders

            If Directory.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName) = True Then
            Else
                Try
                    Directory.CreateDirectory(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName)

                    GiveFUllPermissionsToFolder(GlobalVariable1.pfFolderPath & "\PRISAREX", "Everyone")
                    GiveFUllPermissionsToFolder(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT", "Everyone")
                    GiveFUllPermissionsToFolder(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName, "Everyone")

                Catch ex As Exception

                End Try

            End If

            ' File.Exists returns False for a folder path, so CreateDirectory runs on every call.
            ' It changes nothing when the folder already exists.
            If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles") = True Then
            Else
                Try
                    Directory.CreateDirectory(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles")
                Catch ex As Exception

                End Try

            End If

            'Created Folder For Change Template Files
            If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates") = True Then
            Else
                Try
                    Directory.CreateDirectory(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates")
                    ' The second folder sits under WINCER rather than PRISAREX. It shares one Try
                    ' with the first, so it is skipped if the first call throws.
                    Directory.CreateDirectory(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates")
                Catch ex As Exception

                End Try

            End If

            'For backup file
            If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\UndoFiles") = True Then
            Else
                Try
                    Directory.CreateDirectory(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\UndoFiles")
                Catch ex As Exception

                End Try

            End If

            'For eC_WB file
            If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\eC_WB") = True Then
            Else
                Try
                    Directory.CreateDirectory(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\eC_WB")
                Catch ex As Exception

                End Try

            End If
            ' Closing a connection that was never opened does nothing, which covers the case where
            ' the database already existed.
            con.Close()
        Catch ex As Exception
            con.Close()
            Console.WriteLine(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sums the digits repeatedly until one digit remains. For example, "4721" gives 14, then "14"
    ''' gives 5, so the result is "5". An empty string returns "0".
    ''' </summary>
    Private Function CheckSum(ByVal SerialNo As String) As String
        Dim fnTotal As Integer

Begin:
        fnTotal = 0

        'add individual digits together
        For Each tmpChar As Char In SerialNo
            Console.WriteLine(tmpChar.ToString)
            ' CInt throws on any non-digit character, and the exception is not caught here.
            fnTotal += CInt(tmpChar.ToString)
        Next

        'check if still more than 1 digit
        If Len(CStr(fnTotal)) > 1 Then
            ' The total is converted to a string so the loop can sum its digits on the next pass.
            SerialNo = fnTotal
            GoTo Begin
        End If

        Return fnTotal
    End Function

    ''' <summary>
    ''' Reads pHexStream as hex and decrypts it with gwinpwd as the key. Any failure, including bad
    ''' hex or a wrong key, returns Nothing instead of throwing. The key is used as passed, with no
    ''' cut to 16 characters.
    ''' </summary>
    Private Function Decrypt(ByRef gwinpwd As String, ByVal pHexStream As String) As String
        Dim sText As String
        Try

            Dim objCSharp As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
            Dim objEncryption As New Encryption.Data()

            objEncryption.Hex = pHexStream
            Dim objImage As Encryption.Data = objCSharp.Decrypt(objEncryption, New Encryption.Data(gwinpwd))
            sText = objImage.Text

        Catch ex As Exception
            sText = Nothing
        End Try
        Return sText
    End Function

    ''' <summary>
    ''' Because gwinpwd is ByRef, a key longer than 16 characters is shortened in the caller's
    ''' variable too. Text that is empty or only whitespace returns String.Empty without encrypting.
    ''' The result is hex, the form that Decrypt reads.
    ''' </summary>
    Private Function EncryptJustMeBoth(ByRef gwinpwd As String, ByVal pTextToEncrypt As String) As String
        If gwinpwd.Length > 16 Then
            gwinpwd = gwinpwd.Substring(0, 16)
        End If
        If pTextToEncrypt.Trim.Length = 0 Then
            Return String.Empty
        End If
        Dim objData As New Encryption.Data(gwinpwd)
        Dim objCSharp As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
        Dim objEncrypted As Encryption.Data = objCSharp.Encrypt(New Encryption.Data(pTextToEncrypt), objData)
        Return objEncrypted.ToHex()
    End Function

    ''' <summary>
    ''' Builds an Allow rule for "Everyone" with container and object inheritance, so new subfolders
    ''' and files pick it up. It writes the rule back to the folder. A caller without rights to
    ''' change the ACL gets an exception, which the setup code catches.
    ''' </summary>
    Public Shared Sub GiveFUllPermissionsToFolder(ByVal CurentPath As String, Optional ByVal DomainUser As String = "Everyone")

        Dim currentPathDir As String = CurentPath
        Dim domangAndUser As String = "Everyone"
        Dim DirInfo As New IO.DirectoryInfo(currentPathDir)
        Dim DirSec As System.Security.AccessControl.DirectorySecurity = DirInfo.GetAccessControl(System.Security.AccessControl.AccessControlSections.Access)
        Dim FSR As System.Security.AccessControl.FileSystemAccessRule
        Dim FSRights As Integer = 0 ' bitwise mask to be calculated
        FSRights = 2032127 ' A value indicating full access to the directory or file.
        FSR = New System.Security.AccessControl.FileSystemAccessRule(domangAndUser, CType(FSRights, System.Security.AccessControl.FileSystemRights),
          System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
          System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow)
        DirSec.AddAccessRule(FSR)
        ' SetAccessRule replaces existing Allow rules for the same identity with this one, so the
        ' ACL ends up with a single full-access entry for it.
        DirSec.SetAccessRule(FSR)
        DirInfo.SetAccessControl(DirSec)
    End Sub

#End Region

#Region "Old Menu items and Application events"

    ''' <summary>
    ''' Alerts and screen updating are off only while the undo file is deleted. File.Delete does not
    ''' throw for a missing file, and any other error is swallowed.
    ''' </summary>
    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            File.Delete(GlobalVariable1.UndoFileLocation)
        Catch ex As Exception

        End Try


        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        DeleteMenu()

    End Sub

    Private Sub Application_WorkbookBeforeClose(ByVal Wb As Workbook, ByRef Cancel As Boolean)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Both settings end up True whatever they were before the workbook closed.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Application_SheetActivate(ByVal Sh As Object)

    End Sub

    Private Sub Application_WorkbookDeactivate(ByVal Wb As Workbook)
        DeleteMenu()
    End Sub

    Private Sub Application_WorkSheetChanges(ByVal sh As Object, ByVal Wb As Microsoft.Office.Interop.Excel.Range)
        GlobalVariable1.Current_TabName = Nothing
    End Sub

    Private Sub Application_SheetBeforeRightClick(ByVal Sh As Object, ByVal Target As Microsoft.Office.Interop.Excel.Range, ByRef Cancel As Boolean)
        If GlobalVariable1.RightClickProtect = True Then
            ' Setting Cancel to True suppresses Excel's context menu for this click.
            Cancel = True
            MessageBox.Show("Right click option is not allowed", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If


    End Sub

    Private Sub Application_WorkbookBeforeSave(ByVal Wb As Workbook, ByVal SaveAsUI As Boolean, ByRef Cancel As Boolean)

        If GlobalVariable1.SaveAsProtect = True Then
            ' Cancel stops the save whether it came from Save or Save As, because Excel raises
            ' this event for both.
            Cancel = True
            SaveAsUI = False
            MessageBox.Show("Save As cannot be performed on the selected sheet", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

    End Sub

    Private Sub Application_WorkbookBeforePrint(ByVal Wb As Workbook, ByRef Cancel As Boolean)

        If GlobalVariable1.PrintProtect = True Then
            Cancel = True
            MessageBox.Show("Print cannot be performed on the selected sheet", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

    End Sub

    Private Sub Application_WorkbookNewSheet(ByVal Wb As Workbook, ByVal Sh As Object)
        If GlobalVariable1.FunProtect = True Then
            ' This event has no Cancel argument, so the sheet has already been added when the
            ' message appears.
            MessageBox.Show("New sheet cannot be added on the selected workbook", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
    End Sub

#End Region

#Region " Declaration For Menus "





    'Accounts

    'Inventory

    'Cost Centre


    'Payroll

    'GST

#End Region

End Class
