' Shows a searchable catalogue of runnable functions in one grid and launches the one the user
' picks. On load, an embedded workbook is written to disk and imported into a freshly dropped
' Menu_List table of the local database, and most views then read that table: the active
' catalogue, text filters on Panel, Menu or Function, functions found in the run history, and
' saved favourites. The GlobalVariable1 flags TCAAT_SearchBtn and TCAATPro_SearchBtn, compared as
' the text "True" with the first one tested first, pick the plan in the catalogue queries and the
' favourite table. The radio and text handlers unbind the grid, clear its rows and columns, fill a
' new DataTable and rebind it, while form-level lists and the ds DataSet carry data between
' helpers and handlers. Run or double-click takes the Function text of the selected row, closes
' the form and calls the GlobalFunctions routine whose name test matches.
Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' Because the view handlers rebuild DGVResults1 from scratch, the column layout (Panel, Menu,
''' Function, then any extras) depends on whichever handler ran last, and the Run, double-click,
''' right-click and favourite code all read cells by position in that layout.
''' </summary>
Public Class Frm_Search_and_Run_eCAAT_BI_TS
    Dim TCAAT_Button As Boolean = False
    Dim TCAATPro_Button As Boolean = False
    ''' <summary>
    ''' Receives a copy of each table a view loads. The text-filter handlers bind to ds.Tables(0),
    ''' the earliest copy ever added, which is normally the catalogue filled during Load, not the
    ''' copy they have just added.
    ''' </summary>
    Dim ds As New DataSet
    ''' <summary>
    ''' Set by Btn_Run from the fifth cell of the selected row, and only when that cell exists.
    ''' </summary>
    Dim ModuleName As String = Nothing
    ''' <summary>
    ''' A single balloon tooltip reused for every right-click description; CellMouseLeave hides it
    ''' and FormClosed disposes it.
    ''' </summary>
    Dim DescToolTip As New ToolTip
    ''' <summary>
    ''' Imports the catalogue, then fills the grid for whichever plan flag holds "True". With
    ''' neither flag set, the grid stays empty until a radio button or search box is used.
    ''' </summary>
    Private Sub Frm_Search_and_Run_eCAAT_BI_TS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The import must run before the fill, because it drops and recreates Menu_List, which
            ' the fill queries.
            Read_From_Directory_and_create_Table()
            ' The flags are strings, so only the exact text "True" counts; when both hold it, the
            ' first branch wins.
            If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                TCAAT_Load_Events()
            ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                TCAATPro_Load_Events()
            End If
        Catch ex As Exception
            ' If anything escapes the first pass, the same import and fill run once more; this
            ' pass has no Catch of its own, so a second exception leaves Load.
            Read_From_Directory_and_create_Table()
            If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                TCAAT_Load_Events()
            ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                TCAATPro_Load_Events()
            End If
        End Try
        ' Focusing the function box does not raise its TextChanged, so the grid keeps the load
        ' result until the user types.
        Txt_FunctionName.Focus()
    End Sub

    ''' <summary>
    ''' Runs on every cell paint, so the extender's filter text stays hidden even after the extender
    ''' is reattached to the grid.
    ''' </summary>
    Private Sub DGVResults1_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles DGVResults1.CellPainting
        DataGridFilterExtender1.FilterTextVisible = False
    End Sub

    ''' <summary>
    ''' View handlers detach the extender before rebinding; this reattaches it once each new binding
    ''' is complete.
    ''' </summary>
    Private Sub DGVResults1_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DGVResults1.DataBindingComplete
        DataGridFilterExtender1.DataGridView = Me.DGVResults1
    End Sub

    ''' <summary>
    ''' Rebuilds Menu_List from the embedded workbook: write the resource to disk, drop the old
    ''' table, create the new one with SELECT INTO from the eCAAT sheet, then delete the file. Any
    ''' failure after the write shows its message and deletes the file. If the drop succeeded but
    ''' the import failed, Menu_List is left missing.
    ''' </summary>
    Private Sub Read_From_Directory_and_create_Table()
        Try
            ' The two outer Try levels keep a failed write from stopping the drop and import; the
            ' inner Catch retries once, and the outer one swallows a second failure.
            Try
                Try
                    'Deleting the prvious file in Local AppData Folder
                    File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx")
                    ' File.Delete does not throw for a missing file, so once the delete above
                    ' returns, the file is absent and the resource is written.
                    If Not System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx") Then
                        GlobalFunctions.SavefromResources(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx", My.Resources.WinCAAT_Menu_List)
                    End If
                Catch ex As Exception
                    ' Retry path after a delete or write error: a second delete and a write
                    ' without the existence check.
                    File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx")
                    GlobalFunctions.SavefromResources(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx", My.Resources.WinCAAT_Menu_List)
                End Try
            Catch ex As Exception
            End Try
            ' DROP TABLE throws when Menu_List is absent, as on a first run, so that error is
            ' swallowed. The drop must come before SELECT INTO, which fails if the target table
            ' already exists.
            Try
                Drop_Table_Menu_List()
            Catch ex As Exception
            End Try
            Dim cn As OleDbConnection
            ' HDR=Yes makes the sheet's first row supply the column names used in the SELECT
            ' below. The workbook is read from the fixed path in this string but written under
            ' pfFolderPath, so the two must name the same folder for the import to find the file.
            cn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx;Extended Properties=""Excel 12.0;HDR=Yes;""")
            Using cn
                ' The Using blocks dispose the command and connection even when ExecuteNonQuery
                ' throws into the outer Catch.
                Using cmd As New OleDbCommand()
                    With cmd
                        .Connection = (cn)
                        ' SELECT INTO with the [MS Access;database=...] prefix creates Menu_List
                        ' inside the mdb straight from the eCAAT sheet. Every listed header must
                        ' exist in the sheet, or the command fails and the Catch below reports it.
                        .CommandText = "Select [ID],[Panel],[Menu],[Function],[Plan],[Status],[ToolTip] Into [MS Access;database=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb].[Menu_List] from [eCAAT$] "
                        If cn.State = ConnectionState.Open Then
                            cn.Close()
                        End If
                        cn.Open()
                        .ExecuteNonQuery()
                    End With
                End Using
            End Using
            'Deleting the Table stored in Local Machine.
            File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx")
        Catch ex As Exception
            ' This message box is the method's only user-facing error report; the file is deleted
            ' again so no copy stays on disk.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\WinCAAT_Menu_List.xlsx")
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when a radio button is cleared, so each radio handler acts only on
    ''' the one becoming checked.
    ''' </summary>
    Private Sub RB_Functions_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Functions.CheckedChanged
        If RB_Functions.Checked = True Then
            ' Unbinding alone leaves unbound columns such as the count or checkbox column in
            ' place. Clearing rows and columns removes them, each step in its own Try so one
            ' failure does not skip the rest.
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            ' The record-count label and numeric box are disabled in the catalogue view.
            Lbl_MnuName.Enabled = False
            Nup_NoOfRecords.Enabled = False
            ' The reload uses the same plan-flag test as Load, so with neither flag set the grid
            ' stays empty.
            If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                TCAAT_Load_Events()
            ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                TCAATPro_Load_Events()
            End If
            ' The favourite controls are only used by the favourite views, so they are turned off
            ' here.
            Btn_AddToFavourite.Enabled = False
            Grp_Favourite.Enabled = False
        End If
    End Sub

    Private Sub Rb_Frequent_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Frequent.CheckedChanged
        ' Names come from the run history, and each one is matched by exact name against the plan's
        ' catalogue in ID order.
        If Rb_Frequent.Checked = True Then
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            ' Must run before the query is built: it refills Fre_AryList and FreNoOfTimes_AryList,
            ' which drive both the WHERE clause and Write_Frequent_Counts.
            FrequentlyUsedFunctions()
            TCAAT_Button = False
            ' The extender is detached before rebinding; DataBindingComplete attaches it again.
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.Cursor = Cursors.Default
            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            ' Each handler opens its own connection to the local mdb and releases it before
            ' returning.
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Dim Sqlst As String = Nothing
                Dim Params As New ArrayList
                For j = 0 To (Fre_AryList.Count - 1)
                    ' OleDb ignores parameter names and binds strictly by position, so the order
                    ' of Params.Add must match the order of the ? markers in Sqlst. Each name is
                    ' compared whole, ignoring trailing spaces.
                    Sqlst = Sqlst & "RTrim([Function]) = ?" & " " & "Or" & " "
                    Params.Add(Fre_AryList.Item(j).ToString.TrimEnd())
                Next
                ' These four trims strip the trailing " Or " left by the loop. For example,
                ' "RTrim([Function]) = ? Or RTrim([Function]) = ? Or " becomes
                ' "RTrim([Function]) = ? Or RTrim([Function]) = ?". The ? before it stops the "r" and "O" trims from eating
                ' further. With no names read, Sqlst is Nothing, the trim throws, the catch below
                ' logs it, and the grid stays empty.
                Sqlst = Sqlst.TrimEnd(" ")
                Sqlst = Sqlst.TrimEnd("r")
                Sqlst = Sqlst.TrimEnd("O")
                Sqlst = Sqlst.TrimEnd(" ")
                ' The plan text is inlined as a literal, so the ? markers in Sqlst are the only
                ' parameters. If neither flag is set, Qry stays Nothing, the fill throws, and the
                ' Catch logs it.
                If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT" & "' And " & Sqlst & " Order By ID"
                ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT Pro" & "' And " & Sqlst & " Order By ID"
                End If
                ' Rows come back in catalogue ID order, not in run-count order; the counts are
                ' written into the grid only afterwards.
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                For Each p In Params
                    Objdataadp.SelectCommand.Parameters.AddWithValue("?", p)
                Next
                ' An empty result still gives Dt its columns, so the grid shows headers with no
                ' rows.
                Objdataadp.Fill(Dt)
                Try
                    ' This makes rows distinct on Panel, Menu and Function, because one name can
                    ' match several catalogue rows. ToolTip is dropped, so the ToolTip line
                    ' in the sizing block below throws after the three widths are already set.
                    Dt = Dt.DefaultView.ToTable(True, "Panel", "Menu", "Function")
                Catch ex As Exception
                End Try
                Me.DGVResults1.DataSource = Dt
                ' The unbound column is named after the current column count: with three
                ' columns it is named "3" and headed "No of Times". Each row gets the count
                ' whose name read by FrequentlyUsedFunctions equals the row's Function.
                Me.DGVResults1.Columns.Add(DGVResults1.Columns.Count.ToString, "No of Times")
                ' Must follow both the binding and the column add, because it writes into the last
                ' column of the bound rows.
                Write_Frequent_Counts()
                Try
                    ' A failed add to ds is ignored and does not affect the grid, which is bound
                    ' to Dt itself.
                    ds.Tables.Add(Dt.Copy)
                Catch ex As Exception
                End Try
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    ' In this view column 3 is "No of Times", so a right-click on a Function cell
                    ' shows the run count rather than a description.
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
                ' Close runs only on success; the Finally disposes the connection either way.
                Con.Close()
            Catch err As Exception
                Console.WriteLine(err.Message)
            Finally
                Con.Dispose()
            End Try
            ' Leaving favourite mode also runs Rb_Favourite's unchecked branch, which does the
            ' same; these lines cover a switch from a view that was not a favourite view.
            Btn_AddToFavourite.Enabled = False
            Grp_Favourite.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Writes each history count into the last grid column by matching names with trailing spaces
    ''' removed. It scans rows times names, so 20 rows and 15 names make 300 comparisons. Example:
    ''' with Fre_AryList {"Ratios", "Godowns"} and FreNoOfTimes_AryList {4, 2}, a row whose Function
    ''' is "Ratios " gets the text "4", and a row that matches no name keeps an empty cell.
    ''' </summary>
    Private Sub Write_Frequent_Counts()
        For q = 0 To Me.DGVResults1.Rows.Count - 1
            For k = 0 To Fre_AryList.Count - 1
                ' Convert.ToString turns Nothing or DBNull into empty text instead of throwing.
                ' IsNewRow skips the placeholder row a grid shows when users may add rows.
                If Not Me.DGVResults1.Rows(q).IsNewRow AndAlso Convert.ToString(Fre_AryList.Item(k)).TrimEnd() = Convert.ToString(Me.DGVResults1.Rows(q).Cells("Function").Value).TrimEnd() Then
                    ' Columns.Count - 1 is the "No of Times" column only while it is the last
                    ' column added; the count is stored as text.
                    Me.DGVResults1.Rows(q).Cells(Me.DGVResults1.Columns.Count - 1).Value = FreNoOfTimes_AryList.Item(k).ToString
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' This counts runs per ActualFuncName across the whole run-history table. Both plan branches
    ''' use the same query. A null name forms its own group with a count of 0, and its empty text
    ''' matches no function. The form-level lists are cleared
    ''' first so repeated visits do not accumulate.
    ''' </summary>
    Private Sub FrequentlyUsedFunctions()
        Fre_AryList.Clear()
        FreNoOfTimes_AryList.Clear()
        Dim Qry As String = Nothing
        Dim cmd As New OleDbCommand
        Dim Reader As OleDbDataReader
        Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
        Try
            Con.Open()
            ' With neither flag set, Qry is Nothing, ExecuteReader throws, the Catch logs it, and
            ' both lists stay empty, which makes the frequent view empty too.
            If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                Qry = "SELECT [ActualFuncName],Count([ActualFuncName]) As NoOfTimes FROM [TCAAT_ReRunMst] Group By [ActualFuncName]"
            ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                Qry = "SELECT [ActualFuncName],Count([ActualFuncName]) As NoOfTimes FROM [TCAAT_ReRunMst] Group By [ActualFuncName]"
            End If
            cmd = New OleDbCommand(Qry, Con)
            Reader = cmd.ExecuteReader()
            While Reader.Read
                ' Each name and its count are added together, which keeps the two lists aligned by
                ' index for Write_Frequent_Counts.
                Fre_AryList.Add(Reader.Item(0))
                FreNoOfTimes_AryList.Add(Reader.Item(1))
            End While
            Reader.Close()
            cmd.Cancel()
            Con.Close()
        Catch err As Exception
            Console.WriteLine(err.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows catalogue rows for each distinct function name in the run history.
    ''' RecentlyUsedFunctions sorts the names, but the grid is ordered by catalogue ID, and no count
    ''' column is added.
    ''' </summary>
    Private Sub Rb_Recently_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Recently.CheckedChanged
        If Rb_Recently.Checked = True Then
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            ' Refills AryList, which the loop below turns into one RTrim([Function]) = ? clause
            ' per name, bound by position.
            RecentlyUsedFunctions()
            TCAAT_Button = False
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.Cursor = Cursors.Default
            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Dim Sqlst As String = Nothing
                Dim Params As New ArrayList
                For j = 0 To (AryList.Count - 1)
                    Sqlst = Sqlst & "RTrim([Function]) = ?" & " " & "Or" & " "
                    Params.Add(AryList.Item(j).ToString.TrimEnd())
                Next
                ' This is the same trailing-Or trim as in the frequent view. An empty history
                ' leaves Sqlst Nothing, the trim throws, and the grid stays unbound.
                Sqlst = Sqlst.TrimEnd(" ")
                Sqlst = Sqlst.TrimEnd("r")
                Sqlst = Sqlst.TrimEnd("O")
                Sqlst = Sqlst.TrimEnd(" ")
                ' The plan literal is chosen by the flag; if neither flag is set, Qry stays
                ' Nothing and the fill throws into the Catch.
                If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List Where Plan = '" & "T-CAAT" & "' And " & Sqlst & " Order By ID"
                ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List Where Plan = '" & "T-CAAT Pro" & "' And " & Sqlst & " Order By ID"
                End If
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                For Each p In Params
                    Objdataadp.SelectCommand.Parameters.AddWithValue("?", p)
                Next
                Objdataadp.Fill(Dt)
                Try
                    Dt = Dt.DefaultView.ToTable(True, "Panel", "Menu", "Function")
                Catch ex As Exception
                End Try
                Me.DGVResults1.DataSource = Dt
                Try
                    ds.Tables.Add(Dt.Copy)
                Catch ex As Exception
                End Try
                ' After the distinct step this view has three columns, so the right-click handler
                ' finds no fourth cell and shows no description.
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
                Con.Close()
            Catch err As Exception
                Console.WriteLine(err.Message)
            Finally
                Con.Dispose()
            End Try
            Btn_AddToFavourite.Enabled = False
            Grp_Favourite.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Distinct function names from the run history; RecentlyUsedFunctions fills it and the recent
    ''' view reads it.
    ''' </summary>
    Dim AryList As New ArrayList
    ''' <summary>
    ''' Fre_AryList and FreNoOfTimes_AryList are parallel lists: index k holds a history name and
    ''' its run count.
    ''' </summary>
    Dim Fre_AryList As New ArrayList
    Dim FreNoOfTimes_AryList As New ArrayList
    ''' <summary>
    ''' Three parallel lists with one entry per saved favourite row (panel, menu and function text),
    ''' filled by ViewFavourite.
    ''' </summary>
    Dim ViewPanel_AryList As New ArrayList
    Dim ViewMenu_AryList As New ArrayList
    Dim ViewFun_AryList As New ArrayList
    ''' <summary>
    ''' Clears AryList, then loads each distinct ActualFuncName from the run history into it, sorted
    ''' by name in descending order; both plan branches use the same query. A null name arrives as
    ''' DBNull, whose text is empty.
    ''' </summary>
    Private Sub RecentlyUsedFunctions()
        AryList.Clear()
        Dim Qry As String = Nothing
        Dim cmd As New OleDbCommand
        Dim Reader As OleDbDataReader
        Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
        Try
            Con.Open()
            If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                Qry = "SELECT Distinct([ActualFuncName]) FROM [TCAAT_ReRunMst] Order By [ActualFuncName] Desc"
            ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                Qry = "SELECT Distinct([ActualFuncName]) FROM [TCAAT_ReRunMst] Order By [ActualFuncName] Desc"
            End If
            cmd = New OleDbCommand(Qry, Con)
            Reader = cmd.ExecuteReader()
            While Reader.Read
                AryList.Add(Reader.Item(0))
            End While
            Reader.Close()
            cmd.Cancel()
            Con.Close()
        Catch err As Exception
            Console.WriteLine(err.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid with the first plan's functions ranked by occurrence count, skipping those
    ''' never used. NoOfFunctions is concatenated into the SQL as an integer. Access TOP keeps rows
    ''' tied at the cut-off, so Top 5 can return more than five rows. Function_Name is aliased to
    ''' Function so the width line below finds it by that name.
    ''' </summary>
    Public Sub TCAAT_Load_FrequentFunctions(NoOfFunctions As Integer)
        Try
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.Cursor = Cursors.Default
            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                ' Only three columns are selected, so the ToolTip line below throws after the
                ' widths are set, and right-click shows no description here.
                Qry = "Select Top " & NoOfFunctions & " [Panel],[Menu],[Function_Name] as [Function] from [eCAAT_MostUsedFunctions] where NoOfOccurance <> 0 and Plan = '" & "T-CAAT" & "' order by [NoOfOccurance] desc"
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                Objdataadp.Fill(Dt)
                Me.DGVResults1.DataSource = Dt
                Try
                    ds.Tables.Add(Dt.Copy)
                Catch ex As Exception
                End Try
                ' The connection is closed before sizing, so a sizing error cannot leave it open.
                Con.Close()
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pro-plan counterpart of the method above, ranked by occurrence count in the same way.
    ''' </summary>
    Public Sub TCAATPro_Load_FrequentFunctions(NoOfFunctions As Integer)
        Try
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.Cursor = Cursors.Default
            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Qry = "Select Top " & NoOfFunctions & " [Panel],[Menu],[Function_Name] as [Function] from [eCAAT_MostUsedFunctions] where NoOfOccurance <> 0 and Plan = '" & "T-CAAT Pro" & "' order by [NoOfOccurance] desc"
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                Objdataadp.Fill(Dt)
                Me.DGVResults1.DataSource = Dt
                Try
                    ds.Tables.Add(Dt.Copy)
                Catch ex As Exception
                End Try
                Con.Close()
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same selection as the frequent list but orders by LastUsed descending, so the most
    ''' recently used come first; entries with NoOfOccurance 0 are still excluded.
    ''' </summary>
    Public Sub TCAAT_Load_LastUsedFunctions(NoOfFunctions As Integer)
        Try
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.Cursor = Cursors.Default

            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Qry = "Select Top " & NoOfFunctions & " [Panel],[Menu],[Function_Name] as [Function] from [eCAAT_MostUsedFunctions] where NoOfOccurance <> 0 and Plan = '" & "T-CAAT" & "' order by [LastUsed] desc"
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                Objdataadp.Fill(Dt)
                Me.DGVResults1.DataSource = Dt
                Try
                    ds.Tables.Add(Dt.Copy)
                Catch ex As Exception
                End Try
                Con.Close()
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pro-plan counterpart of the last-used list.
    ''' </summary>
    Public Sub TCAATPro_Load_LastUsedFunctions(NoOfFunctions As Integer)
        Try
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.Cursor = Cursors.Default

            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Qry = "Select Top " & NoOfFunctions & " [Panel],[Menu],[Function_Name] as [Function] from [eCAAT_MostUsedFunctions] where NoOfOccurance <> 0 and Plan = '" & "T-CAAT Pro" & "' order by [LastUsed] desc"
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                Objdataadp.Fill(Dt)
                Me.DGVResults1.DataSource = Dt
                Try
                    ds.Tables.Add(Dt.Copy)
                Catch ex As Exception
                End Try
                Con.Close()
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid with the first plan's active catalogue in ID order. This four-column layout,
    ''' with ToolTip hidden, is the one the Run, double-click and right-click handlers read by
    ''' position. Unlike the radio handlers, it does not clear the grid's columns first.
    ''' </summary>
    Public Sub TCAAT_Load_Events()
        TCAAT_Button = True
        Me.DataGridFilterExtender1.DataGridView = Nothing
        Me.Cursor = Cursors.Default
        Dim Dt As New System.Data.DataTable
        Dim Qry As String
        Dim sql As String = Nothing
        Dim cmd As New OleDbCommand
        ' Only the database work is inside the Try; an exception from the lines above leaves the
        ' method, and during Load that starts the second pass.
        Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
        Try
            Dim Objdataadp As OleDbDataAdapter
            Con.Open()
            Qry = Nothing
            ' status = 1 keeps only active entries; the frequent, recent and view-favourite
            ' queries do not apply this filter.
            Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT" & "' and status = 1 order by ID"
            Objdataadp = New OleDbDataAdapter(Qry, Con)
            Objdataadp.Fill(Dt)
            Me.DGVResults1.DataSource = Dt
            Try
                ds.Tables.Add(Dt.Copy)
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Columns("Panel").Width = 100
                Me.DGVResults1.Columns("Menu").Width = 150
                Me.DGVResults1.Columns("Function").Width = 360
                ' ToolTip stays in the table and the grid, only hidden; the right-click handler
                ' reads it as cell 3.
                Me.DGVResults1.Columns("ToolTip").Visible = False
            Catch ex As Exception
            End Try
            Con.Close()
        Catch err As Exception
            Console.WriteLine(err.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pro-plan counterpart of TCAAT_Load_Events; it sets TCAATPro_Button instead.
    ''' </summary>
    Public Sub TCAATPro_Load_Events()
        TCAATPro_Button = True
        Me.DataGridFilterExtender1.DataGridView = Nothing
        Me.Cursor = Cursors.Default
        Dim Dt As New System.Data.DataTable
        Dim Qry As String
        Dim sql As String = Nothing
        Dim cmd As New OleDbCommand
        Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
        Try
            Dim Objdataadp As OleDbDataAdapter
            Con.Open()
            Qry = Nothing
            Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT Pro" & "' and status = 1 order by ID"
            Objdataadp = New OleDbDataAdapter(Qry, Con)
            Objdataadp.Fill(Dt)
            Me.DGVResults1.DataSource = Dt
            Try
                ds.Tables.Add(Dt.Copy)
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Columns("Panel").Width = 100
                Me.DGVResults1.Columns("Menu").Width = 150
                Me.DGVResults1.Columns("Function").Width = 360
                Me.DGVResults1.Columns("ToolTip").Visible = False
            Catch ex As Exception
            End Try
            Con.Close()
        Catch err As Exception
            Console.WriteLine(err.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first plan's active-catalogue query when the ribbon's T_CAAT control is visible,
    ''' and Nothing otherwise, so a caller must handle Nothing.
    ''' </summary>
    Private Function Load_Functions_Query() As String
        Dim Qry As String = Nothing
        If Globals.Ribbons.Ribbon1.T_CAAT.Visible = True Then
            Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT" & "' and status = 1 order by ID"
            Return Qry
        End If
        Return Qry
    End Function

    ''' <summary>
    ''' Runs the selected function on a double-click. Cells are read by position, 1 as the menu and
    ''' 2 as the function, so the grid must start with Panel, Menu, Function; with several rows
    ''' selected, the last one enumerated wins.
    ''' </summary>
    Private Sub DGVResults1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGVResults1.CellDoubleClick
        GlobalVariable1.STartProgressBar()
        Dim FunctionName As String = Nothing
        Dim MenuName As String = Nothing
        Dim PanelName As String = Nothing
        For Each row As DataGridViewRow In DGVResults1.SelectedRows
            MenuName = row.Cells(1).Value.ToString
            FunctionName = row.Cells(2).Value.ToString
        Next
        ' In VB an empty string equals Nothing, so a blank Function cell, including one holding
        ' DBNull, gets the same prompt as no selection.
        If FunctionName = Nothing Then
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Please select a function to Run", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Trailing spaces are removed because the dispatch compares whole names.
        Open_Form_Based_on_Function_Name(FunctionName.TrimEnd(), MenuName)
        GlobalVariable1.EndProgressBar()
    End Sub

    ''' <summary>
    ''' Does the same as a double-click and also reads cell 4 into ModuleName. Cell 4 exists only
    ''' when the grid has a fifth column, as in the add-favourite view, where it is the checkbox;
    ''' elsewhere the read throws, is swallowed, and ModuleName keeps its earlier value.
    ''' </summary>
    Private Sub Btn_Run_Click(sender As Object, e As EventArgs) Handles Btn_Run.Click
        GlobalVariable1.STartProgressBar()
        Dim FunctionName As String = Nothing
        Dim MenuName As String = Nothing
        Dim PanelName As String = Nothing
        For Each row As DataGridViewRow In DGVResults1.SelectedRows
            MenuName = row.Cells(1).Value.ToString
            FunctionName = row.Cells(2).Value.ToString
            Try
                PanelName = row.Cells(4).Value.ToString
                ModuleName = PanelName
            Catch ex As Exception
            End Try
        Next
        If FunctionName = Nothing Then
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Please select a function to Run", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Open_Form_Based_on_Function_Name(FunctionName.TrimEnd(), MenuName)
        GlobalVariable1.EndProgressBar()
    End Sub

    ''' <summary>
    ''' Closes this form, then runs the GlobalFunctions routine whose branch name equals Form_Name.
    ''' The match is against the catalogue's Function text after trailing spaces are trimmed, so a
    ''' renamed entry in the workbook needs its branch renamed too. A name with no branch runs
    ''' nothing, and the form is already closed.
    ''' </summary>
    Private Sub Open_Form_Based_on_Function_Name(Form_Name As String, Menu_Name As String)
        ' Close does not end this method, so the dispatch below still runs after the form has
        ' closed.
        Me.Close()
        ' The progress bar is ended here, and the caller ends it again after this returns.
        GlobalVariable1.EndProgressBar()
        ' The choice rests on Form_Name alone, so two catalogue entries with the same Function
        ' text run the same routine whatever their menu; the branch order does not matter because
        ' all the names differ.
        If Form_Name = "Harmonize Sheet" Then
            GlobalFunctions.E2TallySoft_DCT_HarmoniseSheet()
        ElseIf Form_Name = "Sales / Returns" Then
            GlobalFunctions.E2TallySoft_DCT_SalesReturns()
        ElseIf Form_Name = "Purchases / Returns" Then
            GlobalFunctions.E2TallySoft_DCT_PurchasesReturns()
        ElseIf Form_Name = "Services / JV(s)" Then
            GlobalFunctions.E2TallySoft_DCT_ServicesJvs()
        ElseIf Form_Name = "Bank / Cash" Then
            GlobalFunctions.E2TallySoft_DCT_BankCash()
        ElseIf Form_Name = "Rct / Pymt" Then
            GlobalFunctions.E2TallySoft_DCT_RctAndPymt()
        ElseIf Form_Name = "Salaries" Then
            GlobalFunctions.E2TallySoft_DCT_Salaries()
        ElseIf Form_Name = "Map Vouchers" Then
            GlobalFunctions.E2TallySoft_DCT_MapVouchers()

        ElseIf Form_Name = "Sample Template - Masters" Then
            GlobalFunctions.E2TallySoft_SampleTemp_Masters()
        ElseIf Form_Name = "Sample Template - Vouchers" Then
            GlobalFunctions.E2TallySoft_SampleTemp_Vouchers()
        ElseIf Form_Name = "Sample Template - Data Conversion" Then
            GlobalFunctions.E2TallySoft_SampleTemp_DataConversion()

        ElseIf Form_Name = "Masters" Then
            ' Whole-string comparison keeps the short name "Masters" apart from "Sample Template -
            ' Masters" and "Trim Masters".
            GlobalFunctions.E2TallySoft_Import_Masters()
        ElseIf Form_Name = "Vouchers" Then
            GlobalFunctions.E2TallySoft_Import_Vouchers()

        ElseIf Form_Name = "Open Tally" Then
            GlobalFunctions.T_CAAT_Open_Tally()
        ElseIf Form_Name = "Test Data" Then
            GlobalFunctions.T_CAAT_SampleData()
        ElseIf Form_Name = "Index Sheet" Then
            GlobalFunctions.T_CAAT_IndexSheets()
        ElseIf Form_Name = "Master Info" Then
            GlobalFunctions.T_CAAT_Master_Info()
        ElseIf Form_Name = "Queries" Then
            GlobalFunctions.T_CAAT_Queries()

        ElseIf Form_Name = "Debtor Follow-Up" Then
            GlobalFunctions.T_CAAT_DebtorFollowUp()
        ElseIf Form_Name = "Transactions" Then
            GlobalFunctions.T_CAAT_DB_Transactions()
        ElseIf Form_Name = "Bill-wise Transactions" Then
            GlobalFunctions.T_CAAT_Bill_wise_Transactions()
        ElseIf Form_Name = "Ledger Vouchers" Then
            GlobalFunctions.T_CAAT_Ledger_Vouchers()

        ElseIf Form_Name = "Cash & Bank Transactions" Then
            GlobalFunctions.T_CAAT_Cash_Bank_Transactions()
        ElseIf Form_Name = "Bank Group Summary" Then
            GlobalFunctions.T_CAAT_Bank_Group_Summary()

        ElseIf Form_Name = "Consolidate Ledgers" Then
            GlobalFunctions.T_CAAT_ConsolidateLedgers()
        ElseIf Form_Name = "Closing Ledger Balances" Then
            GlobalFunctions.T_CAAT_Closing_Ledger_Balances()
        ElseIf Form_Name = "Group Wise" Then
            GlobalFunctions.T_CAAT_Transactions_Summary_Group_Wise()
        ElseIf Form_Name = "Ledger Wise" Then
            GlobalFunctions.T_CAAT_Transactions_Summary_Ledger_Wise()

        ElseIf Form_Name = "Ledgers with Groups" Then
            GlobalFunctions.T_CAAT_Ledgers_with_Groups()
        ElseIf Form_Name = "Period-wise" Then
            GlobalFunctions.T_CAAT_Period_wise()

        ElseIf Form_Name = "For Multiple Companies" Then
            GlobalFunctions.T_CAAT_For_Multiple_Companies()

        ElseIf Form_Name = "List of Ledgers" Then
            GlobalFunctions.T_CAAT_List_of_Ledgers()
        ElseIf Form_Name = "Ledger Groups" Then
            GlobalFunctions.T_CAAT_Ledger_Groups()
        ElseIf Form_Name = "Group Config" Then
            GlobalFunctions.T_CAAT_Group_Config()
        ElseIf Form_Name = "Revenue Ledgers" Then
            GlobalFunctions.T_CAAT_Revenue_Ledgers()
        ElseIf Form_Name = "Specific Revenue Ledgers" Then
            GlobalFunctions.T_CAAT_Specific_Revenue_Ledgers()
        ElseIf Form_Name = "Expense Ledgers" Then
            GlobalFunctions.T_CAAT_Expense_Ledgers()
        ElseIf Form_Name = "Specific Expense Ledgers" Then
            GlobalFunctions.T_CAAT_Specific_Expense_Ledgers()
        ElseIf Form_Name = "Specific Ledgers" Then
            GlobalFunctions.T_CAAT_Specific_Ledgers()
        ElseIf Form_Name = "GST Related Ledgers" Then
            GlobalFunctions.T_CAAT_GST_related_Ledgers()
        ElseIf Form_Name = "Voucher Types" Then
            GlobalFunctions.T_CAAT_Voucher_Types()

        ElseIf Form_Name = "Inventory-Transactions" Then
            GlobalFunctions.T_CAAT_Inv_Transactions()

        ElseIf Form_Name = "Stock Summary" Then
            GlobalFunctions.T_CAAT_Stock_Summary()
        ElseIf Form_Name = "Item Configuration" Then
            GlobalFunctions.T_CAAT_Item_Configuration()
        ElseIf Form_Name = "Inventory Balances" Then
            GlobalFunctions.T_CAAT_Inventory_Balances()
        ElseIf Form_Name = "Category Analysis" Then
            GlobalFunctions.T_CAAT_Category_Analysis()
        ElseIf Form_Name = "Group Summary" Then
            GlobalFunctions.T_CAAT_Group_Summary()
        ElseIf Form_Name = "Stock Item Details" Then
            GlobalFunctions.T_CAAT_Stock_Item_Details()

        ElseIf Form_Name = "Stock Item List" Then
            GlobalFunctions.T_CAAT_Stock_Item_List()
        ElseIf Form_Name = "Stock Group Details" Then
            GlobalFunctions.T_CAAT_Stock_Group_Details()
        ElseIf Form_Name = "Godowns" Then
            GlobalFunctions.T_CAAT_Godowns()

        ElseIf Form_Name = "CostCentre-Transactions" Then
            GlobalFunctions.T_CAAT_CC_Transactions()

        ElseIf Form_Name = "Cost Centre" Then
            GlobalFunctions.T_CAAT_Cost_Centre()
        ElseIf Form_Name = "Ledger Cost" Then
            GlobalFunctions.T_CAAT_Ledger_Cost()
        ElseIf Form_Name = "Category Summary" Then
            GlobalFunctions.T_CAAT_Category_Summary()
        ElseIf Form_Name = "Category" Then
            GlobalFunctions.T_CAAT_Category()

        ElseIf Form_Name = "Payroll-Transactions" Then
            GlobalFunctions.T_CAAT_PR_Transactions()

        ElseIf Form_Name = "Salary" Then
            GlobalFunctions.T_CAAT_Salary()
        ElseIf Form_Name = "List" Then
            GlobalFunctions.T_CAAT_List()
        ElseIf Form_Name = "Prof. Tax" Then
            GlobalFunctions.T_CAAT_Prof_Tax()

        ElseIf Form_Name = "Classification" Then
            GlobalFunctions.T_CAAT_Classification()
        ElseIf Form_Name = "TDS Rates" Then
            GlobalFunctions.T_CAAT_TDS_Rates()

        ElseIf Form_Name = "Balance Sheet" Then
            GlobalFunctions.T_CAAT_Balance_Sheet()
        ElseIf Form_Name = "Profit & Loss" Then
            GlobalFunctions.T_CAAT_Profit_Loss()

        ElseIf Form_Name = "Sales - Registers" Then
            GlobalFunctions.T_CAAT_Sales_Register_Registers()
        ElseIf Form_Name = "Sales - Ledgers" Then
            GlobalFunctions.T_CAAT_Sales_Register_Ledgers()
        ElseIf Form_Name = "Sales - All Orders" Then
            GlobalFunctions.T_CAAT_Sales_Register_AllOrders()

        ElseIf Form_Name = "Purchase - Registers" Then
            GlobalFunctions.T_CAAT_Purchase_Register_Registers()
        ElseIf Form_Name = "Purchase - Ledgers" Then
            GlobalFunctions.T_CAAT_Purchase_Register_Ledgers()
        ElseIf Form_Name = "Purchase - All Orders" Then
            GlobalFunctions.T_CAAT_Purchase_Register_AllOrders()

        ElseIf Form_Name = "Other - Contra" Then
            GlobalFunctions.T_CAAT_OtherRegister_Contra()
        ElseIf Form_Name = "Other - Credit Note" Then
            GlobalFunctions.T_CAAT_OtherRegister_CreditNote()
        ElseIf Form_Name = "Other - Debit Note" Then
            GlobalFunctions.T_CAAT_OtherRegister_DebitNote()
        ElseIf Form_Name = "Other - Journal" Then
            GlobalFunctions.T_CAAT_OtherRegister_Journal()
        ElseIf Form_Name = "Other - Payment" Then
            GlobalFunctions.T_CAAT_OtherRegister_Payment()
        ElseIf Form_Name = "Other - Receipt" Then
            GlobalFunctions.T_CAAT_OtherRegister_Receipt()

        ElseIf Form_Name = "Sales Registers4Zen" Then
            GlobalFunctions.TCAAT_SalesRegisters4Zen()

        ElseIf Form_Name = "Audit-Summaries" Then
            GlobalFunctions.T_CAAT_AuditSummaries()
        ElseIf Form_Name = "Audit-Compliances" Then
            GlobalFunctions.T_CAAT_Compliances()
        ElseIf Form_Name = "Audit-Exceptions" Then
            GlobalFunctions.T_CAAT_Exceptions()
        ElseIf Form_Name = "Audit-Contra Bal" Then
            GlobalFunctions.T_CAAT_ContraBalances()
        ElseIf Form_Name = "Audit-Cash Trans" Then
            GlobalFunctions.T_CAAT_CashTransactions()
        ElseIf Form_Name = "Audit-MIS Details" Then
            GlobalFunctions.T_CAAT_MISDetails()

        ElseIf Form_Name = "Daily Breakup" Then
            GlobalFunctions.T_CAAT_DailyBreakup()
        ElseIf Form_Name = "Ratios" Then
            GlobalFunctions.T_CAAT_Ratios()

        ElseIf Form_Name = "CrossTab" Then
            GlobalFunctions.T_CAAT_for_CrossTab()
        ElseIf Form_Name = "Sparklines" Then
            GlobalFunctions.T_CAAT_for_Sparklines()

        ElseIf Form_Name = "All" Then
            GlobalFunctions.T_CAAT_All()
        ElseIf Form_Name = "User" Then
            GlobalFunctions.T_CAAT_User()

        ElseIf Form_Name = "Relative Size Factor" Then
            GlobalFunctions.T_CAAT_Relative_Size_Factor()
        ElseIf Form_Name = "Patterns" Then
            GlobalFunctions.T_CAAT_Patterns()
        ElseIf Form_Name = "GSTIN" Then
            GlobalFunctions.T_CAAT_GSTIN()

        ElseIf Form_Name = "Filter And Extract" Then
            GlobalFunctions.TCAAT_FilterAndExtract()
        ElseIf Form_Name = "Trim Masters" Then
            GlobalFunctions.TCAAT_TrimMaster()
        ElseIf Form_Name = "AI-Powered Tally Report" Then
            GlobalFunctions.TCAAT_AIPoweredTallyReport()

        ElseIf Form_Name = "Import Log" Then
            GlobalFunctions.T_CAAT_ImportLog()

        ElseIf Form_Name = "Search and Run" Then
            ' A catalogue entry with this name goes back through GlobalFunctions after this form
            ' has already closed.
            GlobalFunctions.T_CAAT_Search_and_Run()
        End If
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Drops Menu_List from the local mdb; it throws when the table is absent, and
    ''' Read_From_Directory_and_create_Table swallows that.
    ''' </summary>
    Private Sub Drop_Table_Menu_List()
        Dim SelQry As String = Nothing
        Using Conn As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Conn.Open()
            SelQry = Nothing
            SelQry = "Drop Table [Menu_List]"
            Using cmd As New OleDbCommand(SelQry, Conn)
                cmd.ExecuteNonQuery()
            End Using
            Conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Gives each data cell in column 2 a hint about the right-click description; row -1 is the
    ''' header. Column 2 is whatever column is third in the current view.
    ''' </summary>
    Private Sub DGVResults1_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DGVResults1.CellFormatting
        Try
            If (e.RowIndex <> -1 And e.ColumnIndex = 2) Then
                Dim cell As DataGridViewCell = DGVResults1.Rows(e.RowIndex).Cells(e.ColumnIndex)
                cell.ToolTipText = "Right click to view the description."
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, this handles CellMouseUp. Releasing the right button over a column 2 cell
    ''' shows that row's cell 3 text as a balloon for 3000 ms, 30 pixels above the cell's top-left
    ''' corner. Cell 3 is ToolTip in the catalogue and add views and "No of Times" in the frequent
    ''' view; it is absent in the three-column views, where the lookup throws and nothing is shown.
    ''' </summary>
    Private Sub DGVResults1_CellMouseEnter(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGVResults1.CellMouseUp
        Try
            If e.Button = MouseButtons.Right Then
                If (e.RowIndex <> -1 And e.ColumnIndex = 2) Then
                    Dim oToolTip As ToolTip = DescToolTip
                    'Setting up the ToolTip text for the Object
                    oToolTip.SetToolTip(Panel1, "")
                    'Determine whether the ToolTip will be faded or shaded (OS Dependant).
                    oToolTip.UseFading = True
                    'Determine whether the ToolTip will have Animation Effect or IF its just randomly shown.
                    oToolTip.UseAnimation = True
                    ' ShowAlways lets the balloon appear even when the form is not the active
                    ' window.
                    oToolTip.IsBalloon = True
                    oToolTip.ShowAlways = True

                    'Set up the delays for the ToolTip.
                    oToolTip.AutoPopDelay = 1000
                    ' These delays govern hover display; the Show call below passes its own 3000
                    ' ms duration.
                    oToolTip.InitialDelay = 500
                    oToolTip.ReshowDelay = 1000
                    ' The cell rectangle is in grid coordinates, while Show takes a point relative
                    ' to Panel1.
                    Dim cellRect As Rectangle = DGVResults1.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                    Dim tooltipLocation As Point = cellRect.Location
                    tooltipLocation.Offset(0, -30)

                    oToolTip.Show(DGVResults1.Rows.Item(e.RowIndex).Cells(3).Value, Panel1, tooltipLocation, 3000)

                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Leaving any cell clears Panel1's hover text and hides the balloon, so a description does not
    ''' linger as the pointer moves.
    ''' </summary>
    Private Sub DGVResults1_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DGVResults1.CellMouseLeave
        Dim oToolTip As ToolTip = DescToolTip
        oToolTip.SetToolTip(Panel1, "")
        oToolTip.Hide(Panel1)
    End Sub

    ''' <summary>
    ''' The shared tooltip is disposed when the form closes.
    ''' </summary>
    Private Sub Frm_Search_and_Run_eCAAT_BI_TS_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        DescToolTip.Dispose()
    End Sub

    ''' <summary>
    ''' Filters the catalogue by panel text. Each keystroke reloads the active catalogue, adds a
    ''' copy to ds, sets the filter on ds.Tables(0), and binds the grid to that view. The three
    ''' search boxes share this one view, so typing in one replaces the filter set by another.
    ''' </summary>
    Private Sub Txt_PanelName_TextChanged(sender As Object, e As EventArgs) Handles Txt_PanelName.TextChanged
        Try
            If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                Me.DataGridFilterExtender1.DataGridView = Nothing
                Me.DGVResults1.DataSource = Nothing
                Try
                    Me.DGVResults1.Refresh()
                Catch ex As Exception
                End Try
                Try
                    Me.DGVResults1.Rows.Clear()
                Catch ex As Exception
                End Try
                Try
                    DGVResults1.Columns.Clear()
                Catch ex As Exception
                End Try
                Me.Cursor = Cursors.Default

                Dim Dt As New System.Data.DataTable
                Dim Qry As String
                Dim sql As String = Nothing
                Dim cmd As New OleDbCommand
                Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
                Try
                    Dim Objdataadp As OleDbDataAdapter
                    Con.Open()
                    Qry = Nothing
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT" & "' and status = 1 order by ID"
                    Objdataadp = New OleDbDataAdapter(Qry, Con)
                    Objdataadp.Fill(Dt)
                    Try
                        ds.Tables.Add(Dt.Copy)
                        ' Apostrophes are doubled so they stay inside the quoted LIKE text. Typing
                        ' "Led" gives Panel like '%Led%', and an empty box gives '%%', which
                        ' matches each row whose Panel is not null. A wildcard typed mid-text, as
                        ' in "a*b", makes the DataView pattern invalid; the error is swallowed and
                        ' the grid stays unbound.
                        ds.Tables(0).DefaultView.RowFilter = "Panel like '%" & Txt_PanelName.Text.Replace("'", "''") & "%'"
                        ' The grid is bound to the filtered view of Tables(0), not to Dt; Dt only
                        ' supplies the copy.
                        Me.DGVResults1.DataSource = ds.Tables(0).DefaultView
                    Catch ex As Exception
                    End Try
                    Try
                        Me.DGVResults1.Columns("Panel").Width = 100
                        Me.DGVResults1.Columns("Menu").Width = 150
                        Me.DGVResults1.Columns("Function").Width = 360
                        Me.DGVResults1.Columns("ToolTip").Visible = False
                    Catch ex As Exception
                    End Try
                    Con.Close()
                Catch err As Exception
                    Console.WriteLine(err.Message)
                End Try
            ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                Me.DataGridFilterExtender1.DataGridView = Nothing
                Me.DGVResults1.DataSource = Nothing
                Try
                    Me.DGVResults1.Refresh()
                Catch ex As Exception
                End Try
                Try
                    Me.DGVResults1.Rows.Clear()
                Catch ex As Exception
                End Try
                Try
                    DGVResults1.Columns.Clear()
                Catch ex As Exception
                End Try
                Me.Cursor = Cursors.Default

                Dim Dt As New System.Data.DataTable
                Dim Qry As String
                Dim sql As String = Nothing
                Dim cmd As New OleDbCommand
                Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
                Try
                    Dim Objdataadp As OleDbDataAdapter
                    Con.Open()
                    Qry = Nothing
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT Pro" & "' and status = 1 order by ID"
                    Objdataadp = New OleDbDataAdapter(Qry, Con)
                    Objdataadp.Fill(Dt)
                    Try
                        ds.Tables.Add(Dt.Copy)
                        ds.Tables(0).DefaultView.RowFilter = "Panel like '%" & Txt_PanelName.Text.Replace("'", "''") & "%'"
                        Me.DGVResults1.DataSource = ds.Tables(0).DefaultView
                    Catch ex As Exception
                    End Try
                    Try
                        Me.DGVResults1.Columns("Panel").Width = 100
                        Me.DGVResults1.Columns("Menu").Width = 150
                        Me.DGVResults1.Columns("Function").Width = 360
                        Me.DGVResults1.Columns("ToolTip").Visible = False
                    Catch ex As Exception
                    End Try
                    Con.Close()
                Catch err As Exception
                    Console.WriteLine(err.Message)
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Menu-text counterpart of the panel filter, with the same reload, shared view and quoting;
    ''' unlike the panel handler, it has no outer Try.
    ''' </summary>
    Private Sub Txt_MenuName_TextChanged(sender As Object, e As EventArgs) Handles Txt_MenuName.TextChanged
        If GlobalVariable1.TCAAT_SearchBtn = "True" Then
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            Me.Cursor = Cursors.Default

            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT" & "' and status = 1 order by ID"
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                Objdataadp.Fill(Dt)
                Try
                    ds.Tables.Add(Dt.Copy)
                    ' With the same quoting, an input of Cash's becomes Menu like '%Cash''s%'.
                    ds.Tables(0).DefaultView.RowFilter = "Menu like '%" & Txt_MenuName.Text.Replace("'", "''") & "%'"
                    Me.DGVResults1.DataSource = ds.Tables(0).DefaultView
                Catch ex As Exception
                End Try
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
                Con.Close()
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
        ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            Me.Cursor = Cursors.Default

            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT Pro" & "' and status = 1 order by ID"
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                Objdataadp.Fill(Dt)
                Try
                    ds.Tables.Add(Dt.Copy)
                    ds.Tables(0).DefaultView.RowFilter = "Menu like '%" & Txt_MenuName.Text.Replace("'", "''") & "%'"
                    Me.DGVResults1.DataSource = ds.Tables(0).DefaultView
                Catch ex As Exception
                End Try
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
                Con.Close()
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Function-text counterpart of the panel filter; Load puts the focus in this box.
    ''' </summary>
    Private Sub Txt_FunctionName_TextChanged(sender As Object, e As EventArgs) Handles Txt_FunctionName.TextChanged
        If GlobalVariable1.TCAAT_SearchBtn = "True" Then
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            Me.Cursor = Cursors.Default

            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT" & "' and status = 1 order by ID"
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                Objdataadp.Fill(Dt)
                Try
                    ds.Tables.Add(Dt.Copy)
                    ' The filtered view keeps the Panel, Menu, Function, ToolTip layout that Run
                    ' and the right-click handler read by position.
                    ds.Tables(0).DefaultView.RowFilter = "Function like '%" & Txt_FunctionName.Text.Replace("'", "''") & "%'"
                    Me.DGVResults1.DataSource = ds.Tables(0).DefaultView
                Catch ex As Exception
                End Try
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
                Con.Close()
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
        ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            Me.Cursor = Cursors.Default

            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT Pro" & "' and status = 1 order by ID"
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                Objdataadp.Fill(Dt)
                Try
                    ds.Tables.Add(Dt.Copy)
                    ds.Tables(0).DefaultView.RowFilter = "Function like '%" & Txt_FunctionName.Text.Replace("'", "''") & "%'"
                    Me.DGVResults1.DataSource = ds.Tables(0).DefaultView
                Catch ex As Exception
                End Try
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
                Con.Close()
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Saves the ticked rows of the add-favourite view as the plan's whole favourite list. It
    ''' collects the ticked Panel, Menu and Function values, deletes the plan's existing favourites,
    ''' inserts the collected rows, then switches to the view-favourite radio.
    ''' </summary>
    Private Sub Btn_AddToFavourite_Click(sender As Object, e As EventArgs) Handles Btn_AddToFavourite.Click
        Dim Ary_Panel As New ArrayList
        Dim Ary_Menu As New ArrayList
        Dim Ary_Function As New ArrayList
        For i = 0 To (DGVResults1.Rows.Count - 1)
            ' The checkbox is the last column in the add-favourite view. An untouched cell holds
            ' Nothing, which does not compare as True, so that row is skipped.
            If DGVResults1.Rows(i).Cells(DGVResults1.Columns.Count - 1).Value = True Then
                Ary_Panel.Add(DGVResults1.Rows(i).Cells(0).Value)
                Ary_Menu.Add(DGVResults1.Rows(i).Cells(1).Value)
                Ary_Function.Add(DGVResults1.Rows(i).Cells(2).Value)
            End If
        Next
        Try
            Dim cmd As New OleDbCommand
            Dim Conn As New OleDbConnection
            Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
            Conn.Open()
            Dim SelQry As String = Nothing
            ' Existing favourites are deleted first, so a save replaces rather than appends, and
            ' with nothing ticked the plan ends with no favourites. If neither flag is set, SelQry
            ' stays Nothing, the command throws, and the old rows remain.
            If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                SelQry = "Delete From [TCAAT_Favourite]"
            ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                SelQry = "Delete From [TCAATPro_Favourite]"
            End If
            cmd = New OleDbCommand(SelQry, Conn)
            cmd.ExecuteNonQuery()
            Conn.Close()
        Catch ex As Exception
        End Try
        ' The insert runs in a separate Try, so a failed delete does not stop it and the new rows
        ' join the old ones. A failure mid-loop keeps the rows already inserted and skips the
        ' rest.
        Try
            Dim Conn As New OleDbConnection
            Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
            Conn.Open()
            For i = 0 To (Ary_Function.Count - 1)
                Dim Panel As String = Ary_Panel.Item(i).ToString
                Dim Menu As String = Ary_Menu.Item(i).ToString
                Dim FunctionName As String = Ary_Function.Item(i).ToString
                Dim Str_Insert As String = Nothing
                If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                    Str_Insert = "Insert into [TCAAT_Favourite] ([Panel_Name],[Menu_Name],[Function_Name])" & _
                            " Values (?,?,?)"
                ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                    Str_Insert = "Insert into [TCAATPro_Favourite] ([Panel_Name],[Menu_Name],[Function_Name])" & _
                    " Values (?,?,?)"
                End If
                Using cmd As New OleDbCommand(Str_Insert)
                    Using da As New OleDbDataAdapter
                        cmd.Connection = Conn
                        ' Values bind by position in the order Panel, Menu, Function, matching the
                        ' column list in Str_Insert.
                        cmd.Parameters.AddWithValue("?", Panel)
                        cmd.Parameters.AddWithValue("?", Menu)
                        cmd.Parameters.AddWithValue("?", FunctionName)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Next
            Conn.Close()
        Catch ex As Exception
        End Try
        ' Setting the radio raises its CheckedChanged, which reloads the grid from the saved
        ' favourites; if it was already checked, no event fires and the grid keeps the add view.
        Rb_ViewFavourite.Checked = True
    End Sub

    ''' <summary>
    ''' Entering favourite mode enables its controls and picks a sub-view: the add view when the
    ''' plan has no saved favourites, and the saved list otherwise.
    ''' </summary>
    Private Sub Rb_Favourite_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Favourite.CheckedChanged
        If Rb_Favourite.Checked = True Then
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            Btn_AddToFavourite.Enabled = True
            Grp_Favourite.Enabled = True
            Try
                ' A local list that shadows the AryList field, so the recent-names list is left
                ' untouched; only its count is used.
                Dim AryList As New ArrayList
                Dim Qry As String = Nothing
                Dim cmd As New OleDbCommand
                Dim Reader As OleDbDataReader
                Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
                Try
                    Con.Open()
                    If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                        Qry = "SELECT [Function_Name] FROM [TCAAT_Favourite]"
                    ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                        Qry = "SELECT [Function_Name] FROM [TCAATPro_Favourite]"
                    End If
                    cmd = New OleDbCommand(Qry, Con)
                    Reader = cmd.ExecuteReader()
                    While Reader.Read
                        AryList.Add(Reader.Item(0))
                    End While
                    Reader.Close()
                    cmd.Cancel()
                    Con.Close()
                Catch err As Exception
                    Console.WriteLine(err.Message)
                End Try
                ' Both sub-radios are cleared first, so whichever one is set next changes from
                ' False to True and raises the CheckedChanged that fills the grid, even if it was
                ' checked before.
                Rb_AddFavourite.Checked = False
                Rb_ViewFavourite.Checked = False
                ' A failed read also leaves the list empty, so an unreadable favourite table opens
                ' the add view.
                If AryList.Count = 0 Then
                    Rb_AddFavourite.Checked = True
                Else
                    Rb_ViewFavourite.Checked = True
                End If
            Catch ex As Exception
            End Try
        Else
            ' In the unchecked branch, leaving favourite mode disables the add button and the
            ' favourite group.
            Btn_AddToFavourite.Enabled = False
            Grp_Favourite.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the active catalogue with an extra checkbox column for choosing favourites; the column
    ''' goes last so CellClick and Btn_AddToFavourite find it at Columns.Count - 1.
    ''' </summary>
    Private Sub Rb_AddFavourite_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_AddFavourite.CheckedChanged
        If Rb_AddFavourite.Checked = True Then
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            TCAAT_Button = False
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.Cursor = Cursors.Default
            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT" & "' and status = 1 order by ID"
                ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT Pro" & "' and status = 1 order by ID"
                End If
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                Objdataadp.Fill(Dt)
                Me.DGVResults1.DataSource = Dt
                Try
                    ds.Tables.Add(Dt.Copy)
                Catch ex As Exception
                End Try
                Try
                    Dim NewColumn1 As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()
                    NewColumn1.FlatStyle = FlatStyle.Standard
                    NewColumn1.ReadOnly = False
                    ' Inserting at Columns.Count appends after Panel, Menu, Function and ToolTip,
                    ' giving index 4, which is also the cell Btn_Run reads into ModuleName.
                    Me.DGVResults1.Columns.Insert(DGVResults1.Columns.Count, NewColumn1)
                    Me.DGVResults1.Columns(Me.DGVResults1.Columns.Count - 1).ReadOnly = False
                Catch ex As Exception
                End Try
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
                Con.Close()
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
            ' The add button stays enabled in this view; the view-favourite handler disables it.
            Btn_AddToFavourite.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows catalogue rows that match a saved favourite: the panel must equal the saved panel, the
    ''' menu must equal the saved menu when one was saved, and the function must contain the saved
    ''' function text.
    ''' </summary>
    Private Sub Rb_ViewFavourite_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_ViewFavourite.CheckedChanged
        If Rb_ViewFavourite.Checked = True Then
            Me.DGVResults1.DataSource = Nothing
            Try
                Me.DGVResults1.Refresh()
            Catch ex As Exception
            End Try
            Try
                Me.DGVResults1.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                DGVResults1.Columns.Clear()
            Catch ex As Exception
            End Try
            ViewFavourite()
            TCAAT_Button = False
            Me.DataGridFilterExtender1.DataGridView = Nothing
            Me.Cursor = Cursors.Default
            Dim Dt As New System.Data.DataTable
            Dim Qry As String
            Dim sql As String = Nothing
            Dim cmd As New OleDbCommand
            Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Try
                Dim Objdataadp As OleDbDataAdapter
                Con.Open()
                Qry = Nothing
                Dim Sqlst As String = Nothing
                Dim Params As New ArrayList
                ' Example: favourites (P1, "", "Ratios") and (P2, M2, "Stock") give ([Panel] = ?
                ' And [Function] LIKE ?) Or ([Panel] = ? And [Menu] = ? And [Function] LIKE ?),
                ' with the parameters P1, %Ratios%, P2, M2, %Stock% added in marker order.
                For j = 0 To (ViewFun_AryList.Count - 1)
                    ' An empty saved menu, including DBNull, whose text is empty, leaves the menu
                    ' out of that favourite's clause.
                    If ViewMenu_AryList(j).ToString = "" Then
                        Sqlst = Sqlst & "([Panel] = ? And [Function] LIKE ?)" & " " & "Or" & " "
                        Params.Add(ViewPanel_AryList(j).ToString)
                        ' Through OLE DB, % is the wildcard, so the saved text matches anywhere in
                        ' the function name; one favourite can match several rows, which the
                        ' distinct step below merges.
                        Params.Add("%" & ViewFun_AryList(j).ToString & "%")
                    Else
                        Sqlst = Sqlst & "([Panel] = ? And [Menu] = ? And [Function] LIKE ?)" & " " & "Or" & " "
                        Params.Add(ViewPanel_AryList(j).ToString)
                        Params.Add(ViewMenu_AryList(j).ToString)
                        Params.Add("%" & ViewFun_AryList(j).ToString & "%")
                    End If
                Next
                ' The same trailing-Or trim as the other views; with no favourites, Sqlst is
                ' Nothing, the trim throws, and the grid stays unbound.
                Sqlst = Sqlst.TrimEnd(" ")
                Sqlst = Sqlst.TrimEnd("r")
                Sqlst = Sqlst.TrimEnd("O")
                Sqlst = Sqlst.TrimEnd(" ")
                ' No status filter is applied here, so entries that are not active can appear.
                If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT" & "' And " & Sqlst & " Order By ID"
                ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                    Qry = "Select [Panel],[Menu],[Function],[ToolTip] from Menu_List where Plan = '" & "T-CAAT Pro" & "' And " & Sqlst & " Order By ID"
                End If
                Objdataadp = New OleDbDataAdapter(Qry, Con)
                For Each p In Params
                    Objdataadp.SelectCommand.Parameters.AddWithValue("?", p)
                Next
                Objdataadp.Fill(Dt)
                Try
                    ' Keeping only three distinct columns drops ToolTip, so right-click shows no
                    ' description in this view.
                    Dt = Dt.DefaultView.ToTable(True, "Panel", "Menu", "Function")
                Catch ex As Exception
                End Try
                Me.DGVResults1.DataSource = Dt
                Try
                    ds.Tables.Add(Dt.Copy)
                Catch ex As Exception
                End Try
                Try
                    Me.DGVResults1.Columns("Panel").Width = 100
                    Me.DGVResults1.Columns("Menu").Width = 150
                    Me.DGVResults1.Columns("Function").Width = 360
                    Me.DGVResults1.Columns("ToolTip").Visible = False
                Catch ex As Exception
                End Try
                Con.Close()
            Catch err As Exception
                Console.WriteLine(err.Message)
            End Try
            ' The saved-list view does not allow adding, so the add button is disabled.
            Btn_AddToFavourite.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the three View lists, then reloads the active plan's saved favourites into them, so
    ''' entries do not pile up across visits; a failed read leaves the lists empty.
    ''' </summary>
    Private Sub ViewFavourite()
        ViewPanel_AryList.Clear()
        ViewMenu_AryList.Clear()
        ViewFun_AryList.Clear()
        Dim Qry As String = Nothing
        Dim cmd As New OleDbCommand
        Dim Reader As OleDbDataReader
        Dim Con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
        Try
            Con.Open()
            If GlobalVariable1.TCAAT_SearchBtn = "True" Then
                Qry = "SELECT [Panel_Name],[Menu_Name],[Function_Name] FROM [TCAAT_Favourite]"
            ElseIf GlobalVariable1.TCAATPro_SearchBtn = "True" Then
                Qry = "SELECT [Panel_Name],[Menu_Name],[Function_Name] FROM [TCAATPro_Favourite]"
            End If
            cmd = New OleDbCommand(Qry, Con)
            Reader = cmd.ExecuteReader()
            ' Each row adds one entry to all three lists, which keeps them aligned by index for
            ' the clause loop.
            While Reader.Read
                ViewPanel_AryList.Add(Reader.Item(0))
                ViewMenu_AryList.Add(Reader.Item(1))
                ViewFun_AryList.Add(Reader.Item(2))
            End While
            Reader.Close()
            cmd.Cancel()
            Con.Close()
        Catch err As Exception
            Console.WriteLine(err.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The value is flipped in code. This acts only when the last column is the checkbox column,
    ''' as in Add mode. Nothing compares as False, so the first click ticks the box.
    ''' </summary>
    Private Sub DGVResults1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGVResults1.CellClick
        ' The type test stops clicks in the last column of other views, such as "No of Times",
        ' from being toggled.
        If Me.DGVResults1.CurrentCell.ColumnIndex = Me.DGVResults1.Columns.Count - 1 AndAlso TypeOf Me.DGVResults1.Columns(Me.DGVResults1.CurrentCell.ColumnIndex) Is DataGridViewCheckBoxColumn Then
            If Me.DGVResults1.Rows(DGVResults1.CurrentCell.RowIndex).Cells(Me.DGVResults1.CurrentCell.ColumnIndex).Value = True Then
                Me.DGVResults1.Rows(DGVResults1.CurrentCell.RowIndex).Cells(Me.DGVResults1.CurrentCell.ColumnIndex).Value = False
            Else
                Me.DGVResults1.Rows(DGVResults1.CurrentCell.RowIndex).Cells(Me.DGVResults1.CurrentCell.ColumnIndex).Value = True
            End If
        End If
    End Sub

End Class
