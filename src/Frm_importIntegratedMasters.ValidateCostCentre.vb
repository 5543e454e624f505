' Validates the worksheets ticked in chkl_ModulesMasters, choosing the checks by the header text
' in cell A1 of each sheet. Sheets headed "Cost Category Name" get only the mandatory-field check.
' Sheets headed "Cost Centre Name" also have their Parent and CostCategory values compared with
' lists read over ODBC through ADODB into a new sheet. Each comparison puts a SQL query over the
' two sheets in the shared fields gReFirstFld, gReSecFld and gREQryStr, calls
' FrmResultsEarlyBinding, and reads the unmatched values back from the shared DataSet cDs.
' Unmatched values go to a "CostCentre_NA" sheet and each failing check adds False to
' ListOfValidOrNot, while two passing checks remove the helper sheets. The order matters: import
' before compare, Parent before CostCategory, and Excel's active sheet must stay on the sheet each
' step just made.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports System.Management
Imports System.ComponentModel
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports newForms = System.Windows.Forms
Imports System.Drawing
Imports System.Threading
Imports Newtonsoft.Json
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Security.Cryptography
Imports mixpanel
Imports System.Text.RegularExpressions
Imports System.Reflection

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Most steps catch and ignore their own errors or only end the progress bar, so a failing step
    ''' lets the next one run. Only a failed ODBC connection or recordset open leaves early with
    ''' Exit Sub, and that also skips every ticked sheet not yet processed.
    ''' </summary>
    Protected Sub ValidateCostCentre()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts stay off for the whole run so the Worksheet.Delete calls further down do not stop
        ' for a confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Each checked item is used as a worksheet name. Activating it first matters because
            ' the helpers and every later ActiveSheet reference act on whichever sheet is active.
            For c = 0 To chkl_ModulesMasters.CheckedItems.Count - 1
                Call Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_ModulesMasters.CheckedItems(c).ToString).Activate

                Dim TestStrTest As String = Nothing
                TestStrTest = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value
                Call EndPrb()
                ' The A1 header picks the branch. "Cost Category Name" runs only the
                ' mandatory-field check, "Cost Centre Name" runs the full validation, and any
                ' other header leaves the sheet untouched.
                If TestStrTest = "Cost Category Name" Then
                    WINCER_PF.processThread.Show("Validating Cost Categories...Please wait")
                    Try
                        Call ValidateInputDataMandatoryField()
                    Catch ex As Exception
                    End Try
                ElseIf TestStrTest = "Cost Centre Name" Then
                    WINCER_PF.processThread.Show("Validating Cost Centres...Please wait")

                    Try
                        ' A failure in the mandatory-field check is swallowed, so the cross-checks
                        ' below still run.
                        Call ValidateInputDataMandatoryField()
                    Catch ex As Exception

                    End Try

                    ' Holds the name the imported sheet actually receives. Both later queries and
                    ' the cleanup deletes use this name, because a clash can change it.
                    Dim CostCentreSheetName As String = Nothing
                    Try
                        Dim stock As String = Nothing
                        Dim from As String = Nothing
                        ' Selecting "$Name" brings back a header that starts with "$"; the Replace
                        ' further down strips that character from row 1.
                        stock = "$Name"
                        from = "CostCentreBreakup"
                        STartProgressBar()
                        Dim tcn = Nothing
                        Dim recordset1 = Nothing

                        Try
                            ' Picks the data source by process bitness: IntPtr.Size 4 (32-bit
                            ' process) opens TallyODBC_9000 and 8 (64-bit) opens TallyODBC64_9000.
                            ' Any other size leaves tcn as Nothing, and the recordset open below
                            ' then fails into its catch.
                            If IntPtr.Size = 4 Then
                                tcn = CreateObject("ADODB.Connection")
                                tcn.Open("DSN=TallyODBC_9000;")
                            Else
                                If IntPtr.Size = 8 Then
                                    tcn = CreateObject("ADODB.Connection")
                                    tcn.Open("DSN=TallyODBC64_9000;")
                                End If
                            End If
                        Catch ex As Exception
                            ' A connection failure ends the progress bar, shows the message and
                            ' leaves the whole method, not just this sheet.
                            Call EndProgressBar()
                            newForms.MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", newForms.MessageBoxButtons.OK, newForms.MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()

                        Catch ex As Exception

                        End Try
                        Dim q As Integer = 1

                        Try
                            recordset1 = CreateObject("ADODB.Recordset")
                            ' ADO constants: CursorLocation 3 is a client-side cursor, and the
                            ' Open arguments 1 and 3 are a keyset cursor with optimistic locking.
                            ' The open recordset is later handed to Excel as a QueryTable
                            ' connection.
                            recordset1.CursorLocation = 3
                            recordset1.Open("Select " & stock & " from  " & from & " ", tcn, 1, 3)
                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            ' The connection is closed before leaving, and ScreenUpdating is
                            ' restored only on this exit path.
                            tcn.Close
                            tcn = Nothing
                            Call EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            newForms.MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", newForms.MessageBoxButtons.OK, newForms.MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                        ' GFName is a shared field set to a label for the import step here; it is
                        ' changed again before each comparison.
                        GFName = "Cost Centre Breakup"
                        ' Excel makes the newly added sheet, placed after the current one, the
                        ' active sheet. Every ActiveSheet reference in the import steps below
                        ' therefore targets this new sheet.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Before:=Missing.Value, After:=Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Count:=Missing.Value, Type:=Missing.Value)


                        Try
                            ' Excel refuses a sheet name already present in the workbook. The
                            ' fallback appends the current millisecond, for example
                            ' "CostCentre_Tally_512", to make a clash unlikely.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "CostCentre_Tally"
                            CostCentreSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch exp As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "CostCentre_Tally" & "_" & Now.Millisecond
                            CostCentreSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End Try

                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try

                        Try
                            ' Adds a QueryTable fed by the recordset at A1 of the new sheet, and
                            ' Refresh writes the rows into the sheet. cDs is reset to an empty
                            ' DataSet just before the refresh.
                            With CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Excel.QueryTable)
                                cDs = New DataSet
                                .Refresh(BackgroundQuery:=Missing.Value)
                            End With
                        Catch
                            ' On a QueryTable failure the connection is closed and the error
                            ' rethrown. The enclosing catch only ends the progress bar, so the
                            ' CostCategory import still runs.
                            tcn.Close
                            tcn = Nothing
                            Throw
                        End Try

                        tcn.Close
                        tcn = Nothing

                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            ' Starting from A1 and extending right to the last filled header cell
                            ' limits the "$" removal to the header row.
                            Globals.ThisAddIn.Application.Cells(1, 1).select
                            With Globals.ThisAddIn.Application.ActiveSheet
                                .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            End With
                            ' A1 is renamed to "Parent" because the Parent comparison query below
                            ' selects sf.[Parent] from this sheet.
                            Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            ' Selecting row 2 before setting FreezePanes freezes the panes above
                            ' it, keeping the header row visible while scrolling.
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            '-----------------------Top Heading ------------------------------
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.AutoFilter()
                            Catch exp As Exception
                            End Try


                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.DisplayAlerts = False

                        Catch ex As Exception
                            Call EndProgressBar()
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                        End Try
                    Catch ex As Exception
                        Call EndProgressBar()
                    End Try

                    Try
                        ' Second import: the CostCategory list is read the same way and placed
                        ' beside the Parent list on the same sheet.
                        Dim tdlTitle As String = Nothing
                        Dim FileName As String = Nothing
                        tdlTitle = "$Name"
                        FileName = "CostCategory"
                        STartProgressBar()
                        Dim tcn = Nothing
                        Dim recordset1 = Nothing

                        Try
                            If IntPtr.Size = 4 Then
                                ' Same bitness rule as the first import: a 32-bit process uses
                                ' TallyODBC_9000 and a 64-bit one uses TallyODBC64_9000.
                                tcn = CreateObject("ADODB.Connection")
                                tcn.Open("DSN=TallyODBC_9000;")
                            Else
                                If IntPtr.Size = 8 Then
                                    tcn = CreateObject("ADODB.Connection")
                                    tcn.Open("DSN=TallyODBC64_9000;")
                                End If
                            End If
                        Catch ex As Exception
                            Call EndProgressBar()
                            newForms.MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", newForms.MessageBoxButtons.OK, newForms.MessageBoxIcon.Information)
                            ' Returns from the whole method, so the Parent data already imported
                            ' is never compared.
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()

                        Catch ex As Exception

                        End Try
                        Dim t As Integer = 1

                        Try
                            recordset1 = CreateObject("ADODB.Recordset")

                            recordset1.CursorLocation = 3

                            ' Client-side keyset recordset with optimistic locking, matching the
                            ' first import's constants.
                            recordset1.Open("Select " & tdlTitle & " from  " & FileName & " ", tcn, 1, 3)
                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            tcn.Close
                            tcn = Nothing
                            Call EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            newForms.MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", newForms.MessageBoxButtons.OK, newForms.MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try
                        Try
                            ' The active sheet is still the imported sheet from the first step, so
                            ' this QueryTable lands at B1 beside the Parent column in A.
                            With CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("B1")), Excel.QueryTable)
                                cDs = New DataSet
                                .Refresh(BackgroundQuery:=Missing.Value)
                            End With
                        Catch
                            tcn.Close
                            tcn = Nothing
                            ' Rethrows after closing the connection, and the outer catch only ends
                            ' the progress bar. The comparison steps still run against whatever
                            ' columns did arrive.
                            Throw
                        End Try

                        tcn.Close
                        tcn = Nothing

                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False

                            Globals.ThisAddIn.Application.Cells(1, 1).select
                            With Globals.ThisAddIn.Application.ActiveSheet
                                .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            End With
                            ' B1 becomes "CostCategory", the column name the CostCategory
                            ' comparison query reads from this sheet.
                            Globals.ThisAddIn.Application.Cells(1, 2).value = "CostCategory"
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            '-----------------------Top Heading ------------------------------
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.AutoFilter()
                            Catch exp As Exception
                            End Try

                            Try
                                ' An empty row 2 across columns A to E is treated as "no data
                                ' imported". The sheet's contents are then cleared and replaced
                                ' with a message, and the sheet is deleted by its stored name.
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                    Globals.ThisAddIn.Application.Selection.ClearContents()
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                    ' Deletes the sheet named in CostCentreSheetName, which here
                                    ' is the active sheet that just received the message.
                                    Globals.ThisAddIn.Application.Worksheets(CostCentreSheetName).Delete()
                                Else
                                    Try
                                        Dim lV As Integer = 1
                                        ' Finds the first free row from the used-range height. For
                                        ' example, a header and 10 rows give 11, so the value goes
                                        ' to row 12, provided the used range starts at row 1.
                                        lV = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                                        ' Adds a value built from Chr(4) and "Primary" to the
                                        ' Parent column. Because the Parent query treats any value
                                        ' present in this column as found, an input Parent equal
                                        ' to it is not reported as missing.
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(lV + 1, 1).Value = Chr(4) & " " & "Primary"
                                    Catch ex As Exception

                                    End Try
                                End If
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                        Catch ex As Exception
                            Call EndProgressBar()
                        End Try
                    Catch ex As Exception
                        Call EndProgressBar()
                    End Try

                    Try
                        ' Addressing a worksheet as a table in a query needs the "$" suffix, so
                        ' "[Sheet$]" refers to the whole sheet. The first table is the ticked
                        ' input sheet and the second is the imported sheet.
                        gReFirstFld = chkl_ModulesMasters.CheckedItems(c).ToString & "$"
                        gReSecFld = CostCentreSheetName & "$"
                        GFName = "E2TallySoft"
                        ' The audit-log fields are cleared and then refilled with the same two
                        ' table names, so the log records this comparison.
                        EmptyAuditLogVariables()
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        ' Returns each Parent in the input sheet that has no equal Parent in the
                        ' imported sheet, and Group By lists each missing value once. For example,
                        ' input parents A, A, B checked against an imported column holding A give
                        ' one row, B.
                        gREQryStr = "SELECT pf.[Parent] FROM [" & gReFirstFld & "] AS pf" _
                                    & " WHERE pf.[Parent] Not IN (SELECT sf.[Parent] FROM [" & gReSecFld & "] AS sf" _
                                    & " WHERE pf.[Parent] = sf.[Parent] ) Group By pf.[Parent]"
                        ' The workbook's full path goes into the shared field s before the check
                        ' runs.
                        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        '-----Form Validations and figures---
                        Dim FormInstance As New FrmNavigate()
                        With FormInstance
                            ' The outcome is read from cDs afterward. False means the comparison
                            ' could not be run, and zero rows in cDs.Tables(0) means every Parent
                            ' was found.
                            If FrmResultsEarlyBinding() Then
                                If cDs.Tables(0).Rows.Count = 0 Then
                                    GlobalVariable1.EndProgressBar()
                                    ' Even on success a "CostCentre_NA" sheet is created holding
                                    ' "All records are valid". The CostCategory step later looks
                                    ' for this exact text to decide whether both helper sheets can
                                    ' be deleted.
                                    Dim worksheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Before:=Missing.Value, After:=Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Count:=Missing.Value, Type:=Missing.Value)
                                    Dim SheetName As String = "CostCentre_NA"
                                    Try
                                        Dim NASheetName As String = Nothing
                                        ' The final name comes from ListOfSheetNames. If that call
                                        ' or the rename throws, the sheet keeps Excel's default
                                        ' name.
                                        NASheetName = GlobalVariable1.ListOfSheetNames(SheetName)
                                        Globals.ThisAddIn.Application.ActiveSheet.Name = NASheetName
                                    Catch ex As Exception

                                    End Try
                                    Globals.ThisAddIn.Application.Range("A1").Select()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Parent"
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = "All records are valid"
                                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                                    Globals.ThisAddIn.Application.Range("A1").Select()
                                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                    ' Exit Try skips the rest of this block, including
                                    ' FormInstance = Nothing, and moves on to the CostCategory
                                    ' comparison.
                                    Exit Try
                                Else
                                    ' One False is recorded for each failed check, so a sheet that
                                    ' fails both checks adds two entries.
                                    Call ListOfValidOrNot.Add(False)
                                    If cDs.Tables(0).Rows.Count <> 0 Then
                                        .DataGridView1.DataSource = cDs.Tables(0)
                                    End If
                                    Dim worksheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Before:=Missing.Value, After:=Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Count:=Missing.Value, Type:=Missing.Value)
                                    Dim SheetName As String = "CostCentre_NA"
                                    Try
                                        Dim NASheetName As String = Nothing
                                        NASheetName = GlobalVariable1.ListOfSheetNames(SheetName)
                                        Globals.ThisAddIn.Application.ActiveSheet.Name = NASheetName
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        Globals.ThisAddIn.Application.Cells.Select()
                                        ' Unmerging every cell first keeps merged ranges from
                                        ' blocking the paste into A2.
                                        Globals.ThisAddIn.Application.Selection.UnMerge()
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                    Catch ex As Exception

                                    End Try

                                    Dim excel As Object = Globals.ThisAddIn.Application.ActiveSheet
                                    Dim misValue As Object = System.Reflection.Missing.Value
                                    Dim workSheet = excel
                                    Dim rngInsert = workSheet.Range("A1", misValue)

                                    'FieldListHeader
                                    rngInsert.EntireRow.Font.Bold = True
                                    Dim T_CAATDataGridview = .DataGridView1
                                    ' Copying without header text lets the grid values start at
                                    ' row 2. The "Parent" header is written into A1 separately
                                    ' after the paste.
                                    T_CAATDataGridview.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                    T_CAATDataGridview.SelectAll()

                                    ' The grid's clipboard content is taken as tab-separated
                                    ' Unicode text and put on the system clipboard, so the
                                    ' worksheet Paste splits it back into cells.
                                    Dim copiedText As String = TryCast(T_CAATDataGridview.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                                    Clipboard.SetText(copiedText, TextDataFormat.UnicodeText)

                                    ' The target starts at A2 and spans the grid's columns and
                                    ' rows. For example, 1 column and 3 rows give a range ending
                                    ' at row 4, leaving row 1 for the header.
                                    Dim range = workSheet.Range("A2:" & ConvertToLetter(T_CAATDataGridview.ColumnCount) & (T_CAATDataGridview.RowCount + 1), misValue)
                                    range.Select()
                                    ' The method waits five seconds between selecting the range
                                    ' and pasting.
                                    System.Threading.Thread.Sleep(5000)
                                    workSheet.Paste()
                                    ' The clipboard is cleared after the paste so the copied
                                    ' results do not stay on it.
                                    Clipboard.Clear()
                                    workSheet = Nothing
                                    releaseObject1(excel)
                                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                    GlobalVariable1.EndProgressBar()
                                End If
                            Else
                                Call ListOfValidOrNot.Add(False)
                                newForms.MessageBox.Show(Me, "Parent of the cost centre could not be validated. Please check if the data is in the correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", newForms.MessageBoxButtons.OK, newForms.MessageBoxIcon.Information)
                                GlobalVariable1.EndProgressBar()
                                Exit Try
                            End If
                        End With
                        FormInstance = Nothing
                    Catch ex As Exception
                        Call EndProgressBar()
                    End Try
                    '--------------------------------Cost Catogory-------------------------------------------

                    Try
                        gReFirstFld = chkl_ModulesMasters.CheckedItems(c).ToString & "$"
                        gReSecFld = CostCentreSheetName & "$"
                        GFName = "E2TallySoft"
                        EmptyAuditLogVariables()
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        ' Same anti-join as the Parent check but on CostCategory, comparing the
                        ' input sheet with the imported sheet's column B.
                        gREQryStr = "SELECT pf.[CostCategory] FROM [" & gReFirstFld & "] AS pf" _
                                    & " WHERE pf.[CostCategory] Not IN (SELECT sf.[CostCategory] FROM [" & gReSecFld & "] AS sf" _
                                    & " WHERE pf.[CostCategory] = sf.[CostCategory] ) Group By pf.[CostCategory]"
                        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        '-----Form Validations and figures---
                        Dim FormInstance As New FrmNavigate()
                        With FormInstance
                            ' As before, a False return is a failed check and zero rows mean every
                            ' CostCategory was found.
                            If FrmResultsEarlyBinding() Then
                                If cDs.Tables(0).Rows.Count = 0 Then
                                    GlobalVariable1.EndProgressBar()
                                    Try
                                        ' Two used rows, a header plus "All records are valid",
                                        ' mean the Parent check passed too. With both checks
                                        ' passed, the NA sheet (active) and the imported sheet are
                                        ' both deleted.
                                        If Globals.ThisAddIn.Application.ActiveSheet.USedRange.Rows.Count = 2 Then
                                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = "All records are valid" Then
                                                Globals.ThisAddIn.Application.ActiveSheet.Delete()
                                                Globals.ThisAddIn.Application.Worksheets(CostCentreSheetName).Delete()
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ' Continue For goes straight to the next ticked sheet,
                                    ' skipping the cleanup lines at the end of this block.
                                    Continue For
                                Else
                                    Call ListOfValidOrNot.Add(False)
                                    ' dstable stays an empty table unless cDs holds rows, in which
                                    ' case the write loop below has nothing to do.
                                    Dim dstable As New System.Data.DataTable
                                    If cDs.Tables(0).Rows.Count <> 0 Then
                                        .DataGridView1.DataSource = cDs.Tables(0)
                                        dstable = cDs.Tables(0)
                                    End If
                                    ' If the active sheet is still the imported sheet, the Parent
                                    ' step created no NA sheet, for example because its check
                                    ' returned False or it failed. A new NA sheet is then added so
                                    ' results never overwrite the imported data.
                                    If Globals.ThisAddIn.Application.ActiveSheet.Name = CostCentreSheetName Then
                                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Before:=Missing.Value, After:=Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Count:=Missing.Value, Type:=Missing.Value)
                                        Try
                                            Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSheetNames("CostCentre_NA")
                                        Catch ex As Exception

                                        End Try
                                    End If

                                    Try
                                        Globals.ThisAddIn.Application.Cells.Select()
                                        Globals.ThisAddIn.Application.Selection.UnMerge()
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Select()
                                    Catch ex As Exception

                                    End Try
                                    Dim r As DataRow
                                    ' Row 1 is the header, so the first result goes to row 2. For
                                    ' example, results X and Y land in B2 and B3.
                                    Dim RowIndx = 0
                                    RowIndx = 1

                                    For Each r In dstable.Rows
                                        RowIndx = RowIndx + 1
                                        For Each col As DataColumn In dstable.Columns
                                            ' Every column is written to the same cell in column
                                            ' B, so only the last column's value remains. The
                                            ' query returns a single column, so each row holds one
                                            ' value.
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(RowIndx, 2) = r(col.ColumnName)
                                        Next
                                    Next
                                    ' The category results sit in column B, beside any Parent
                                    ' results already in column A of the NA sheet.
                                    Globals.ThisAddIn.Application.Cells(1, 2).value = "CostCategory"
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                    GlobalVariable1.EndProgressBar()
                                End If
                            Else
                                Call ListOfValidOrNot.Add(False)
                                newForms.MessageBox.Show(Me, "Cost Category could not be validated. Please check if the data is in the correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", newForms.MessageBoxButtons.OK, newForms.MessageBoxIcon.Information)
                                GlobalVariable1.EndProgressBar()
                                ' A failed CostCategory comparison records False, shows the
                                ' message and moves on to the next ticked sheet.
                                Continue For
                            End If
                        End With
                        FormInstance = Nothing

                        GlobalVariable1.EndProgressBar()
                    Catch ex As Exception
                        Call EndProgressBar()
                    End Try

                End If

            Next

        Catch ex As Exception
            ' Any error that escapes the inner handlers ends the progress bar and stops the loop,
            ' leaving the remaining ticked sheets unprocessed.
            Call EndProgressBar()
            Exit Sub
        End Try
    End Sub

End Class
