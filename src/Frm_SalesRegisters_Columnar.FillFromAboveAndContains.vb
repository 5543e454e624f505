' Fills blank cells in the Date, LedgerName and VchType columns of the active Excel sheet with the
' value above them, and loads ledger names from the Tally ODBC source into the ledger combo box,
' the checklist and the autocomplete list. FillFromAbove finds each column by comparing the row 1
' headers with every non-alphanumeric character removed, then fills and saves the workbook once
' per column found. The radio buttons switch between three ways of choosing ledgers: by group,
' through a dialog, all ledgers, or names containing some text. Delete_EmpCol removes columns
' whose only non-empty cell is the header.
Imports System.Runtime.Serialization.Formatters.Binary
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions


Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    Private Sub FillFromAbove()
        STartProgressBar()
        Dim lst2 As New List(Of String)
        Dim sheetNAme As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim cellName1 As String = Nothing
        Dim rowNumber As Integer = 0

        lst2.Clear()
        lst2.Add("Date")
        lst2.Add("LedgerName")
        lst2.Add("VchType")
        Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim lastcolumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

        For i = 0 To (lst2.Count - 1)
            cellName1 = lst2(i).ToString
            rowNumber = 0
            ' Headers are compared with spaces and punctuation stripped, so a row 1 header of
            ' "Ledger Name" matches "LedgerName".
            Dim outputString As String = Regex.Replace(cellName1, "[^A-Za-z0-9_]", "")

            Try
                Dim collastcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim str As String = Nothing
                For k = 1 To collastcount

                    str = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value)
                    str = Regex.Replace(str, "[^A-Za-z0-9_]", "")
                    If str = outputString Then

                        ' Despite its name, rowNumber holds the column index of the matched
                        ' header; 0 means no match, and that header is skipped.
                        rowNumber = k
                        Exit For
                    End If

                Next

            Catch ex As Exception

            End Try

            If rowNumber = 0 Then Continue For

            Globals.ThisAddIn.Application.Worksheets(sheetNAme).Select
            ' The range starts at row 3, so rows 1 and 2 are never filled.
            Dim WindowsToFIllCol As excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, rowNumber), Globals.ThisAddIn.Application.Cells(lastrow, rowNumber))

            WindowsToFIllCol.Select()
            Dim col1 As String = Nothing
            ' The format of the active cell, the first cell of the range, is captured so that it
            ' can be put back on the filled cells later.
            col1 = CType(Globals.ThisAddIn.Application.ActiveCell.NumberFormat, String)
            Dim cellValue As String = Nothing
            Try
                For Each celll As excel.Range In WindowsToFIllCol
                    cellValue = CType(celll.Value(), String)
                    ' A Nothing value also compares equal to "" here, so truly empty cells are
                    ' cleared as well. Clear removes formatting too, which is why the format was
                    ' saved above.
                    If cellValue = "" Then
                        celll.Clear()
                    End If

                Next
            Catch ex As Exception

            End Try

            Dim RowIndex As Integer = 1
            WindowsToFIllCol.Select()

            Try
                For Each celll As excel.Range In WindowsToFIllCol
                    cellValue = CType(celll.Value(), String)
                    If cellValue = "" Then
                        ' Address() returns a form like "$C$5". Splitting on "$" gives "", "C" and
                        ' "5", so index 2 is the row number of the first empty cell.
                        RowIndex = Split(celll.Address(), "$")(2)

                        Exit For
                    End If

                Next

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.Worksheets(sheetNAme).Select
            Dim SetPreviousValueRange As excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(RowIndex, rowNumber), Globals.ThisAddIn.Application.Cells(lastrow, rowNumber))
            SetPreviousValueRange.Select()

            Try
                ' SpecialCells raises an error when the range has no blank cells; the Catch then
                ' skips the fill for this column.
                Globals.ThisAddIn.Application.Selection.SpecialCells(excel.XlCellType.xlCellTypeBlanks).Select
                Globals.ThisAddIn.Application.Selection.ClearContents()
                ' Each blank cell gets a formula pointing at the cell directly above it. A run of
                ' blanks therefore chains back to the last non-blank value: rows 5 to 7 under "A"
                ' in row 4 all show "A".
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                With SetPreviousValueRange
                    ' Writing the values back onto themselves replaces the formulas with fixed
                    ' values.
                    .Value = SetPreviousValueRange.Value
                End With
                Globals.ThisAddIn.Application.Selection.NumberFormat = col1
                Globals.ThisAddIn.Application.Columns("A:A").Select
                ' Column A gets a date format after every matched header, not only after Date.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"

                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ex As Exception

            End Try

        Next


    End Sub
    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.CheckedChanged
        If Rb_Group.Checked Then
            Txt_Contains.Enabled = False
            Btn_Show.Enabled = False
            ' These shared values are set before the dialog opens so that
            ' Frm_SelectLedgerBasedOnParent can use them. Close_LoadingBox is read once the dialog
            ' has closed.
            DB_Ledgers_Status = "All"
            DB_PriGrp_Status = "True"
            DB_PriGrp_Name = CStr(Cb_PrimaryGroupList.SelectedItem)
            Dim ofrm As New Frm_SelectLedgerBasedOnParent

            ofrm.ShowDialog()
            ofrm.Dispose()
            If Close_LoadingBox <> "Close" Then
                LoadValidLedgerGroup()
                Chk_SelectAll.Checked = True
            End If
            EndProgressBar()
        End If
    End Sub
    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked Then
            Txt_Contains.Enabled = False
            Btn_Show.Enabled = False
            ' LoadValidLedger is called afterwards and may clear this placeholder.
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            Call LoadValidLedger()
            Chk_SelectAll.Checked = True
        End If
    End Sub
    Private Sub Btn_Show_Click(sender As Object, e As EventArgs) Handles Btn_Show.Click
        ' LoadValidLedgerWithContains clears the items and adds the placeholder again, so this
        ' entry does not remain.
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        Call LoadValidLedgerWithContains()
        Chk_SelectAll.Checked = True
    End Sub
    Private Sub Rb_Contains_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Contains.CheckedChanged
        If Rb_Contains.Checked Then
            Txt_Contains.Enabled = True
            Btn_Show.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the ledger combo box, the checklist, lst1 and MySource1 from a Tally query that
    ''' keeps names containing Txt_Contains. Screen updating and alerts are turned off while it runs
    ''' and switched back on after any error.
    ''' </summary>
    Public Sub LoadValidLedgerWithContains()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst1.Clear()
        MySource1.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        Try
            Dim odbcConnection As New Odbc.OdbcConnection
            Dim table1 As New DataTable()
            Try
                ' The DSN is chosen by process bitness: 4-byte pointers select the 32-bit DSN and
                ' 8-byte pointers select the 64-bit one.
                If IntPtr.Size = 4 Then
                    odbcConnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    odbcConnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim query1 As String = ""
            Dim Contain As String = ""
            Contain = Trim(Txt_Contains.Text)
            ' The primary group filter is added only when Chk_PrimaryGroup is checked and the
            ' selected group is not "All". Quotes in user text are doubled before being placed
            ' inside the string literal.
            If Chk_PrimaryGroup.Checked Then
                Dim PriGrp As String = Nothing
                PriGrp = Cb_PrimaryGroupList.SelectedItem.ToString()
                If PriGrp = "All" Then
                    query1 = "Select $Name as [Name] From  ListofAllLedgers Where $Name Contains '" & Replace(Contain, "'", "''") & "'"
                Else
                    query1 = "Select $Name as [Name] From  ListofAllLedgers Where $_PrimaryGroup = '" & Replace(PriGrp, "'", "''") & "' And $Name Contains '" & Replace(Contain, "'", "''") & "'"
                End If
            Else
                query1 = "Select $Name as [Name] From  ListofAllLedgers Where $Name Contains '" & Replace(Contain, "'", "''") & "'"
            End If

            Try
                odbcConnection.Open()
                Dim adapter As New Odbc.OdbcDataAdapter(query1, odbcConnection)
                adapter.Fill(table1)
            Finally
                ' Finally closes the connection even when Fill fails. The error still reaches the
                ' outer Catch and is shown there.
                odbcConnection.Close()
            End Try


            For Each row As DataRow In table1.Rows
                ' Duplicate names and empty values are skipped, and names containing "Profit &
                ' Loss A/c" are deliberately left out of all three lists.
                If Cbo_LedgerName.Items.Contains(row(0)) Then
                    Continue For
                ElseIf row(0) = Nothing Then
                    Continue For
                ElseIf row(0).ToString.Contains("Profit & Loss A/c") Then
                Else
                    Chk_SelectLedger.Items.Add(row(0))
                    Cbo_LedgerName.Items.Add(row(0))

                    lst1.Add(row(0))

                End If
            Next

            Try
                MySource1.AddRange(lst1.ToArray)
                Cbo_LedgerName.AutoCompleteCustomSource = MySource1
                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try

            ' Index 0 is the placeholder added after the clear, so no ledger starts out selected.
            Cbo_LedgerName.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub Delete_EmpCol()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim lastcolumn As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            ' Columns are scanned from right to left, so deleting one does not shift columns that
            ' have not been checked yet.
            For count As Long = lastcolumn To 1 Step -1

                ' CountA of 1 with a non-empty row 1 cell means the header is the column's only
                ' content.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(count)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, count).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(count).EntireColumn.Delete
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub


End Class
