' Builds and fills Excel worksheets for the income and expenditure form, working on whatever sheet
' is active when each method runs. Load_to_Excel_Sheet binds the first table of
' GlobalVariable1.cDs to a grid on a hidden FrmNavigate, copies the grid through the clipboard
' onto a new sheet, then formats it. Delete_DupHeader drops row 2 when it repeats the "Date"
' header. Add_ParentPriGrp_OBCB reads the names under B2 into AryLedgerName, queries an ODBC data
' source for each ledger's parent and primary group, and writes them into the columns whose
' headers contain "Parent" and "PrimaryGroup". The methods share the active sheet, the clipboard
' and the Excel alert and screen-updating flags.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Security.Cryptography
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid lets the table be exported as tab-separated clipboard text, so a single paste fills
    ''' the sheet. Grid columns tagged "N", "c" or "D" are later right-aligned and given the Comma
    ''' style. On success this form closes.
    ''' </summary>
    Private Sub Load_to_Excel_Sheet()
        Dim i As Integer
        Try
            Dim IncExp_Frm As New FrmNavigate
            With IncExp_Frm
                ' An empty table leaves the grid unbound, so the RowCount check below shows the
                ' "No Records" message and nothing is added to the workbook.
                If GlobalVariable1.cDs.Tables(0).Rows.Count <> 0 Then
                    IncExp_Frm.DataGridView1.DataSource = GlobalVariable1.cDs.Tables(0)
                End If
                If IncExp_Frm.DataGridView1.RowCount = 0 Then
                    MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                Else
                    ' Passing the current active sheet as the Before argument inserts the new
                    ' sheet in front of it, and Excel makes the new sheet active, which every
                    ' ActiveSheet reference below depends on.
                    Dim sheetname = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                    Try
                        ' Renaming throws when a sheet already has this name, so the fallback
                        ' appends the current millisecond, for example "DayBook_Summary_437".
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "DayBook_Summary"
                    Catch
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ("DayBook_Summary" & "_" & Now.Millisecond.ToString())
                    End Try
                    ' The header row comes from the table's column names. Excel cells are 1-based,
                    ' so table column 0 goes to cell (1, 1).
                    For i = 0 To GlobalVariable1.cDs.Tables(0).Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = GlobalVariable1.cDs.Tables(0).Columns(i).ToString
                    Next

                    Dim arrayColumnIndex As New ArrayList
                    Try
                        ' Any exception here is swallowed, so formatting goes ahead with whatever
                        ' indexes were collected before it.
                        For Each dc As DataGridViewColumn In IncExp_Frm.DataGridView1.Columns
                            If dc.Tag = "N" Or dc.Tag = "c" Or dc.Tag = "D" Then
                                arrayColumnIndex.Add(dc.Index)
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With xlWorkSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True

                        ' Header text is left out of the copy because row 1 already holds the
                        ' headers, so the pasted block starts at A2.
                        IncExp_Frm.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        IncExp_Frm.DataGridView1.SelectAll()
                        Dim dataObj As String = TryCast(IncExp_Frm.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
                        ' The target spans the grid's size. With 5 columns and 100 rows this is
                        ' A2:E101, the last row being RowCount + 1 because of the header row.
                        .Range("A2:" & GlobalVariable1.ConvertToLetter(IncExp_Frm.DataGridView1.ColumnCount) & IncExp_Frm.DataGridView1.RowCount + 1, misValue).Select()
                        .Paste()
                        Clipboard.Clear()
                    End With

                    ' The sheet name is recorded in GlobalVariable1.temp_sheetnames, the shared
                    ' list of sheets created by this code.
                    GlobalVariable1.temp_sheetnames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                    releaseObject1(xlWorkSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes everything above it, so
                    ' the header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    'Below code use for allignment of
                    'text.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Try
                        Dim i1 As Integer
                        For i1 = 0 To arrayColumnIndex.Count - 1
                            ' Grid column indexes are 0-based and Excel column numbers start at 1,
                            ' so grid column 2 formats sheet column 3 (C).
                            Globals.ThisAddIn.Application.ActiveSheet.columns(arrayColumnIndex(i1) + 1).select
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Next
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    ' Row 1 is centered after the sheet-wide left alignment was applied, so
                    ' headers are the one row that differs. Autofit runs again because the Comma
                    ' style can widen numbers.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    ' Close runs before the helper form is disposed. The cursor is reset both here
                    ' and in the handler, so it is restored whether the export succeeds or fails.
                    Me.Close()
                    IncExp_Frm.Hide()
                    IncExp_Frm.Dispose()
                    IncExp_Frm = Nothing
                    Me.Cursor = Cursors.Default
                End If
            End With
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' A2 is read from the active sheet. When it equals "Date", row 2 is deleted and the rows below
    ''' move up. Alerts and screen updating are switched off during the change and switched back on
    ''' at the end.
    ''' </summary>
    Private Sub Delete_DupHeader()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim strColumnBVal As String = Nothing
        strColumnBVal = Globals.ThisAddIn.Application.Range("A2").Value
        If strColumnBVal = "Date" Then
            Globals.ThisAddIn.Application.Rows("2:2").Select
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.Range("A1").Select()
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' The two header searches start after A2 and search by rows, taking the first partial,
    ''' case-insensitive match. If either header is not found, the exception is swallowed and its
    ''' address stays Nothing.
    ''' </summary>
    Private Sub Add_ParentPriGrp_OBCB()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim strFirstColumnAddress As String = Nothing
        Dim strSecondColumnAddress As String = Nothing
        Try
            Globals.ThisAddIn.Application.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            strFirstColumnAddress = Globals.ThisAddIn.Application.Selection.Address
            ' The address from the Find result is passed through GlobalVariable1.REMOVEALPHA, and
            ' that result is later joined to a row number to name the target cell.
            strFirstColumnAddress = GlobalVariable1.REMOVEALPHA(strFirstColumnAddress)

            Globals.ThisAddIn.Application.Range("A2").Select
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            strSecondColumnAddress = Globals.ThisAddIn.Application.Selection.Address
            strSecondColumnAddress = GlobalVariable1.REMOVEALPHA(strSecondColumnAddress)

        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        ' The copy runs from B2 down to the last filled cell before the first blank one. The
        ' clipboard text is then split per line, so AryLedgerName(iE) holds the name in sheet row
        ' iE + 2.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
        Globals.ThisAddIn.Application.Selection.Copy
        Dim strObjectsAsRows As String = Clipboard.GetText
        Try
            ' Double quotes are stripped and the text is trimmed, which also removes the trailing
            ' line break, so the split gives no empty last entry.
            strObjectsAsRows = strObjectsAsRows.Replace(Chr(34), "").Trim
            GlobalVariable1.HttpReplace()
        Catch ex As Exception
        End Try
        AryLedgerName.Clear()
        ' When nothing was copied, AryLedgerName stays empty and the matching loop below writes no
        ' cells.
        If strObjectsAsRows = Nothing Then
        Else
            Dim arrLines As String() = strObjectsAsRows.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            For Each strItem As String In arrLines
                AryLedgerName.Add(strItem)
            Next strItem
        End If
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.Range("A2").Select()
        Try
            Dim conGroup As New Data.Odbc.OdbcConnection()
            Dim dtGroups As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN is
                ' chosen to match the process's bitness.
                If IntPtr.Size = 4 Then
                    conGroup = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conGroup = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim strSelectQuery As String = Nothing
            ' The query returns the name, parent and primary group as columns 0, 1 and 2. The
            ' matching loop reads them by those positions.
            strSelectQuery = ("Select $Name,$Parent,$_PrimaryGroup" + " from ListofAllLedgers")
            conGroup.Open()
            ' The connection is closed before matching, also when Fill fails, and the matching
            ' loop uses only the filled table.
            Try
                Dim mydaGroup As New Data.Odbc.OdbcDataAdapter(strSelectQuery, conGroup)
                mydaGroup.Fill(dtGroups)
            Finally
                conGroup.Close()
            End Try

            ' Every ledger row from the query is compared with every name taken from the sheet, so
            ' the work grows with the product of the two counts.
            For Each rowJV As DataRow In dtGroups.Rows
                For iE As Integer = 0 To AryLedgerName.Count - 1
                    ' Both the name from the query and the sheet text are lowercased, so the match
                    ' ignores case. Every matching row is filled, including repeated names.
                    If LCase(rowJV(0)) = LCase(AryLedgerName(iE).ToString) Then
                        Dim strColumnOneSelector As String = Nothing
                        Dim strColumnTwoSelector As String = Nothing
                        ' The row number is iE + 2 because the names start at B2. For example, iE
                        ' = 3 addresses sheet row 5.
                        strColumnOneSelector = strFirstColumnAddress & iE + 2
                        strColumnTwoSelector = strSecondColumnAddress & iE + 2
                        Globals.ThisAddIn.Application.ActiveSheet.Range("" & strColumnOneSelector & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = rowJV(1)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("" & strColumnTwoSelector & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = rowJV(2)
                    End If
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' The flags are restored after the handler, so they are switched back on even when the
        ' query or the matching loop fails.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
