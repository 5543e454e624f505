' Builds and annotates a summary worksheet in the active Excel workbook from the form's dataset.
' Load_to_Excel_Sheet binds cDs.Tables(0) to a FrmNavigate grid, pastes the grid's text into a new
' sheet under a header row of the table's column names, and formats the sheet. Delete_DupHeader
' removes a second header row when A2 reads "Date". Add_ParentPriGrp_OBCB reads ledger names from
' column B, queries an ODBC ledger list, and writes each match's parent and primary group into the
' sheet's Parent and PrimaryGroup columns. All three act on whichever sheet and selection are
' active, and two of them pass data through the Windows clipboard.
Imports Microsoft.Win32.TaskScheduler
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Data
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Imports Color = System.Drawing.Color
Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

#Region "Procedures To Load DayBook to Excel"
    Private Sub Load_to_Excel_Sheet()
        Try
            Dim fr As New FrmNavigate
            With fr
                ' The grid is bound only when the table has rows, so an empty table leaves the
                ' grid at zero rows and the next check reports it and exits.
                If cDs.Tables(0).Rows.Count <> 0 Then
                    fr.DataGridView1.DataSource = cDs.Tables(0)
                End If
                If fr.DataGridView1.RowCount = 0 Then
                    MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    fr.Dispose()
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                Dim ws, ActiveSheet As Object
                Dim missValue As Object
                ' Before is Missing and After is the current active sheet, so the new sheet is
                ' inserted right after it and becomes active; every later ActiveSheet call targets
                ' this new sheet.
                ActiveSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DayBook_Summary"
                Catch
                    ' The first rename fails when a sheet of that name already exists; the
                    ' millisecond suffix (0 to 999) usually makes it unique, and a second clash
                    ' falls to the outer Catch and its message.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DayBook_Summary" & "_" & Now.Millisecond
                End Try
                ' Row 1 gets the DataTable column names; Col + 1 converts the zero-based column
                ' index to Excel's one-based cell column.
                For Col = 0 To cDs.Tables(0).Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = cDs.Tables(0).Columns(Col).ToString
                Next
                Dim AryCol As New ArrayList
                Try
                    For Each obCol As DataGridViewColumn In fr.DataGridView1.Columns
                        ' Indexes of columns tagged "N", "c" or "D" are kept zero-based here and
                        ' get right alignment and Comma style after the paste.
                        If obCol.Tag = "N" Or obCol.Tag = "c" Or obCol.Tag = "D" Then
                            AryCol.Add(obCol.Index)
                        End If
                    Next
                Catch ex As Exception
                End Try

                ws = Globals.ThisAddIn.Application.ActiveSheet
                missValue = Reflection.Missing.Value
                With ws
                    .Range("A1", missValue).EntireRow.Font.Bold = True
                    ' Headers are left out of the copied text because row 1 already holds them.
                    fr.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    fr.DataGridView1.SelectAll()
                    Dim result As String = TryCast(fr.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    System.Windows.Forms.Clipboard.SetText(result, System.Windows.Forms.TextDataFormat.UnicodeText)
                    ' The target starts at row 2, so it ends at row RowCount + 1; for 10 grid rows
                    ' the range runs from A2 to row 11 of the column that ConvertToLetter gives
                    ' for the column count.
                    .Range("A2:" & ConvertToLetter(fr.DataGridView1.ColumnCount) & fr.DataGridView1.RowCount + 1, missValue).Select()
                    .Paste()
                    ' Clearing the clipboard drops the large pasted text once it is in the sheet.
                    System.Windows.Forms.Clipboard.Clear()
                End With
                temp_sheetnames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                releaseObject1(ws)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes the panes above it, keeping the
                ' header row in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try
                    For K = 0 To AryCol.Count - 1
                        ' The grid index is zero-based, so index 3 becomes Excel column 4.
                        Globals.ThisAddIn.Application.ActiveSheet.columns(AryCol.Item(K) + 1).select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' This form closes first; the grid form is then hidden and disposed, since its
                ' only use was to supply the clipboard text.
                Me.Close()
                .Hide()
                .Dispose()
                fr = Nothing
                Me.Cursor = Cursors.Default
            End With
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub Delete_DupHeader()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim A1Val As String = Nothing
        ' Only cell A2 of the active sheet is checked; when it reads exactly "Date", row 2 is
        ' taken as a repeat of the header and deleted, moving the data up one row.
        A1Val = Globals.ThisAddIn.Application.Range("A2").Value
        If A1Val = "Date" Then
            Globals.ThisAddIn.Application.Rows.Item("2:2").Select
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.Range("A1").Select
        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Add_ParentPriGrp_OBCB() 'Added on 08-08-2023 to show Parent and Primary Group of Ledgers
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim Col_ParentNo As String = Nothing
        Dim Col_PriGrpNo As String = Nothing
        Try
            ' Find searches from the cell after the active one, so selecting A2 makes the search
            ' go by rows from B2; xlPart matches any cell whose text contains "Parent".
            Globals.ThisAddIn.Application.Range("A2").Select()
            With Globals.ThisAddIn.Application.ActiveSheet
                .Cells.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                    LookAt:=Excel.XlLookAt.xlPart,
                    SearchOrder:=Excel.XlSearchOrder.xlByRows,
                    SearchDirection:=Excel.XlSearchDirection.xlNext,
                    MatchCase:=False, SearchFormat:=False).Select()
            End With

            Col_ParentNo = Globals.ThisAddIn.Application.Selection.Address
            ' The value REMOVEALPHA derives from the found cell's address serves below as the
            ' column part of each target cell reference.
            Col_ParentNo = REMOVEALPHA(Col_ParentNo)

            Globals.ThisAddIn.Application.Range("A2").Select()

            With Globals.ThisAddIn.Application.ActiveSheet
                .Cells.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                    LookAt:=Excel.XlLookAt.xlPart,
                    SearchOrder:=Excel.XlSearchOrder.xlByRows,
                    SearchDirection:=Excel.XlSearchDirection.xlNext,
                    MatchCase:=False, SearchFormat:=False).Select()
            End With

            Col_PriGrpNo = Globals.ThisAddIn.Application.Selection.Address
            Col_PriGrpNo = REMOVEALPHA(Col_PriGrpNo)
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select() 'Select Column Name
        ' End(xlDown) stops before the first blank cell, so the list covers B2 down to the last
        ' filled cell of that unbroken run.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select() 'Select Entire column of ledger name
        Globals.ThisAddIn.Application.Selection.Copy()  'Copy Selection (Column)
        Dim Str_LedgerList As String = Clipboard.GetText()  'Read the Coloum Data in Clipboard

        Try
            ' Trim also removes any trailing line break in the copied text, so the split below
            ' gives no empty last entry.
            Str_LedgerList = Str_LedgerList.Replace(ControlChars.Quote, "").Trim
            HttpReplace()
        Catch ex As Exception
        End Try
        AryLedgerName.Clear()
        If Str_LedgerList = Nothing Then
        Else
            Dim Str_Split() = Str_LedgerList.Split(New String() {Environment.NewLine},
                                       StringSplitOptions.None)
            For Each Str As String In Str_Split
                AryLedgerName.Add(Str)
            Next
        End If
        ' Setting CutCopyMode to False ends Excel's copy mode on the selected range.
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.Range("A2").Select() 'Select Column Name
        Try
            Dim Connection As New OdbcConnection
            Dim DtLedgerList As New DataTable
            Dim TdlCompany As String
            Dim OdDataAdapter As OdbcDataAdapter
            'Select Connectionstring to Server
            Try
                ' The DSN is picked by process bitness: a 4-byte pointer means a 32-bit process
                ' and an 8-byte pointer a 64-bit one.
                If IntPtr.Size = 4 Then
                    Connection = New OdbcConnection("DSN=TallyODBC_9000;" &
                                                    "PORT=9000" &
                                                    ";DRIVER=Tally ODBC Driver;" &
                                                    "SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Connection = New OdbcConnection("DSN=TallyODBC64_9000;" &
                                                    "PORT=9000" &
                                                    ";DRIVER=Tally ODBC Driver;" &
                                                    "SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            TdlCompany = Nothing
            ' The query returns the name, parent and primary group of every ledger, read below as
            ' dr(0), dr(1) and dr(2).
            TdlCompany = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
            ' If Open fails, the outer Catch skips every write and the sheet keeps its Parent and
            ' PrimaryGroup cells unchanged.
            Connection.Open()
            Try
                OdDataAdapter = New OdbcDataAdapter(TdlCompany, Connection)
                OdDataAdapter.Fill(DtLedgerList)
            Finally
                ' The connection is closed even when Fill throws; the rows are already in
                ' DtLedgerList, so the loops below need no connection.
                Connection.Close()
            End Try
            ' Every returned ledger is compared with every sheet name, so a name listed twice on
            ' the sheet fills both rows, and when several returned rows match one name, the last
            ' one processed wins.
            For Each dr As DataRow In DtLedgerList.Rows
                For I = 0 To AryLedgerName.Count - 1
                    ' Both the ledger name from ODBC and the sheet entry are lowercased, so the
                    ' comparison ignores case.
                    If LCase(dr(0)) = LCase(AryLedgerName(I).ToString) Then '' Compare LedgerList from Tally and Selected Items
                        Dim ActCell_ParentName As String = Nothing
                        Dim ActCell_PriGrpName As String = Nothing
                        ' For I = 0 the target row is 2, so if the Parent column part were "D" the
                        ' parent goes into D2.
                        ActCell_ParentName = Col_ParentNo & (I + 2)
                        ActCell_PriGrpName = Col_PriGrpNo & (I + 2)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(ActCell_ParentName & "").select()
                        ' Each cell is selected before writing because the value is set on
                        ' ActiveCell rather than on the range itself.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = dr(1)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(ActCell_PriGrpName & "").select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = dr(2)
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
        ' Alerts and screen updating are turned back on here, after the catch, so a failed lookup
        ' still restores them.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
#End Region
End Class
