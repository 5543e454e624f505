' Exports the rows of the form's grid, bound to the first table of the shared dataset in
' GlobalVariable1.cDs, onto a new worksheet of the active workbook through the add-in's
' Application object, then formats and saves it. The chart menu handler runs this export and
' continues to the Charts dialog only when rows were exported. A separate path builds a
' placeholder sheet for an empty grid. Both export paths turn off screen updating and alerts
' before writing. Sheet names come from GlobalVariable1.ListOfSheetNames and are recorded in
' shared lists for use elsewhere.
Imports Microsoft.Win32
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports WINCER_TAB_CustomTabControl
Imports WINCER_Common_Functions.CFunctions
Imports WINCER_Common_Functions.Vars
Imports WINCER_GRD.MyDataGridViewResults
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCER_GRD

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A sheet is built only when the grid has no rows. The form is closed and the menus are
    ''' updated in either case.
    ''' </summary>
    Public Sub ExportToExcel4Empty()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Any failure from NumericSettings is swallowed so the export still proceeds.
            NumericSettings(2, False)
        Catch ex As Exception
        End Try

        If Me.DataGridView1.RowCount = 0 Then
            ' The new sheet goes after the last sheet and becomes the active sheet, which is why
            ' the following lines address ActiveSheet and ActiveCell.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.Sheets.Count))
            Dim ShtName As String = Nothing
            ShtName = GlobalVariable1.ShtName
            Dim SheetNames = GlobalVariable1.ListOfSheetNames(ShtName)
            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetNames
            ' The same sheet name is appended to both AryClassifyFld and AryClassifyDel.
            GlobalVariable1.AryClassifyFld.Add(SheetNames)
            GlobalVariable1.AryClassifyDel.Add(SheetNames)
            Globals.ThisAddIn.Application.Sheets(SheetNames).Select()
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
            Globals.ThisAddIn.Application.ActiveSheet.columns("A").autofit
            Globals.ThisAddIn.Application.Cells(1, 1).Select()
        End If
        Me.Close()
        EnableDisableMenuAfterExcelView()
    End Sub

    Private Sub Mnu_Excel_Chart_Click(sender As System.Object, e As System.EventArgs) Handles Mnu_Excel_Chart.Click
        Try
            Load_to_Excel_Sheet()
            ' Load_to_Excel_Sheet closes the form only after it has exported rows. When the form
            ' is still undisposed and the grid is empty, nothing was written, so the chart step is
            ' skipped.
            If Not Me.IsDisposed AndAlso Me.DataGridView1.RowCount = 0 Then Exit Sub
            LoadGlobalVariables()
            Dim dialog As New Charts
            Me.Hide()
            dialog.ShowDialog()
            Try
                ' A failed save is ignored, and the outer Catch swallows any other error from the
                ' export or the dialog.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Load_to_Excel_Sheet()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is rebound only when the table has rows. With an empty table the grid keeps its
        ' current source, so the RowCount test below decides the branch.
        If GlobalVariable1.cDs.Tables(0).Rows.Count <> 0 Then
            Me.DataGridView1.DataSource = GlobalVariable1.cDs.Tables(0)
        End If


        If Me.DataGridView1.RowCount = 0 Then
            MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Else

            ' Unlike the empty-grid path, the new sheet is inserted right after the currently
            ' active sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim GFName As String = GlobalVariable1.GFName

            Try
                ' If naming fails, the sheet keeps the default name Excel gave it.
                Dim SheetNames = GlobalVariable1.ListOfSheetNames(GFName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetNames
            Catch ex As Exception

            End Try

            ' Row 1 takes the dataset table's column names rather than the grid's header texts.
            For i = 0 To GlobalVariable1.cDs.Tables(0).Columns.Count - 1 Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = GlobalVariable1.cDs.Tables(0).Columns(i).ToString()
            Next

            ' Data starts at sheet row 2. A cell whose text contains "." and parses as Decimal is
            ' rewritten in the grid with "{0:n}" before it is copied; for example, 1234.5 becomes
            ' "1,234.50" under a US culture. Other values are copied raw. A null cell value makes
            ' ToString throw, and the Catch then writes the raw value.
            For r = 0 To Me.DataGridView1.Rows.Count - 1
                Dim sItem As String = Nothing
                Dim sItemRev As Decimal
                Try
                    For c = 0 To Me.DataGridView1.Columns.Count - 1

                        Try
                            sItem = Me.DataGridView1.Rows(r).Cells(c).Value.ToString()
                            If sItem.Contains(".") Then
                                Try
                                    sItemRev = CDec(sItem)


                                    Me.DataGridView1.Rows(r).Cells(c).Value = String.Format("{0:n}", sItemRev)

                                    Globals.ThisAddIn.Application.ActiveSheet.cells(r + 2, c + 1) = Me.DataGridView1.Rows(r).Cells(c).Value

                                Catch ex As Exception
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(r + 2, c + 1) = Me.DataGridView1.Rows(r).Cells(c).Value
                                End Try
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.cells(r + 2, c + 1) = Me.DataGridView1.Rows(r).Cells(c).Value
                                'cells(row, col)
                            End If
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.cells(r + 2, c + 1) = Me.DataGridView1.Rows(r).Cells(c).Value
                        End Try

                    Next
                Catch ex As Exception

                End Try
            Next

            Dim worksheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            'bold entire row
            With worksheet1
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The cells just written are then overwritten by pasting the grid's tab-separated
                ' text, without headers, into A2 through the last column and row RowCount+1. For
                ' example, 3 columns and 10 rows give A2:C11. The pasted text includes the number
                ' strings formatted above. The clipboard is cleared afterwards.
                Me.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.DataGridView1.SelectAll()
                Dim result As String = TryCast(Me.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, System.Windows.Forms.TextDataFormat.UnicodeText)

                .Range("A2:" & ConvertToLetter(Me.DataGridView1.ColumnCount) & Me.DataGridView1.RowCount + 1, misValue).Select()

                .Paste()
                Clipboard.Clear()
            End With

            ' The sheet name is recorded in temp_sheetnames on the shared globals.
            GlobalVariable1.temp_sheetnames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

            releaseObject1(worksheet1)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Row 2 is selected before freezing panes so that header row 1 stays fixed while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' All four period types right-align columns A to H. Any other value keeps the left
            ' alignment set above.
            If gRePeriodType = "First" Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:H").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            ElseIf gRePeriodType = "Second" Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:H").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            ElseIf gRePeriodType = "Third" Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:H").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            ElseIf gRePeriodType = "Fourth" Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:H").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim FoundCharacter As String = Nothing
                ' The loop scans header cells from column 50 down to column 1. Each header
                ' containing "Perc" gets its whole column set to the "Comma" style. An empty
                ' header returns Nothing, so Contains throws, and the inner Catch skips that
                ' column.
                For i As Integer = 50 To 1 Step -1
                    FoundCharacter = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                    Try
                        If FoundCharacter.Contains("Perc") Then


                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Select()

                            Dim address As Object = Globals.ThisAddIn.Application.Selection.Address
                            address = REMOVEALPHA(CStr(address))
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & address & "").EntireColumn.Select()

                            Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        End If

                    Catch ex As Exception

                    End Try
                Next

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The header row is then centred both ways and made bold, which overrides the earlier
            ' left and right alignment for row 1.
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            End With

            With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1)
                .EntireRow.font.bold = True
            End With

            ' Columns are autofitted again after the restyling. Then the workbook is saved, the
            ' form is closed, and screen updating and alerts are restored.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            Me.Close()

            Me.Cursor = Cursors.Default
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        End If
    End Sub

    Private Sub Load_Theme_Ini()
        Try
            ' A fixed theme file under pfFolderPath is read as text and applied, then Ribbon1 is
            ' refreshed. A missing file or a failure while applying it is ignored, and the current
            ' theme is left in place.
            Dim ThemeIniFile As String = GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\Themes\BluewithLightBgTheme.ini"
            Dim IniContent As String = File.ReadAllText(ThemeIniFile)

            System.Windows.Forms.Theme.ColorTable.ReadThemeIniFile(IniContent)

            Me.Ribbon1.Refresh()

        Catch ex As Exception
        End Try
    End Sub

End Class
