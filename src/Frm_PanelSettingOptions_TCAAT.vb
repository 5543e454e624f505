' Lets the user choose which of three ribbon groups are shown, then saves that choice to a
' database table and the current user's registry and applies it to the ribbon. On load, the check
' boxes are set from GlobalVariable1.TC_PanelStatus_Arry, where indexes 0, 1 and 2 match panel
' rows Sc_No 1, 2 and 3. On OK, the same three states go to the table, to registry values gReP1 to
' gReP3, and to ribbon visibility, and then GlobalVariable1.TCAAT_PanelEnableDisable is called.
' Saving only happens while Rb_NormalMenu is checked.
Imports Microsoft.Win32
Imports System.Data.OleDb

Public Class Frm_PanelSettingOptions_TCAAT

    'Public used in Group ARR
    Private m_ctlTriStateTreeView As TriStateTreeView
    Public Mainnode As TreeNode
    Public Parentnode As TreeNode
    Public childnode As TreeNode
    Public childnode1 As TreeNode
    Public childCount As Integer = 0
    Public SelGroupName As String = Nothing


    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click

        ' When Rb_NormalMenu is not checked, nothing is saved and the form just closes.
        If Rb_NormalMenu.Checked = True Then
            ' These are created up front so the Catch can call Close even if the real connection
            ' fails to open.
            Dim DB_con = New OleDbConnection
            Dim DB_Command = New OleDbCommand

            Try
                DB_con = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
                DB_con.Open()

                'Export From Tally
                Dim str_query As String = "Update [TCAATPanel_Details] Set [Panel_Status]=" & Chk_TC_ExportFromTally.CheckState & " where [Sc_No]=1"
                DB_Command = New OleDbCommand(str_query, DB_con)
                DB_Command.ExecuteNonQuery()

                'Import To Tally
                str_query = "Update [TCAATPanel_Details] Set [Panel_Status]=" & Chk_TC_ImportToTally.CheckState & " where [Sc_No]=2"
                DB_Command = New OleDbCommand(str_query, DB_con)
                DB_Command.ExecuteNonQuery()

                'Data Conversion Tool
                str_query = "Update [TCAATPanel_Details] Set [Panel_Status]=" & Chk_TC_DataConversionTools.CheckState & " where [Sc_No]=3"
                DB_Command = New OleDbCommand(str_query, DB_con)
                DB_Command.ExecuteNonQuery()

                ' If any update throws, the later updates are skipped and the database is left
                ' partly updated.
                DB_Command.Cancel()
                DB_con.Close()
            Catch ex As Exception
                DB_con.Close()
            End Try

            'Updating the Modules to the registry for Ribbon Initialize
            Try
                'Registry with Sub Key.
                Dim SubKey As String = "MicrosoftWave3XL\\JavaVM"
                Dim regKey As RegistryKey
                ' Opened writable so CreateSubKey below can add the key; CreateSubKey opens the
                ' key if it already exists.
                regKey = Registry.CurrentUser.OpenSubKey("Software", True)

                'If the SubKey Doesn't exist then it creates it.
                regKey = regKey.CreateSubKey(SubKey)

                'Updating the changes in the Ribbon accordingly
                If Chk_TC_ExportFromTally.Checked = True Then
                    Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
                    regKey.SetValue("gReP1", "1")
                Else
                    Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
                    regKey.SetValue("gReP1", "0")
                End If

                If Chk_TC_ImportToTally.Checked = True Then
                    Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
                    regKey.SetValue("gReP2", "1")
                Else
                    Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
                    regKey.SetValue("gReP2", "0")
                End If

                If Chk_TC_DataConversionTools.Checked = True Then
                    Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
                    regKey.SetValue("gReP3", "1")
                Else
                    Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
                    regKey.SetValue("gReP3", "0")
                End If


            Catch ex As Exception

            End Try


            'Enable-Disable Ribbons
            GlobalVariable1.TCAAT_PanelEnableDisable()

        End If

        Me.Close()

    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click

        ' Opens the ByPanel.html topic from the help file path held in GlobalVariable1.
        Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "ByPanel.html")

    End Sub

    Private Sub Frm_PanelSettingOptions_TCAAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            'Checked or Unchecked
            If GlobalVariable1.TC_PanelStatus_Arry(0) = "1" Then
                Chk_TC_ExportFromTally.Checked = True
            Else
                Chk_TC_ExportFromTally.Checked = False
            End If

            If GlobalVariable1.TC_PanelStatus_Arry(1) = "1" Then
                Chk_TC_ImportToTally.Checked = True
            Else
                Chk_TC_ImportToTally.Checked = False
            End If

            If GlobalVariable1.TC_PanelStatus_Arry(2) = "1" Then
                Chk_TC_DataConversionTools.Checked = True
            Else
                Chk_TC_DataConversionTools.Checked = False
            End If


        Catch ex As Exception

        End Try


    End Sub

    Private Sub Rb_NormalMenu_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_NormalMenu.CheckedChanged

        If Rb_NormalMenu.Checked Then
            Group_NormalMenu.Enabled = True
            Group_NormalMenu.Visible = True
        Else
            ' Unchecking only disables the group and leaves it visible, while checking both
            ' enables and shows it.
            Group_NormalMenu.Enabled = False

        End If

    End Sub

    Private Sub Btn_UnZip_Click(sender As Object, e As EventArgs) Handles Btn_UnZip.Click

        ' Uses the Windows Shell to extract the zip's items into the folder created below.
        Dim objShell As New Shell32.Shell

        System.IO.Directory.CreateDirectory("D:\TestUnZip")

        Dim objFolder1 As Shell32.Folder
        objFolder1 = objShell.NameSpace("D:\TestUnZip")

        Dim objFolder2 As Shell32.Folder
        objFolder2 = objShell.NameSpace("D:\eCAAT_Setup_Patch_15.12.01.01.zip")

        ' Option 4 asks the shell not to show a progress dialog while copying.
        objFolder1.CopyHere(objFolder2.Items, 4)


    End Sub

    ''' <summary>
    ''' Rebuilds the three favourite lists from green-coloured nodes up to four levels deep. For
    ''' each green child, its text and tag are added at the same index of
    ''' FavouriteFunctionSelectedList and FavouriteFunctionSelectedTag. Its parent's tag goes to
    ''' FavouriteMenuSelectedList once per parent. For example, a root R with green children A and B
    ''' gives a menu list of [R] and function lists [A, B].
    ''' </summary>
    Private Sub StoreSelectedFavouriteMenu()

        ' All three lists are cleared first, so a failed walk leaves them partly filled instead of
        ' stale.
        GlobalFunctions.FavouriteMenuSelectedList.Clear()
        GlobalFunctions.FavouriteFunctionSelectedList.Clear()
        GlobalFunctions.FavouriteFunctionSelectedTag.Clear()

        Try

            For Each nodex As TreeNode In m_ctlTriStateTreeView.Nodes
                Dim SelectedFlag As Boolean = False
                Try
                    ' A green root node adds its own tag directly, separately from the per-parent
                    ' tags added for its children.
                    If nodex.ForeColor = Color.Green Then

                        GlobalFunctions.FavouriteMenuSelectedList.Add(nodex.Tag)

                    End If

                Catch ex As Exception

                End Try

                For Each node1 As TreeNode In nodex.Nodes
                    Dim SelectedFlag1 As Boolean = False
                    Try
                        If node1.ForeColor = Color.Green Then

                            ' The flag limits the parent's tag to one entry no matter how many of
                            ' its children are green, and resets for each parent.
                            If SelectedFlag = False Then
                                GlobalFunctions.FavouriteMenuSelectedList.Add(nodex.Tag)
                            End If

                            GlobalFunctions.FavouriteFunctionSelectedList.Add(node1.Text)
                            GlobalFunctions.FavouriteFunctionSelectedTag.Add(node1.Tag)
                            SelectedFlag = True
                        End If
                    Catch ex As Exception

                    End Try
                    ' Deeper levels have no inner Try, so an error here ends the whole walk
                    ' through the outer Catch.
                    For Each node2 As TreeNode In node1.Nodes
                        Dim SelectedFlag2 As Boolean = False
                        If node2.ForeColor = Color.Green Then

                            If SelectedFlag1 = False Then
                                GlobalFunctions.FavouriteMenuSelectedList.Add(node1.Tag)
                            End If

                            GlobalFunctions.FavouriteFunctionSelectedList.Add(node2.Text)
                            GlobalFunctions.FavouriteFunctionSelectedTag.Add(node2.Tag)
                            SelectedFlag1 = True
                        End If


                        For Each node3 As TreeNode In node2.Nodes
                            If node3.ForeColor = Color.Green Then

                                If SelectedFlag2 = False Then
                                    GlobalFunctions.FavouriteMenuSelectedList.Add(node2.Tag)
                                End If

                                GlobalFunctions.FavouriteFunctionSelectedList.Add(node3.Text)
                                GlobalFunctions.FavouriteFunctionSelectedTag.Add(node3.Tag)
                                SelectedFlag2 = True
                            End If

                        Next
                    Next

                Next
            Next
        Catch ex As Exception

        End Try


    End Sub


End Class
