' Exports a form's query result to a new Excel worksheet, and fills in parent and primary-group
' columns for ledger names on the active sheet. Load_to_Excel_Sheet binds the first table of cDs
' to a grid on a FrmNavigate instance and writes that table's column names into row 1. It then
' pastes the grid's rows below them through the clipboard, formats and freezes the sheet, and
' records its name in temp_sheetnames. Delete_DupHeader drops a second header row whose first cell
' reads "Date". Add_ParentPriGrp_OBCB reads ledger names from column B, looks each one up through
' ODBC and writes the matching parent and primary group beside it. All three work on whichever
' sheet is active, so the order in which sheets are activated decides where they write.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports WINCER_Tab.CustomTabControl
Imports System.Data.Odbc
Imports System.Net.Mail

Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    Private Sub Load_to_Excel_Sheet()
        Try
            ' The navigate form is not displayed here; its grid serves only as the source of the
            ' clipboard text and of the column Tag values.
            Dim obj_Frm_Navigate As New FrmNavigate
            With obj_Frm_Navigate
                ' When table 0 is empty the grid stays unbound, and the RowCount test below
                ' decides whether anything is exported.
                If cDs.Tables(0).Rows.Count <> 0 Then
                    obj_Frm_Navigate.DataGridView1.DataSource = cDs.Tables(0)
                End If
                If obj_Frm_Navigate.DataGridView1.RowCount = 0 Then
                    MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                Else
                    ' Excel activates a sheet it adds, so every later ActiveSheet call in this
                    ' method addresses the new sheet, which sits right after the previously active
                    ' one.
                    Dim xlsheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "DayBook_Summary"
                    Catch ex As Exception
                        ' Sheet names must be unique within a workbook, so a clash falls back to a
                        ' name with the current millisecond (0 to 999) appended, such as
                        ' DayBook_Summary_417.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "DayBook_Summary" & "_" & Now.Millisecond
                    End Try
                    ' Excel cells are 1-based, so DataTable column i becomes the header in row 1,
                    ' column i + 1.
                    For i = 0 To cDs.Tables(0).Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = cDs.Tables(0).Columns(i).ToString()
                    Next
                    Dim col_list As New ArrayList
                    Try
                        ' Columns tagged "N", "c" or "D" get right alignment and the Comma style
                        ' further down; errors here are swallowed, leaving whatever indexes were
                        ' collected so far.
                        For Each dgv_col As System.Windows.Forms.DataGridViewColumn In obj_Frm_Navigate.DataGridView1.Columns
                            If dgv_col.Tag = "N" Or dgv_col.Tag = "c" Or dgv_col.Tag = "D" Then
                                col_list.Add(dgv_col.Index)
                            End If
                        Next
                    Catch ex As Exception
                    End Try

                    Dim activeSht As Object = Globals.ThisAddIn.Application.ActiveSheet
                    With activeSht
                        .Range("A1").EntireRow.Font.Bold = True
                        ' Leaving out header text makes the copied block data only, so it lands
                        ' under the headers that were already written into row 1.
                        obj_Frm_Navigate.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                        obj_Frm_Navigate.DataGridView1.SelectAll()
                        Dim dataObj As DataObject = obj_Frm_Navigate.DataGridView1.GetClipboardContent()
                        ' Putting the grid content back on the clipboard as plain Unicode text
                        ' lets Excel's Paste split the tab-separated values into cells.
                        Dim ClipboardText As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                        System.Windows.Forms.Clipboard.SetText(ClipboardText, TextDataFormat.UnicodeText)
                        ' The target runs from A2 to the column ConvertToLetter gives for
                        ' ColumnCount and to row RowCount + 1, so 10 grid rows fill rows 2 to 11.
                        .Range("A2:" + ConvertToLetter(obj_Frm_Navigate.DataGridView1.ColumnCount) & obj_Frm_Navigate.DataGridView1.RowCount + 1).Select()
                        .Paste()
                        System.Windows.Forms.Clipboard.Clear()
                    End With
                    ' The recorded name includes any millisecond suffix added above.
                    temp_sheetnames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                    releaseObject1(activeSht)

                    With Globals.ThisAddIn.Application.ActiveSheet.Tab
                        .ColorIndex = 33
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes keeps header row 1 visible while
                    ' scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Try
                        For i As Int32 = 0 To col_list.Count - 1
                            ' col_list holds 0-based grid indexes, so adding 1 gives Excel's
                            ' column number; grid index 2 becomes sheet column 3.
                            Globals.ThisAddIn.Application.ActiveSheet.columns(col_list(i) + 1).select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight '= -4152
                            Globals.ThisAddIn.Application.Selection.Style = ("Comma")
                        Next
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    ' The column-wide right alignment above also hit the header cells, so row 1 is
                    ' re-centred and bolded here and the columns are fitted again.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Me.Close()
                    obj_Frm_Navigate.Hide()
                    obj_Frm_Navigate.Dispose()
                End If
            End With
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' When A2 on the active sheet holds "Date", row 2 is deleted and the rows below it move up;
    ''' alerts and screen updating are off only while this runs.
    ''' </summary>
    Private Sub Delete_DupHeader()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim check1 As String = Nothing
        check1 = Globals.ThisAddIn.Application.Range("A2").Value
        If check1 = "Date" Then
            Globals.ThisAddIn.Application.Rows("2:2").Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.Range("A1").Select()
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Fills the Parent and PrimaryGroup columns for each ledger name listed in column B, starting
    ''' at row 2.
    ''' </summary>
    Private Sub Add_ParentPriGrp_OBCB()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim parentstrAdd As String = Nothing, PrigrpstrAdd As String = Nothing
        Try
            Globals.ThisAddIn.Application.Range("A2").Select()
            ' The search begins after A2, runs row by row and wraps around; it uses a partial,
            ' case-insensitive match against formulas.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            parentstrAdd = Globals.ThisAddIn.Application.Selection.Address
            ' The result is later joined with a row number to form a cell address, so it has to
            ' yield the column part of the found cell's address.
            parentstrAdd = REMOVEALPHA(parentstrAdd)

            Globals.ThisAddIn.Application.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            PrigrpstrAdd = Globals.ThisAddIn.Application.Selection.Address
            PrigrpstrAdd = REMOVEALPHA(PrigrpstrAdd)
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        ' The selection grows from B2 down to the last cell of the contiguous non-empty block,
        ' which is taken as the list of ledger names.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()

        ' Copied cells come out as one text line per row, ending in a line break; Trim removes
        ' that break so the split yields no empty last entry.
        Dim data As String = Clipboard.GetText()
        Try
            data = data.Replace("""", "").Trim()
            HttpReplace()
        Catch ex As Exception

        End Try
        ' The position in AryLedgerName maps to the sheet row: entry i came from row i + 2,
        ' because the copy started at B2.
        AryLedgerName.Clear()
        If data <> vbNullString Then
            Dim lines() As String = data.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            For Each line As String In lines
                AryLedgerName.Add(line)
            Next
        End If
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.Range("A2").Select()

        Try
            Dim odbcConnectionNew As New OdbcConnection
            Dim dbDataSet1 = New DataTable()
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one; ODBC data sources
                ' are registered separately for each bitness, so the DSN has to match the process.
                If IntPtr.Size = 4 Then
                    odbcConnectionNew = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    odbcConnectionNew = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim command As String = Nothing
            ' The three selected fields come back as columns 0, 1 and 2 of each row used in the
            ' matching loop.
            command = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
            Try
                odbcConnectionNew.Open()
                Dim dbDataAdapterNew = New OdbcDataAdapter(command, odbcConnectionNew)
                dbDataAdapterNew.Fill(dbDataSet1)
            Finally
                odbcConnectionNew.Close()
            End Try
            ' Every fetched ledger is compared case-insensitively with every name from the sheet,
            ' so repeated names on the sheet are all filled; a match with entry 3 writes to row 5
            ' of both target columns.
            For Each data_temp As DataRow In dbDataSet1.Rows
                For i As Int32 = 0 To AryLedgerName.Count - 1
                    If LCase(data_temp(0)) = LCase(AryLedgerName(i).ToString()) Then
                        Dim strAdd As String = Nothing
                        Dim grpAdd As String = Nothing
                        strAdd = parentstrAdd & (i + 2)
                        grpAdd = PrigrpstrAdd & (i + 2)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(strAdd & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = data_temp(1)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(grpAdd & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = data_temp(2)
                    End If
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
