' Fills two combo boxes on the cost-centre form from an ODBC data source and tidies the active
' Excel sheet. LoadCostCategoryParent and LoadCostCategory follow the same path: they suspend
' Excel screen updating and alerts, show the progress bar, read one column for every cost centre,
' add each distinct non-empty value after a placeholder, and attach those names as autocomplete
' suggestions. Both reuse the form-level lst and MySource, so only one of them should run at a
' time. Del_EmpCol deletes blank columns from the active worksheet.
Imports Microsoft.Office.Interop

Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports System.Threading
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    'This sub help to to passed values of parent names in the parent combo box
    Private Sub LoadCostCategoryParent()
        ' Excel redrawing and prompts are turned off for the whole load and turned back on at the
        ' end, which is reached even after a caught query error.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Call STartProgressBar()
        ' Blocks the calling thread for 3000 ms after the progress bar starts and before any query
        ' runs.
        Threading.Thread.Sleep(3000)

        Cbo_Extract_Parent.Items.Clear()
        ' The cost-category list and the group-ledger list are emptied here too, so reloading
        ' parents also clears those controls.
        CC_Cbo_LoadGroup.Items.Clear()
        CC_Chk_Grpledger.Items.Clear()
        CC_Cbo_LoadGroup.Items.Clear()
        ' lst and MySource are shared by both loaders, so each clears lst and starts a fresh
        ' MySource before refilling to keep only the current list's names.
        lst.Clear()
        MySource = New AutoCompleteStringCollection()
        ' The placeholder is never added to lst, so it is not offered as an autocomplete
        ' suggestion.
        Cbo_Extract_Parent.Items.Add("--Please Select Parent Name--")
        Try
            Dim TallyConnection As New Odbc.OdbcConnection
            Dim dt As New DataTable

            ' ESTABLISH THE CONNECTION
            Try

                ' The DSN is chosen by pointer size: 4 bytes selects the 32-bit DSN and 8 bytes
                ' the 64-bit one. Any other size leaves a connection with no connection string, so
                ' Open fails and the outer Catch shows the message.
                If IntPtr.Size = 4 Then
                    '32-bit
                    TallyConnection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    '64-bit
                    TallyConnection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If

            Catch ex As Exception

            End Try

            Dim SQL As String = ""

            ' Returns one row per cost centre, so the same parent can appear many times; repeats
            ' are dropped in the loop below.
            SQL = "Select $Parent as [Parent] from AllCostCentre"
            Try
                TallyConnection.Open()
                Dim COMMAND As New Odbc.OdbcDataAdapter(SQL, TallyConnection)
                COMMAND.Fill(dt)
            Finally
                TallyConnection.Close()
                TallyConnection.Dispose()
            End Try

            ' For example, rows "A", "B", "A", "" give the combo [placeholder, A, B] and give lst
            ' [A, B]. The repeated "A" is already in Items, and the empty value compares equal to
            ' Nothing.
            For Each RW As DataRow In dt.Rows
                If Cbo_Extract_Parent.Items.Contains(RW.Item(0)) Then Continue For
                If RW.Item(0) = Nothing Then Continue For
                Cbo_Extract_Parent.Items.Add(RW.Item(0))
                lst.Add(RW.Item(0))
            Next
            ' An autocomplete setup error is ignored, so the filled list stays usable without
            ' suggestions.
            Try
                MySource.AddRange(lst.ToArray())
                Cbo_Extract_Parent.AutoCompleteCustomSource = MySource
                Cbo_Extract_Parent.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_Extract_Parent.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try

            Cbo_Extract_Parent.SelectedIndex = 0

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ' Any failure resets the selection to the placeholder.
            Cbo_Extract_Parent.SelectedIndex = 0
        End Try

        Call EndProgressBar()

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    'This sub help to to passed values of cost category in the cost category combo box
    Private Sub LoadCostCategory()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Call STartProgressBar()
        Threading.Thread.Sleep(3000)

        ' Unlike the parent loader, this leaves Cbo_Extract_Parent alone. Because a new MySource
        ' is created, the parent combo keeps its earlier suggestion collection.
        CC_Cbo_LoadGroup.Items.Clear()
        CC_Chk_Grpledger.Items.Clear()
        CC_Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource = New AutoCompleteStringCollection()

        CC_Cbo_LoadGroup.Items.Add("--Please Select Cost Category--")
        Try
            Dim TallyConnection As New Odbc.OdbcConnection
            Dim dt As New DataTable

            ' ESTABLISH THE CONNECTION
            Try

                If IntPtr.Size = 4 Then
                    '32-bit
                    TallyConnection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    '64-bit
                    TallyConnection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If

            Catch ex As Exception

            End Try

            Dim SQL As String = ""

            SQL = "Select $Category as [Category] from AllCostCentre"
            Try
                TallyConnection.Open()
                Dim COMMAND As New Odbc.OdbcDataAdapter(SQL, TallyConnection)
                COMMAND.Fill(dt)
            Finally
                TallyConnection.Close()
                TallyConnection.Dispose()
            End Try

            For Each RW As DataRow In dt.Rows
                If CC_Cbo_LoadGroup.Items.Contains(RW.Item(0)) Then Continue For
                If RW.Item(0) = Nothing Then Continue For
                CC_Cbo_LoadGroup.Items.Add(RW.Item(0))
                lst.Add(RW.Item(0))
            Next
            Try
                MySource.AddRange(lst.ToArray())
                CC_Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                CC_Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                CC_Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try

            CC_Cbo_LoadGroup.SelectedIndex = 0

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Call EndProgressBar()

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    'This sub help to to delete columns which is uselss
    Private Sub Del_EmpCol()

        Try
            ' The loop starts at the last used column, UsedRange.Column + Columns.Count - 1, so a
            ' used range of C:F starts at 3 + 4 - 1 = 6. Going right to left means a deletion
            ' never shifts a column that has not been checked yet.
            For I As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1 To 1 Step -1
                ' CountA of 0 means the whole column holds no values.
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA((Globals.ThisAddIn.Application.ActiveSheet.Columns(I))) = 0) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(I).EntireColumn.Delete()
                End If
            Next

            ' Any error during deletion or selection is swallowed.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Catch ex As Exception

        End Try

    End Sub

End Class
