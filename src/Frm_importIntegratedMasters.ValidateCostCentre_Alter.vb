' Checks cost category and cost centre master sheets in the active workbook against master lists
' pulled over ODBC, and writes every name not found into result sheets. For each ticked list
' entry, the code activates the worksheet of that name and branches on the header in A1. Category
' sheets are checked on one column. Centre sheets are checked on name, parent and category. Each
' check first pulls the master list through an ADODB recordset into a new sheet with a QueryTable.
' It then sets the shared values gReFirstFld, gReSecFld, gREQryStr, GFName and s before calling
' FrmResultsEarlyBinding, and reads the rows that call leaves in cDs.Tables(0). For one centre
' sheet, results from all three checks gather on the same active result sheet, and the helper
' sheets are deleted when the checks find nothing invalid.
Imports System.Data.Odbc
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Threading
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF
Imports Newtonsoft

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and works from the entries ticked in chkl_ModulesMasters, each of which
    ''' must be the exact name of a worksheet in the active workbook. A failed connection or
    ''' recordset open shows a message and leaves the method, so later ticked sheets are not
    ''' processed either.
    ''' </summary>
    Protected Sub ValidateCostCentre_Alter()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts stay off for the whole run, so the Delete calls on pulled and result sheets go
        ' through without Excel's confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' CheckedItems is zero-based. With nothing ticked, chkCount is -1 and the loop body
            ' never runs.
            Dim chkCount As Integer = chkl_ModulesMasters.CheckedItems.Count - 1
            For x As Integer = 0 To chkCount
                ' Activating the sheet makes it ActiveSheet, which every later unqualified Cells,
                ' Range and ActiveSheet call in this pass depends on. A name with no matching
                ' sheet throws here and ends the loop through the outer Catch.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_ModulesMasters.CheckedItems(x).ToString()).Activate()
                Dim fldName As String = Nothing
                ' The A1 header alone picks the branch. Any other text, or an empty cell, reaches
                ' the final Else and the sheet is skipped.
                fldName = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value
                EndPrb()
                If fldName = "Cost Category Name" Then
                    processThread.Show("Validating Cost Categories...Please wait")

                    Try
                        ' Errors from the mandatory-field check are swallowed, so the pull and
                        ' comparison still run after it fails.
                        ValidateInputDataMandatoryField()
                    Catch ex As Exception

                    End Try

                    Dim shtCCName As String = Nothing
                    Try
                        Dim strname As String = Nothing
                        Dim strFld As String = Nothing
                        strname = "$Name"
                        strFld = "CostCategory"
                        ' The progress bar started here is stopped through EndProgressBar on each
                        ' exit path below, including every Catch.
                        STartProgressBar()

                        Dim cn As Object = Nothing
                        Dim rs As Object = Nothing

                        Try
                            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the
                            ' DSN that matches the running process's bitness is opened.
                            If IntPtr.Size = 4 Then
                                '32bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then
                                '64bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            EndProgressBar()
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exit Sub abandons all remaining ticked sheets, not just this one.
                            Exit Sub
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                        Dim i As Integer = 1
                        Try
                            rs = CreateObject("ADODB.Recordset")
                            rs.CursorLocation = 3 'adUseClient
                            ' The statement is built by concatenation, giving "Select $Name from
                            ' CostCategory " for this pull.
                            rs.Open("Select " & strname & " from  " & strFld & " ", cn, 1, 3) 'adOpenStatic, adLockOptimistic

                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            ' The connection is closed only if it was created, before the message
                            ' is shown and the method is left.
                            If cn IsNot Nothing Then cn.Close()
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                        GFName = "CostCategory"
                        ' Adding with the active sheet as the After argument inserts the new sheet
                        ' right after the input sheet and makes it active, so the QueryTable below
                        ' lands on it.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(,
                                        Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                        Try
                            ' Renaming throws when a sheet of that name already exists, for
                            ' example from an earlier run. The Catch then appends the current
                            ' millisecond, 0 to 999, such as _347. shtCCName keeps whichever name
                            ' was set, for the query and the cleanup below.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "CostCategories_Tally"
                            shtCCName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "CostCategories_Tally" & "_" & Now.Millisecond
                            shtCCName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End Try

                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try
                        ' Worksheets(ActiveSheet.index) is the active sheet itself. The QueryTable
                        ' is bound to the open recordset and writes its output from A1 down, field
                        ' names first.
                        Dim gt3 As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        ' cDs is reset to an empty DataSet here. The result steps later read
                        ' cDs.Tables(0) only after FrmResultsEarlyBinding returns True, so they
                        ' rely on that call to fill it.
                        cDs = New DataSet
                        Try
                            gt3.Refresh()
                        Finally
                            ' The connection is closed once Refresh has finished copying the rows
                            ' into the sheet, or has failed.
                            cn.Close()
                        End Try
                        cn = Nothing
                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False


                            Globals.ThisAddIn.Application.Cells(1, 1).select
                            Dim strr3 As Object
                            ' Starting from A1, End(xlToRight) reaches the last filled cell of the
                            ' header row, so the $ replacement below touches only the header names
                            ' and leaves the data rows alone.
                            strr3 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            strr3.Select()
                            Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                        ReplaceFormat:=False)


                            ' The header is overwritten with the exact column name the validation
                            ' query reads as sf.[CostCategory]. Changing this text breaks that
                            ' query.
                            Globals.ThisAddIn.Application.Cells(1, 1).value = "CostCategory"

                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                            ' Selecting row 2 before turning FreezePanes on freezes row 1, so the
                            ' header stays visible while scrolling.
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                ' A failure to add the filter is ignored and does not stop the
                                ' check.
                                Globals.ThisAddIn.Application.Selection.AutoFilter()
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                        Catch ex As Exception
                            ' An error during formatting only stops the progress bar and turns
                            ' alerts back on. The comparison below still runs with whatever the
                            ' sheet holds.
                            EndProgressBar()
                            Globals.ThisAddIn.Application.DisplayAlerts = True

                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                    End Try

                    Try
                        ' The $ suffix makes a sheet name usable as a table name in the SQL below,
                        ' the form Excel worksheets take when queried as a data source. The ticked
                        ' input sheet becomes pf and the pulled sheet becomes sf.
                        gReFirstFld = chkl_ModulesMasters.CheckedItems(x).ToString() & "$"
                        gReSecFld = shtCCName & "$"
                        GFName = "E2TallySoft"
                        ' The audit copies ALgReFirstFld and ALgReSecFld are assigned only after
                        ' EmptyAuditLogVariables has run.
                        EmptyAuditLogVariables()
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld

                        ' Returns each category name on the input sheet that has no equal value in
                        ' the pulled list, once per name because of Group By. For example, input
                        ' names A, B, B, C against pulled A and C give a single row, B.
                        gREQryStr = "SELECT pf.[Cost Category Name] FROM [" & gReFirstFld & "] AS pf WHERE pf.[Cost Category Name] Not IN (SELECT sf.[CostCategory] FROM [" & gReSecFld & "] AS sf WHERE pf.[Cost Category Name] = sf.[CostCategory] ) Group By pf.[Cost Category Name]"
                        ' s is another shared value that, like the query text and table names, is
                        ' assigned before FrmResultsEarlyBinding runs.
                        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Dim ResForm As New FrmNavigate
                        With ResForm
                            ' A False result skips all result handling and shows a message that
                            ' ends with WINCER_Err_Msg.
                            If FrmResultsEarlyBinding() Then
                                If Not cDs.Tables(0).Rows.Count = 0 Then
                                    ' A False entry goes into ListOfValidOrNot for this sheet both
                                    ' when invalid names are found and when the query fails.
                                    ListOfValidOrNot.Add(False)
                                    If Not cDs.Tables(0).Rows.Count = 0 Then
                                        .DataGridView1.DataSource = cDs.Tables(0)
                                    End If
                                    ' The result sheet is inserted after the pulled sheet and
                                    ' becomes active. Its name comes from ListOfSheetNames, and a
                                    ' failed rename leaves Excel's default name in place.
                                    Dim naSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                                    Dim naSheetName As String = "CostCategory_NA"
                                    Dim xlWorkSheet As Object
                                    Dim misValue As Object
                                    Try
                                        Dim sheetName As String = Nothing
                                        sheetName = ListOfSheetNames(naSheetName)
                                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Every cell on the new sheet is unmerged before the
                                        ' paste. Errors here are ignored.
                                        Globals.ThisAddIn.Application.Cells.Select()
                                        Globals.ThisAddIn.Application.Selection.UnMerge()
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                    Catch ex As Exception

                                    End Try
                                    xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
                                    misValue = System.Reflection.Missing.Value
                                    With xlWorkSheet
                                        .Range("A1", misValue).EntireRow.Font.Bold = True
                                        ' Copying without header text puts only data rows on the
                                        ' clipboard. They are pasted from row 2, under the header
                                        ' written into A1 afterwards.
                                        ResForm.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                        ResForm.DataGridView1.SelectAll()
                                        Dim clipText As String = TryCast(ResForm.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                                        Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
                                        ' The target runs from A2 to the column letter
                                        ' ConvertToLetter returns for the grid's column count,
                                        ' down to row RowCount + 1 because row 1 is the header.
                                        ' Three result rows end on row 4.
                                        .Range("A2:" & ConvertToLetter(ResForm.DataGridView1.ColumnCount) & (ResForm.DataGridView1.RowCount + 1), misValue).Select()
                                        ' The calling thread is blocked for five seconds between
                                        ' filling the clipboard and pasting.
                                        Thread.Sleep(5000)
                                        .Paste()
                                        Clipboard.Clear()
                                    End With
                                    releaseObject1(xlWorkSheet)
                                    ' The header is written after the paste so the pasted block,
                                    ' which starts at A2, cannot overwrite it.
                                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Cost Category Name"
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.Cells(1, 1).Select()

                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                    EndProgressBar()
                                Else
                                    EndProgressBar()
                                    ' With no invalid names, the pulled sheet is deleted by the
                                    ' name kept in shtCCName and no result sheet is created.
                                    Globals.ThisAddIn.Application.Worksheets(shtCCName).Delete()
                                    Continue For
                                End If
                            Else
                                ListOfValidOrNot.Add(False)
                                ' The format message is shown once per failing sheet, and the loop
                                ' then moves on.
                                MessageBox.Show(Me, "Cost category could not be validated. Please check if the data is in the correct format." & vbCrLf & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                EndProgressBar()
                                Continue For
                            End If
                        End With
                        ' Every normal path of the category branch ends here. This skips the
                        ' shared category check after End If, which expects the three-column
                        ' layout built by the centre branch.
                        Continue For
                    Catch ex As Exception
                        ' If the result step throws, this Catch falls through past End If into the
                        ' shared category check.
                        EndProgressBar()
                    End Try
                ElseIf fldName = "Cost Centre Name" Then
                    ' Cleared so that the name used by the later queries and deletes is the sheet
                    ' created in this pass.
                    CCShtName = Nothing
                    processThread.Show("Validating Cost Centres...Please wait")
                    Try
                        ValidateInputDataMandatoryField()
                    Catch ex As Exception

                    End Try

                    Try
                        Dim strname As String = Nothing
                        Dim strFld As String = Nothing
                        strname = "$Name"
                        ' Cost centre names are pulled into column A first. Categories are pulled
                        ' into column B of the same sheet further down.
                        strFld = "CostCentreBreakup"
                        STartProgressBar()

                        Dim cn As Object = Nothing
                        Dim rs As Object = Nothing

                        Try
                            If IntPtr.Size = 4 Then
                                '32bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then
                                '64bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            EndProgressBar()
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                        Dim i As Integer = 1
                        Try
                            rs = CreateObject("ADODB.Recordset")
                            rs.CursorLocation = 3 'adUseClient
                            rs.Open("Select " & strname & " from  " & strFld & " ", cn, 1, 3) 'adOpenStatic, adLockOptimistic

                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            If cn IsNot Nothing Then cn.Close()
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                        GFName = "Cost Centre Breakup"
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(,
                                        Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "CostCentre_Tally"
                            ' CCShtName is not declared in this method, unlike shtCCName, so the
                            ' name outlives this block for the three queries and the final
                            ' cleanup.
                            CCShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "CostCentre_Tally" & "_" & Now.Millisecond
                            CCShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End Try

                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try
                        Dim gt3 As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        cDs = New DataSet
                        ' The refresh copies the recordset rows into the sheet before the
                        ' connection is closed.
                        gt3.Refresh()
                        cn.Close()
                        cn = Nothing
                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False


                            Globals.ThisAddIn.Application.Cells(1, 1).select
                            Dim strr3 As Object
                            strr3 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            strr3.Select()
                            Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                        ReplaceFormat:=False)

                            ' This header must match sf.[CostCentres] in both the name query and
                            ' the parent query below.
                            Globals.ThisAddIn.Application.Cells(1, 1).value = "CostCentres"
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.AutoFilter()
                            Catch ex As Exception

                            End Try
                            Try
                                Dim rowHeader As Integer = 1
                                ' UsedRange starts at A1 here, so its row count is the last filled
                                ' row. With a header and 9 names it is 10, and the extra entry
                                ' goes in A11. That entry becomes part of the pulled centre list,
                                ' so any input Parent equal to it passes the parent check.
                                rowHeader = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowHeader + 1, 1).Value = ChrW(4) & " Primary"
                            Catch ex As Exception

                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                        Catch ex As Exception
                            EndProgressBar()
                            Globals.ThisAddIn.Application.DisplayAlerts = True

                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                    End Try

                    ' This second pull has no Sheets.Add, so it writes into the sheet still
                    ' active, normally the centre sheet created above, starting at B1 instead of
                    ' A1.
                    Try
                        Dim strname As String = Nothing
                        Dim strFld As String = Nothing
                        strname = "$Name"
                        strFld = "CostCategory"
                        STartProgressBar()

                        Dim cn As Object = Nothing
                        Dim rs As Object = Nothing

                        Try
                            If IntPtr.Size = 4 Then
                                '32bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then
                                '64bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            EndProgressBar()
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' As in the first pull, a failure here leaves the whole method.
                            Exit Sub
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                        Dim i As Integer = 1
                        Try
                            rs = CreateObject("ADODB.Recordset")
                            rs.CursorLocation = 3 'adUseClient
                            rs.Open("Select " & strname & " from  " & strFld & " ", cn, 1, 3) 'adOpenStatic, adLockOptimistic

                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            If cn IsNot Nothing Then cn.Close()
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
                        Dim gt3 As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("B1"))
                        cDs = New DataSet
                        gt3.Refresh()
                        cn.Close()
                        cn = Nothing
                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False

                            Globals.ThisAddIn.Application.Cells(1, 1).select
                            Dim strr3 As Object
                            ' The header strip from A1 rightwards now covers both pulled columns,
                            ' A and B.
                            strr3 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                            strr3.Select()
                            Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                    ReplaceFormat:=False)

                            ' B1 must read CostCategory to match sf.[CostCategory] in the category
                            ' check at the end of the loop body.
                            Globals.ThisAddIn.Application.Cells(1, 2).value = "CostCategory"
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.AutoFilter()
                            Catch ex As Exception

                            End Try
                            Try
                                ' Row 2 being blank in columns A to E is taken to mean nothing was
                                ' pulled. The sheet is then cleared, given a message in A1, and
                                ' the sheet named CCShtName is deleted.
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                    Globals.ThisAddIn.Application.Selection.ClearContents()
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.Worksheets(CCShtName).Delete
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                Else
                                    Try
                                        Dim rowHeader As Integer = 1
                                        rowHeader = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                                        ' Otherwise the same extra entry is written below the
                                        ' current last row, as after the first pull.
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowHeader + 1, 1).Value = ChrW(4) & " Primary"
                                    Catch ex As Exception

                                    End Try
                                End If
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                        Catch ex As Exception
                            EndProgressBar()
                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                    End Try

                    ' The name query and the parent query both use the ticked input sheet as pf
                    ' and the pulled centre sheet as sf.
                    gReFirstFld = chkl_ModulesMasters.CheckedItems(x).ToString() & "$"
                    gReSecFld = CCShtName & "$"
                    Try
                        'Cost Centre Name validation
                        GFName = "E2TallySoft"
                        EmptyAuditLogVariables()
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld

                        ' Lists each distinct input centre name that is missing from the
                        ' CostCentres column of the pulled sheet. For example, input X, Y against
                        ' pulled X gives Y.
                        gREQryStr = "SELECT pf.[Cost Centre Name] FROM [" & gReFirstFld & "] AS pf WHERE pf.[Cost Centre Name] Not IN (SELECT sf.[CostCentres] FROM [" & gReSecFld & "] AS sf WHERE pf.[Cost Centre Name] = sf.[CostCentres] ) Group By pf.[Cost Centre Name]"
                        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Dim ResForm As New FrmNavigate
                        With ResForm
                            If FrmResultsEarlyBinding() Then
                                If Not cDs.Tables(0).Rows.Count = 0 Then

                                    ListOfValidOrNot.Add(False)
                                    If Not cDs.Tables(0).Rows.Count = 0 Then
                                        .DataGridView1.DataSource = cDs.Tables(0)
                                    End If
                                    ' This result sheet is added after the active sheet and stays
                                    ' active for the parent and category steps, which write into
                                    ' its columns B and C.
                                    Dim naSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                                    Dim naSheetName As String = "CostCentre_NA"
                                    Dim xlWorkSheet As Object
                                    Dim misValue As Object
                                    Try
                                        Dim sheetName As String = Nothing
                                        sheetName = ListOfSheetNames(naSheetName)
                                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        Globals.ThisAddIn.Application.Cells.Select()
                                        Globals.ThisAddIn.Application.Selection.UnMerge()
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                    Catch ex As Exception

                                    End Try
                                    xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
                                    misValue = System.Reflection.Missing.Value
                                    With xlWorkSheet
                                        .Range("A1", misValue).EntireRow.Font.Bold = True
                                        ResForm.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                        ResForm.DataGridView1.SelectAll()
                                        Dim clipText As String = TryCast(ResForm.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                                        Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
                                        .Range("A2:" & ConvertToLetter(ResForm.DataGridView1.ColumnCount) & (ResForm.DataGridView1.RowCount + 1), misValue).Select()
                                        Thread.Sleep(5000)
                                        .Paste()
                                        Clipboard.Clear()
                                    End With
                                    releaseObject1(xlWorkSheet)
                                    ' Column A of the result sheet holds invalid centre names
                                    ' under this header. Parents and categories follow in B and C.
                                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Cost Centre Name"
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.Cells(1, 1).Select()

                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                    EndProgressBar()
                                Else
                                    EndProgressBar()
                                    ' A result sheet is still created when every name is valid, so
                                    ' the later steps have a sheet to write into. The marker
                                    ' written in A2 is what the final cleanup test reads.
                                    Dim naSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                                    Dim naSheetName As String = "CostCentre_NA"
                                    Try
                                        Dim sheetName As String = Nothing
                                        sheetName = ListOfSheetNames(naSheetName)
                                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
                                    Catch ex As Exception

                                    End Try
                                    Globals.ThisAddIn.Application.Range("A1").Select()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Cost Centre Name"
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = "All records are valid"
                                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                                    Globals.ThisAddIn.Application.Range("A1").Select()
                                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                    ' Exit Try leaves only this Try, so the parent check below
                                    ' still runs.
                                    Exit Try
                                End If
                            Else
                                ListOfValidOrNot.Add(False)
                                ' After this message the parent check still runs, on whatever
                                ' sheet is active.
                                MessageBox.Show(Me, "Cost centre could not be validated. Please check if the data is in the correct format." & vbCrLf & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                EndProgressBar()
                                Exit Try
                            End If
                        End With
                    Catch ex As Exception
                        EndProgressBar()
                    End Try

                    'cost centre with parent
                    Try
                        GFName = "E2TallySoft"
                        EmptyAuditLogVariables()
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld

                        ' Lists distinct Parent values on the input sheet that are not among the
                        ' pulled centre names. The extra entry appended to the pulled sheet counts
                        ' as a pulled name.
                        gREQryStr = "SELECT pf.[Parent] FROM [" & gReFirstFld & "] AS pf WHERE pf.[Parent] Not IN (SELECT sf.[CostCentres] FROM [" & gReSecFld & "] AS sf WHERE pf.[Parent] = sf.[CostCentres] ) Group By pf.[Parent]"
                        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Dim ResForm As New FrmNavigate
                        With ResForm
                            If FrmResultsEarlyBinding() Then
                                If Not cDs.Tables(0).Rows.Count = 0 Then
                                    ListOfValidOrNot.Add(False)
                                    Dim gresrec As DataTable = New DataTable
                                    If Not cDs.Tables(0).Rows.Count = 0 Then
                                        .DataGridView1.DataSource = cDs.Tables(0)
                                        gresrec = cDs.Tables(0)
                                    End If
                                    Try
                                        Globals.ThisAddIn.Application.Cells.Select()
                                        Globals.ThisAddIn.Application.Selection.UnMerge()
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                    Catch ex As Exception

                                    End Try
                                    Dim rowcount As Integer
                                    rowcount = 0
                                    'from second row because top 1st row is heading.
                                    rowcount = 1
                                    ' rowcount starts at 1 and is raised before each write, so
                                    ' results fill from row 2 downwards: two rows go to B2 and B3.
                                    ' The query selects a single column, so the inner loop writes
                                    ' one value per row, into column B of the active result sheet.
                                    For Each Dr As DataRow In gresrec.Rows
                                        'first row will be hearder so that passing value to next row.
                                        rowcount = rowcount + 1

                                        For Each column As DataColumn In gresrec.Columns
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowcount, 2) = Dr(column.ColumnName)
                                        Next
                                    Next
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("1:1").Font.Bold = True
                                    ' Only the column B header is set here. A1 keeps the centre
                                    ' name header written earlier.
                                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "Parent"

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.Cells(1, 1).Select()

                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                Else
                                    ' With no invalid parents, B2 gets the marker text that the
                                    ' final cleanup test compares.
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.Range("A1").Select()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "Parent"
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = "All records are valid"
                                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                                    Globals.ThisAddIn.Application.Range("A1").Select()
                                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                    Exit Try
                                End If
                            Else
                                ListOfValidOrNot.Add(False)
                                MessageBox.Show(Me, "Cost Centre with parent could not be validated. Please check if the data is in correct format." & vbCrLf & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                EndProgressBar()
                                Exit Try
                            End If
                        End With
                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                Else
                    Continue For
                End If
                'calling Cost Category name validation
                Try
                    GFName = "E2TallySoft"
                    EmptyAuditLogVariables()
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    ' Lists distinct CostCategory values on the input sheet that are missing from
                    ' column B of the pulled sheet, whose header was set to CostCategory.
                    gREQryStr = "SELECT pf.[CostCategory] FROM [" & gReFirstFld & "] AS pf WHERE pf.[CostCategory] Not IN (SELECT sf.[CostCategory] FROM [" & gReSecFld & "] AS sf WHERE pf.[CostCategory] = sf.[CostCategory] ) Group By pf.[CostCategory]"
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Dim ResForm As New FrmNavigate
                    With ResForm
                        If FrmResultsEarlyBinding() Then
                            If Not cDs.Tables(0).Rows.Count = 0 Then
                                ListOfValidOrNot.Add(False)
                                Dim gresrec As DataTable = New DataTable
                                If Not cDs.Tables(0).Rows.Count = 0 Then
                                    .DataGridView1.DataSource = cDs.Tables(0)
                                    gresrec = cDs.Tables(0)
                                End If
                                Try
                                    Globals.ThisAddIn.Application.Cells.Select()
                                    Globals.ThisAddIn.Application.Selection.UnMerge()
                                    ' Only the selection moves here. Nothing is written to B2 by
                                    ' this step.
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Select()
                                Catch ex As Exception

                                End Try
                                Dim rowcount As Integer
                                rowcount = 0
                                'from second row because top 1st row is heading.
                                rowcount = 1
                                For Each Dr As DataRow In gresrec.Rows
                                    'first row will be hearder so that passing value to next row.
                                    rowcount = rowcount + 1

                                    For Each column As DataColumn In gresrec.Columns
                                        ' Results go to column C from row 2, beside the invalid
                                        ' names in A and the invalid parents in B.
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowcount, 3) = Dr(column.ColumnName)
                                    Next
                                Next
                                Globals.ThisAddIn.Application.Cells(1, 3).value = "CostCategory"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                Globals.ThisAddIn.Application.Cells(1, 1).Select()

                                Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                ' The result sheet is kept when invalid categories are found,
                                ' together with the pulled sheet it was compared against.
                                EndProgressBar()
                            Else
                                EndProgressBar()
                                ' If the result sheet holds only its header row and one marker
                                ' row, both earlier checks passed, and this check found nothing,
                                ' then the result sheet and the pulled sheet are both removed.
                                ' When all names, parents and categories are valid, no helper
                                ' sheets are left.
                                If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count = 2 Then
                                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = "All records are valid" And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = "All records are valid" Then
                                        ' The active sheet here is the result sheet, so it is
                                        ' deleted first, and the pulled sheet is then deleted by
                                        ' the name kept in CCShtName.
                                        Globals.ThisAddIn.Application.ActiveSheet.Delete()
                                        Globals.ThisAddIn.Application.Worksheets(CCShtName).Delete()
                                    End If
                                End If
                                Continue For
                            End If
                        Else
                            ListOfValidOrNot.Add(False)
                            ' A failed category query still leaves the result sheet and the pulled
                            ' sheet in the workbook.
                            MessageBox.Show(Me, "Cost Category could not be validated. Please check if the data is in the correct format." & vbCrLf & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            EndProgressBar()
                            Continue For
                        End If
                    End With
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                End Try

            Next
        Catch ex As Exception
            ' Any error not caught inside a branch ends the whole loop, so the remaining ticked
            ' sheets are not processed.
            EndProgressBar()
        End Try

    End Sub

End Class
