' Tidies the active Excel sheet and fills the ledger pickers for the columnar purchase register
' form. FillFromAbove looks in row 1 for the Date, LedgerName and VchType headers. In each column
' it finds, it copies values down into blank cells and then saves the workbook. The radio buttons
' and the Show button choose how ledgers are loaded; contains mode queries Tally over ODBC and
' fills the checklist, the combo box and its autocomplete list together. Delete_EmpCol removes
' columns whose only filled cell is the header in row 1.
Imports System.Text.RegularExpressions
Imports System.Data.Odbc
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A heading that is not found in row 1 is skipped. Any failure while filling a column is
    ''' swallowed, and the save for that column is skipped with it.
    ''' </summary>
    Private Sub FillFromAbove()
        STartProgressBar()
        Dim Data_Dates As New List(Of String)
        ' The name is kept so that each later Range call runs against this sheet.
        Dim strSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Data_Dates.Clear()
        Data_Dates.Add("Date")
        Data_Dates.Add("LedgerName")
        Data_Dates.Add("VchType")
        Dim Data_Heading As String = Nothing
        Dim Data_Heading1 As String = Nothing
        Dim loop2 As Integer = 0
        ' This is the row count of the used range, and it serves as the last row of each filled
        ' block.
        Dim lastrowNum As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim lastcolNum As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
        For i = 0 To Data_Dates.Count - 1
            Data_Heading = Data_Dates(i).ToString()
            ' Headings and row-1 cells are both stripped to letters, digits and underscores before
            ' comparing, so "Vch Type" in the sheet matches "VchType".
            Data_Heading1 = Regex.Replace(Data_Heading, "[^A-Za-z0-9_]", "")
            loop2 = 0
            Try
                Dim LastStep_Col As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim findColNumOrginal As String = Nothing
                For j As Integer = 1 To LastStep_Col
                    findColNumOrginal = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value
                    findColNumOrginal = Regex.Replace(If(findColNumOrginal, ""), "[^A-Za-z0-9_]", "")
                    If findColNumOrginal = Data_Heading1 Then
                        loop2 = j
                        Exit For
                    End If
                Next
            Catch
            End Try
            ' loop2 stays 0 when no row-1 cell matches, so that heading is skipped.
            If loop2 = 0 Then
                Continue For
            End If
            ' The block starts at row 3.
            Dim r As Excel.Range
            With Globals.ThisAddIn.Application.Worksheets(strSheetName).Select
                r = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, loop2), Globals.ThisAddIn.Application.Cells(lastrowNum, loop2))
            End With
            r.Select()
            Dim strDteColCol1 As String = Nothing
            ' After r.Select the active cell is the top of r, so this captures the row-3 format,
            ' which is reapplied after the fill.
            strDteColCol1 = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
            Dim strDteColCol As String = Nothing
            Try
                For Each Cell As Excel.Range In r
                    strDteColCol = Cell.Value(Type.Missing)
                    ' An empty cell gives Nothing, which VB treats as equal to "". Such cells are
                    ' cleared so that SpecialCells later sees them as blank.
                    If strDteColCol = "" Then
                        Cell.Clear()
                    End If
                Next


            Catch ex As Exception

            End Try
            ' This stays 1 if no empty cell is found, so r1 then starts at the header row.
            Dim st_row As Integer = 1
            r.Select()

            Try
                For Each Cell As Excel.Range In r
                    strDteColCol = Cell.Value(Type.Missing)
                    If strDteColCol = "" Then
                        ' An A1 address such as "$C$7" splits on "$" into "", "C" and "7", so
                        ' element 2 is the row number.
                        st_row = Split(Cell.Address(Missing.Value, Missing.Value, Excel.XlReferenceStyle.xlA1, Missing.Value, Missing.Value), "$")(2)
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim r1 As Excel.Range
            With Globals.ThisAddIn.Application.Worksheets(strSheetName).Select
                r1 = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(st_row, loop2), Globals.ThisAddIn.Application.Cells(lastrowNum, loop2))
            End With
            r1.Select()
            Try
                ' SpecialCells raises an error when r1 has no blanks, which jumps to the Catch and
                ' skips the save.
                Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                ' Every selected blank gets one relative formula pointing at the cell directly
                ' above. Runs of blanks therefore chain down from the last filled cell.
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                With r1
                    ' Assigning the values back onto themselves turns the copied formulas into
                    ' plain constants.
                    .Value = .Value
                End With
                Globals.ThisAddIn.Application.Selection.NumberFormat = strDteColCol1
                Globals.ThisAddIn.Application.Columns("A:A").select
                ' Column A is forced to a date format on every pass, whichever column was just
                ' filled.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"

                Globals.ThisAddIn.Application.Cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ex As Exception

            End Try

        Next

    End Sub

    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.CheckedChanged
        If Rb_Group.Checked = True Then
            Txt_Contains.Enabled = False
            Btn_Show.Enabled = False
            ' These shared values tell the modal ledger-selection dialog to list ledgers by the
            ' chosen primary group.
            DB_Ledgers_Status = "All"
            DB_PriGrp_Status = "True"
            DB_PriGrp_Name = CStr(Cb_PrimaryGroupList.SelectedItem)
            Dim Obj = New Frm_SelectLedgerBasedOnParent()
            Obj.ShowDialog()
            Obj.Dispose()
            ' If the dialog left Close_LoadingBox as "Close", nothing is loaded. The progress bar
            ' is ended either way.
            If Close_LoadingBox = "Close" Then
            Else
                LoadValidLedgerGroup()
                Chk_SelectAll.Checked = True
            End If
            EndProgressBar()
        End If
    End Sub

    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked = True Then
            Txt_Contains.Enabled = False
            Btn_Show.Enabled = False
            ' The placeholder is added before LoadValidLedger runs.
            Me.Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

            LoadValidLedger()
            Chk_SelectAll.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' LoadValidLedgerWithContains clears the combo and adds the placeholder again itself.
    ''' </summary>
    Private Sub Btn_Show_Click(sender As Object, e As EventArgs) Handles Btn_Show.Click
        Me.Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        LoadValidLedgerWithContains()
        Chk_SelectAll.Checked = True
    End Sub

    ''' <summary>
    ''' This only enables the text box and the Show button; the load happens when Show is clicked.
    ''' </summary>
    Private Sub Rb_Contains_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Contains.CheckedChanged
        If Rb_Contains.Checked = True Then
            Txt_Contains.Enabled = True
            Btn_Show.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Clears all three ledger lists, then runs a "contains" query against Tally and rebuilds them.
    ''' A failed connection or query is reported in a message box. Screen updating and alerts are
    ''' turned back on afterwards.
    ''' </summary>
    Public Sub LoadValidLedgerWithContains()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Me.Cbo_LedgerName.Items.Clear()
        Me.Chk_SelectLedger.Items.Clear()
        lst1.Clear()
        MySource1.Clear()
        Me.Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        Try
            ' Ledger
            Dim oCmd As OdbcConnection
            oCmd = New OdbcConnection
            Dim dt As New DataTable
            Try
                ' The DSN follows the process bitness: pointer size 4 means 32-bit and 8 means
                ' 64-bit. Any other size leaves an unconfigured connection, and Open then fails
                ' into the outer Catch.
                If (IntPtr.Size = 4) Then
                    oCmd = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    oCmd = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            'The Connection is updated as per the Machine environment
            Dim str3 As String = Trim(Txt_Contains.Text)
            ' Single quotes are doubled so that the text the user typed stays inside the quoted
            ' literal. Without a primary group, or with "All", every group is searched.
            Dim strTallyQuery As String = "Select $Name as [Name] From  ListofAllLedgers Where $Name Contains '" & str3.Replace("'", "''") & "'"
            If Chk_PrimaryGroup.Checked = True Then
                Dim str2 As String = Nothing
                str2 = Cb_PrimaryGroupList.SelectedItem.ToString()
                If str2 <> "All" Then
                    strTallyQuery = "Select $Name as [Name] From  ListofAllLedgers Where $_PrimaryGroup = '" & str2.Replace("'", "''") & "' And $Name Contains '" & str3.Replace("'", "''") & "'"
                End If
            End If


            With oCmd
                .Open()
                Try
                    Dim da As New OdbcDataAdapter(strTallyQuery, oCmd)
                    da.Fill(dt)
                Finally
                    .Close()
                End Try
            End With
            ' A name is skipped if the combo already holds it, which also covers the placeholder.
            ' Empty names and the Profit & Loss ledger are skipped too. Every other name goes into
            ' all three lists, so they stay in step.
            For Each row As DataRow In dt.Rows
                If Me.Cbo_LedgerName.Items.Contains(row(0)) Then
                ElseIf row(0) = Nothing Then
                ElseIf row(0).ToString().Contains("Profit & Loss A/c") Then
                Else
                    Me.Chk_SelectLedger.Items.Add(row(0))
                    Me.Cbo_LedgerName.Items.Add(row(0))
                    lst1.Add(row(0))
                End If

            Next

            Try
                ' lst1 and MySource1 are cleared on entry, so the autocomplete list holds only
                ' this query's names.
                MySource1.AddRange(lst1.ToArray())
                Me.Cbo_LedgerName.AutoCompleteCustomSource = MySource1
                Me.Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Me.Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try

            ' Index 0 is the placeholder added after the clear.
            Me.Cbo_LedgerName.SelectedIndex = 0
        Catch ex As System.Exception
            MessageBox.Show("Unable to load ledgers: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
        End Try
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' The loop runs from right to left so that deleting a column does not shift the columns still
    ''' to be checked. DisplayAlerts is turned off here and is not turned back on in this method.
    ''' </summary>
    Private Sub Delete_EmpCol()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim LastStep_Col As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For ic = LastStep_Col To 1 Step -1
                ' A count of one together with a filled row-1 cell means the header is the only
                ' content. Such a column is deleted.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(ic)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, ic).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ic).EntireColumn.Delete()

                    End If

                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
