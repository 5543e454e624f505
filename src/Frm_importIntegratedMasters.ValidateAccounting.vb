' Checks the master sheets ticked in chkl_Masters against the open company, which is read over an
' ODBC data source. ValidateAccounting handles the group, ledger and voucher type sheets. For each
' one it loads a company collection into a new sheet through an ADODB recordset and an Excel
' QueryTable, sets the shared gReFirstFld, gReSecFld and gREQryStr fields, and calls
' FrmResultsEarlyBinding, whose rows it then reads from cDs. ValidateInventoryMasters reads
' company names into a HashSet with TallyNamesOf and compares the cells itself. Both paths copy
' unmatched values to a red-tabbed "_NA" sheet and add False to ListOfValidOrNot. Sheets with no
' unmatched values add nothing to that list.
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the branch for each ticked sheet from its A1 heading and jumps there with GoTo. Each
    ''' branch ends with Continue For so control never falls into the next label. A Return on a
    ''' connection or recordset failure ends the whole run, so the remaining ticked sheets are not
    ''' validated.
    ''' </summary>
    Protected Sub ValidateAccounting()
        ' Alerts stay off so that the sheet deletes and saves below run without confirmation
        ' prompts; the error paths turn both settings back on before showing their message.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The loop index l is read again inside each branch to rebuild the master sheet name
            ' for the results query.
            For l = 0 To chkl_Masters.CheckedItems.Count - 1
                Dim colName As String

                ' Only ticked items that also appear in sheetNamescontainingAccMasters are
                ' handled; any other ticked sheet is passed over without being activated.
                If sheetNamescontainingAccMasters.Contains(chkl_Masters.CheckedItems(l).ToString) Then
                    ' Activation matters because every later step works through ActiveSheet and
                    ' Selection rather than through a held worksheet reference.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_Masters.CheckedItems(l).ToString).Activate
                    Try
                        ' Any error from the mandatory-field check is swallowed, so the comparison
                        ' with the company still runs.
                        ValidateInputDataMandatoryField()
                    Catch ex As Exception

                    End Try

                    colName = Nothing
                    ' The A1 heading decides the branch. For example, "Ledger Name" jumps to
                    ' LName, and any heading other than the three listed skips the sheet.
                    colName = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value
                    If colName = "Group Name" Then
                        GoTo GName
                    ElseIf colName = "Ledger Name" Then
                        GoTo LName
                    ElseIf colName = "Voucher Type Name" Then
                        GoTo VName
                    Else
                        Continue For

                    End If
' Group branch. It fetches every group name from the company under the alias Parent, so the Parent
' values on the master sheet can be checked against the existing groups.
GName:
                    Dim sheetName As String = Nothing
                    Try
                        Dim CL As String = Nothing
                        Dim CT As String = Nothing
                        ' Together CL and CT build the statement "Select $Name as [Parent] from
                        ' Groups " that the recordset opens below.
                        CL = "$Name as [Parent]"
                        CT = "Groups"
                        EndPrb()
                        processThread.[Show]("Validating Groups...Please wait")

                        Dim cn As Object = Nothing
                        Dim rs As Object = Nothing

                        Try
                            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the
                            ' DSN matching the process bitness is opened.
                            If IntPtr.Size = 4 Then '32-bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then '64-bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            ' If the connection cannot be opened, the progress display is ended
                            ' and Excel's updating and alerts are restored before the method
                            ' returns.
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                        Dim j As Integer = 1


                        Try
                            rs = CreateObject("ADODB.Recordset")
                            ' CursorLocation 3 is a client-side cursor. Open's 1 and 3 are a
                            ' keyset cursor and optimistic locking, which gives the QueryTable a
                            ' full recordset to read.
                            rs.CursorLocation = 3
                            rs.Open("Select " & CL & " from  " & CT & " ", cn, 1, 3)

                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try

                        Catch ex As Exception
                            EndProgressBar()
                            ' The connection opened above is closed before returning, because this
                            ' failure happens after it succeeded.
                            cn.Close()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                        ' The shared gfname holds "Ledger Groups" only until the results step
                        ' below sets it to "E2TallySoft".
                        gfname = "Ledger Groups"
                        ' Passing the active master sheet as After places the new sheet right
                        ' behind it, and the new sheet becomes the active one.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Type.Missing, Type.Missing)
                        Try
                            ' If a sheet with this name already exists, the rename throws. The
                            ' fallback then adds the current millisecond, for example
                            ' "Groups_Tally_347". sheetName keeps whichever name took effect, for
                            ' the query and for later deletion.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups_Tally"
                            sheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups_Tally_" & Now.Millisecond
                            sheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try
                        Dim qt As Excel.QueryTable
                        ' ActiveSheet.index resolves to the newly added sheet, so the recordset is
                        ' written to that sheet starting at A1.
                        qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        ' cDs is replaced with an empty DataSet here, before
                        ' FrmResultsEarlyBinding runs, and the result table is read from it
                        ' afterwards.
                        cDs = New DataSet
                        ' Refresh copies the recordset rows into the cells. After that the
                        ' connection is no longer needed and is closed.
                        qt.Refresh()
                        cn.Close()
                        cn = Nothing
                        Try

                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Cells(1, 1).select

                            ' Selects the header row from A1 rightward to the last filled cell, so
                            ' the "$" replace only touches the headers.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                            Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                          , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                       SearchFormat:=False, ReplaceFormat:=False)

                            ' A1 is set to "Parent" explicitly, because the results query reads
                            ' sf.[Parent] from this sheet.
                            Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            ' Selecting row 2 before FreezePanes freezes the single header row
                            ' above it.
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                ' AutoFilter failures are ignored; the filter only affects how the
                                ' sheet looks.
                                Globals.ThisAddIn.Application.Selection.AutoFilter()
                            Catch ex As Exception

                            End Try
                            Try
                                ' When row 2 is empty in columns A to E, the company returned no
                                ' rows. The sheet is then cleared, marked "No Records Found in
                                ' Tally" and left in the workbook, and the master sheet is skipped
                                ' without a results query.
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                    ' A1:XFD1048576 covers every cell of a worksheet in the
                                    ' current Excel grid.
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                    Globals.ThisAddIn.Application.Selection.ClearContents()
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                    Continue For
                                End If
                                Try
                                    Dim lr22 As Integer = 1
                                    ' The marker row is written just below the data. For example,
                                    ' a UsedRange of 40 rows starting at A1 puts ChrW(4) & "
                                    ' Primary" in A41, so that value counts as a known parent.
                                    lr22 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(lr22 + 1, 1).Value = ChrW(4) & " Primary"
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.DisplayAlerts = False

                        Catch ex As Exception
                            EndProgressBar()
                        End Try

                    Catch ex As Exception
                        EndProgressBar()
                    End Try

                    Try
                        ' A sheet name followed by "$" is how the Excel ODBC/OLE DB drivers
                        ' address a worksheet as a table. For example, a sheet "Groups" becomes
                        ' [Groups$].
                        gReFirstFld = chkl_Masters.CheckedItems(l).ToString & "$"
                        gReSecFld = sheetName & "$"
                        gfname = "E2TallySoft"
                        ' The audit-log fields are cleared first and then the AL copies are set.
                        ' The reverse order would blank the copies just assigned.
                        EmptyAuditLogVariables()
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        ' Returns each distinct Parent on the master sheet that does not appear in
                        ' the fetched sheet's Parent column. For example, master parents "Sundry
                        ' Debtors" and "Misc" against a fetched list holding only "Sundry Debtors"
                        ' return "Misc".
                        gREQryStr = "SELECT pf.[Parent] FROM [" & gReFirstFld & "] AS pf WHERE pf.[Parent] Not IN (SELECT sf.[Parent] FROM [" & gReSecFld & "] AS sf) Group By pf.[Parent]"
                        ' The shared field s is given the workbook's full path before
                        ' FrmResultsEarlyBinding runs.
                        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Dim frmNav As New FrmNavigate
                        With frmNav
                            ' A True result means cDs.Tables(0) holds the unmatched parents. With
                            ' zero rows, every parent exists, so the fetched sheet is deleted, the
                            ' workbook saved and the next sheet taken, and nothing is added to
                            ' ListOfValidOrNot.
                            If FrmResultsEarlyBinding() Then
                                If cDs.Tables(0).Rows.Count = 0 Then
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.Worksheets(sheetName).Delete()
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                    Continue For
                                Else
                                    ListOfValidOrNot.Add(False)
                                End If
                                ' Only the non-empty case reaches this point, because the zero-row
                                ' case has already continued the loop, so the Else branch binds
                                ' the grid.
                                If cDs.Tables(0).Rows.Count = 0 Then

                                Else
                                    ' The table is bound to the grid of a FrmNavigate instance
                                    ' that is never shown, so its rows can be copied as text
                                    ' through the clipboard.
                                    .DataGridView1.DataSource = cDs.Tables(0)
                                End If
                                ' This sheet goes after the fetched sheet, which is active at this
                                ' point, and it becomes the "_NA" result sheet.
                                Dim datas As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Type.Missing, Type.Missing)
                                Dim ss As String = "Groups_NA"
                                Try
                                    Dim RName As String = Nothing
                                    ' The name comes from ListOfSheetNames. If it cannot be
                                    ' applied, the sheet keeps Excel's default name and processing
                                    ' continues.
                                    RName = ListOfSheetNames(ss)
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = RName
                                Catch ex As Exception

                                End Try
                                Try
                                    Globals.ThisAddIn.Application.Cells.Select()
                                    Globals.ThisAddIn.Application.Selection.UnMerge()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                Catch ex As Exception

                                End Try

                                Dim wks1 As Object
                                wks1 = Globals.ThisAddIn.Application.ActiveSheet
                                Dim rng As Object = Type.Missing
                                With wks1
                                    .Range("A1", rng).EntireRow.Font.Bold = True
                                End With
                                ' Headers are left out of the copy so the pasted rows start in A2,
                                ' under the headings written after the paste.
                                .DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                .DataGridView1.SelectAll()
                                ' The grid's Unicode clipboard text is tab-separated, so pasting
                                ' it into Excel splits each value into its own cell.
                                Dim Fdata As String = TryCast(.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                                Clipboard.SetText(Fdata, TextDataFormat.UnicodeText)

                                With wks1
                                    ' The target range is built from the grid size. For example, 2
                                    ' columns and 5 rows give "A2:B6".
                                    .Range("A2:" & ConvertToLetter(frmNav.DataGridView1.ColumnCount) & (frmNav.DataGridView1.RowCount + 1), rng).Select()
                                End With
                                ' The thread is blocked for five seconds between placing the text
                                ' on the clipboard and pasting it.
                                Threading.Thread.Sleep(5000)
                                wks1.Paste()
                                ' The clipboard is cleared once the rows are on the sheet.
                                Clipboard.Clear()

                                releaseObject1(wks1)

                                ' Headings go into row 1, which the paste left empty.
                                Globals.ThisAddIn.Application.Cells(1, 1).Value = "Group Name"
                                Globals.ThisAddIn.Application.Cells(1, 2).Value = "Parent"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                                ' A red tab marks the sheet that lists values not found in the
                                ' company.
                                Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = RGB(255, 0, 0)
                                EndProgressBar()
                            Else
                                ' A failed results binding still counts the sheet as invalid. The
                                ' message appends WINCER_Err_Msg, and the loop moves on to the
                                ' next sheet.
                                ListOfValidOrNot.Add(False)
                                MessageBox.Show(Me, "Groups could not be validated. Please check if the data is in the correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                EndProgressBar()
                                Continue For

                            End If
                        End With
                        EndProgressBar()
                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                    ' Without this, control would fall through into the LName block for the same
                    ' sheet.
                    Continue For
' Ledger branch. Ledger parents are groups, so it fetches the same group-name list as the group
' branch, into a "Ledgers_Tally" sheet.
LName:
                    Dim sheetNam1 As String = Nothing
                    Try
                        Dim CL As String = Nothing
                        Dim CT As String = Nothing
                        ' The same statement as the group branch: every group name under the alias
                        ' Parent.
                        CL = "$Name as [Parent]"
                        CT = "Groups"
                        processThread.[Show]("Validating Ledgers...Please wait")

                        Dim cn As Object = Nothing
                        Dim rs As Object = Nothing

                        Try
                            If IntPtr.Size = 4 Then '32-bit
                                cn = CreateObject("ADODB.Connection")
                                ' Same bitness rule as the group branch: a 4-byte IntPtr opens the
                                ' 32-bit DSN and an 8-byte one opens the 64-bit DSN.
                                cn.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then '64-bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Returning here ends the validation of every remaining ticked sheet
                            ' as well, not just this one.
                            Return
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try



                        Dim j As Integer = 1


                        Try
                            rs = CreateObject("ADODB.Recordset")
                            rs.CursorLocation = 3
                            rs.Open("Select " & CL & " from  " & CT & " ", cn, 1, 3)

                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try

                        Catch ex As Exception
                            EndProgressBar()
                            ' The open connection is closed before the method returns.
                            cn.Close()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                        gfname = "Ledger Groups"
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Type.Missing, Type.Missing)
                        Try
                            ' A name clash makes the rename throw; the millisecond-suffixed name
                            ' is used instead and is recorded in sheetNam1.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers_Tally"
                            sheetNam1 = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers_Tally_" & Now.Millisecond
                            sheetNam1 = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try
                        Dim qt As Excel.QueryTable
                        ' The query table targets A1 of the newly added, active sheet.
                        qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        cDs = New DataSet
                        ' The rows are in the cells once Refresh returns, so the connection is
                        ' closed here.
                        qt.Refresh()
                        cn.Close()
                        cn = Nothing
                        Try

                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Cells(1, 1).select

                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                            Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                          , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                       SearchFormat:=False, ReplaceFormat:=False)

                            ' The Parent heading must match the column name used in the results
                            ' query's subselect.
                            Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.AutoFilter()
                            Catch ex As Exception

                            End Try
                            Try
                                ' An empty row 2 in columns A to E means the company returned no
                                ' groups.
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                    Globals.ThisAddIn.Application.Selection.ClearContents()
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                    ' Unlike the group branch, an empty fetch here deletes the
                                    ' fetched sheet and saves the workbook before moving to the
                                    ' next master sheet.
                                    Globals.ThisAddIn.Application.Worksheets(sheetNam1).Delete()
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                    Continue For
                                End If
                                Try
                                    Dim lr22 As Integer = 1
                                    lr22 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                                    ' The ChrW(4) & " Primary" marker goes below the last used row
                                    ' so it is treated as an existing parent.
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(lr22 + 1, 1).Value = ChrW(4) & " Primary"
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                        Catch ex As Exception
                            EndProgressBar()
                        End Try

                    Catch ex As Exception
                        EndProgressBar()
                    End Try

                    Try
                        ' The master sheet name from the ticked item, plus "$", is the table name
                        ' for the query's outer select.
                        gReFirstFld = chkl_Masters.CheckedItems(l).ToString & "$"
                        gReSecFld = sheetNam1 & "$"
                        gfname = "E2TallySoft"
                        EmptyAuditLogVariables()
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        ' Lists each distinct ledger Parent that is not among the fetched group
                        ' names.
                        gREQryStr = "SELECT pf.[Parent] FROM [" & gReFirstFld & "] AS pf WHERE pf.[Parent] Not IN (SELECT sf.[Parent] FROM [" & gReSecFld & "] AS sf) Group By pf.[Parent]"
                        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Dim frmNav As New FrmNavigate
                        With frmNav
                            If FrmResultsEarlyBinding() Then
                                ' Zero result rows means every ledger parent exists. The fetched
                                ' sheet is removed and the workbook saved, with no
                                ' ListOfValidOrNot entry.
                                If cDs.Tables(0).Rows.Count = 0 Then
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.Worksheets(sheetNam1).Delete()
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                    Continue For
                                Else
                                    ' At least one unmatched parent, so one False is recorded for
                                    ' this sheet.
                                    ListOfValidOrNot.Add(False)
                                End If
                                If cDs.Tables(0).Rows.Count = 0 Then

                                Else
                                    .DataGridView1.DataSource = cDs.Tables(0)
                                End If
                                ' The result sheet is added after the fetched sheet, which is the
                                ' active one here.
                                Dim datas As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Type.Missing, Type.Missing)
                                Dim ss As String = "Ledgers_NA"
                                Try
                                    Dim RName As String = Nothing
                                    ' The sheet name comes from ListOfSheetNames with the
                                    ' "Ledgers_NA" base; a failed rename is ignored.
                                    RName = ListOfSheetNames(ss)
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = RName
                                Catch ex As Exception

                                End Try
                                Try
                                    Globals.ThisAddIn.Application.Cells.Select()
                                    Globals.ThisAddIn.Application.Selection.UnMerge()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                Catch ex As Exception

                                End Try

                                Dim wks1 As Object
                                wks1 = Globals.ThisAddIn.Application.ActiveSheet
                                Dim rng As Object = Type.Missing
                                With wks1
                                    .Range("A1", rng).EntireRow.Font.Bold = True
                                End With
                                .DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                .DataGridView1.SelectAll()
                                ' The text is taken from the grid's clipboard content and put on
                                ' the clipboard as Unicode, ready for the paste.
                                Dim Fdata As String = TryCast(.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                                Clipboard.SetText(Fdata, TextDataFormat.UnicodeText)

                                With wks1
                                    ' The range size follows the grid. For example, 1 column and 3
                                    ' rows give "A2:A4".
                                    .Range("A2:" & ConvertToLetter(frmNav.DataGridView1.ColumnCount) & (frmNav.DataGridView1.RowCount + 1), rng).Select()
                                End With
                                Threading.Thread.Sleep(5000)
                                wks1.Paste()
                                Clipboard.Clear()

                                releaseObject1(wks1)

                                ' Headings are written after the paste, into the row the paste
                                ' left empty.
                                Globals.ThisAddIn.Application.Cells(1, 1).Value = "Ledger Name"
                                Globals.ThisAddIn.Application.Cells(1, 2).Value = "Parent"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                                Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = RGB(255, 0, 0)
                                EndProgressBar()
                            Else
                                ListOfValidOrNot.Add(False)
                                EndProgressBar()
                                ' Here the progress display is ended before the message is shown,
                                ' and the loop then moves to the next sheet.
                                MessageBox.Show(Me, "Error in Result Binding" & vbNewLine & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Continue For
                            End If
                        End With
                        EndProgressBar()
                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                    ' Stops control from falling through into the VName block.
                    Continue For
' Voucher type branch. It fetches both Name and Parent of every voucher type. No "Primary" marker
' row is added here.
VName:

                    Dim sheetName1 As String = Nothing
                    Try
                        Dim CL As String = Nothing
                        Dim CT As String = Nothing
                        ' Two aliased columns, so both headings are set explicitly after the "$"
                        ' replace.
                        CL = "$Name as [Name],$Parent as [Parent]"
                        CT = "VoucherType"
                        processThread.[Show]("Validating Voucher Types...Please wait")

                        Dim cn As Object = Nothing
                        Dim rs As Object = Nothing

                        Try
                            If IntPtr.Size = 4 Then '32-bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then '64-bit
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                        Dim j As Integer = 1


                        Try
                            rs = CreateObject("ADODB.Recordset")
                            rs.CursorLocation = 3
                            ' Opens "Select $Name as [Name],$Parent as [Parent] from  VoucherType
                            ' " with a client-side cursor.
                            rs.Open("Select " & CL & " from  " & CT & " ", cn, 1, 3)

                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try


                        Catch ex As Exception
                            EndProgressBar()
                            cn.Close()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                        gfname = "Voucher Type"
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Type.Missing, Type.Missing)
                        Try
                            ' A clash with an existing "VoucherType_Tally" sheet falls back to a
                            ' millisecond-suffixed name, which is kept in sheetName1.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType_Tally"
                            sheetName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType_Tally_" & Now.Millisecond
                            sheetName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End Try

                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try
                        Dim qt As Excel.QueryTable
                        qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        cDs = New DataSet
                        qt.Refresh()
                        cn.Close()
                        cn = Nothing
                        Try

                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Cells(1, 1).select

                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                            Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                            ' A1 and B1 must read Name and Parent, because the results query's two
                            ' subselects read sf.[Name] and sf.[Parent].
                            Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                            Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.AutoFilter()
                            Catch ex As Exception

                            End Try
                            Try
                                ' Columns A to E of row 2 all empty means no voucher types came
                                ' back. The fetched sheet is deleted and the workbook saved.
                                If _
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And _
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And _
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And _
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And _
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                    Globals.ThisAddIn.Application.Selection.ClearContents()
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                    Globals.ThisAddIn.Application.Worksheets(sheetName1).Delete()
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Catch ex As Exception
                            EndProgressBar()
                        End Try

                        ' In this branch the progress display ends before the results query, not
                        ' after it.
                        EndProgressBar()

                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                    Try
                        gReFirstFld = chkl_Masters.CheckedItems(l).ToString & "$"
                        gReSecFld = sheetName1 & "$"
                        gfname = "E2TallySoft"
                        EmptyAuditLogVariables()
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        ' Returns each distinct pair whose Parent is missing from either the
                        ' fetched Name column or the fetched Parent column, because of the Or. For
                        ' example, a parent found only among names, not among parents, is still
                        ' returned.
                        gREQryStr = "SELECT pf.[Voucher Type Name],pf.[Parent] FROM [" & gReFirstFld & "] AS pf WHERE pf.[Parent] Not IN (SELECT sf.[Name] FROM [" & gReSecFld & "] AS sf )Or pf.[Parent] Not In (SELECT sf.[Parent] FROM [" & gReSecFld & "] AS sf) Group By pf.[Voucher Type Name],pf.[Parent]"
                        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Dim frmNav As New FrmNavigate
                        With frmNav
                            If FrmResultsEarlyBinding() Then
                                ' Zero rows means every voucher type parent was found in both
                                ' columns. The fetched sheet is deleted and nothing is added to
                                ' ListOfValidOrNot.
                                If cDs.Tables(0).Rows.Count = 0 Then
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.Worksheets(sheetName1).Delete()
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                    Continue For
                                Else
                                    ListOfValidOrNot.Add(False)
                                End If
                                If cDs.Tables(0).Rows.Count = 0 Then

                                Else
                                    .DataGridView1.DataSource = cDs.Tables(0)
                                End If
                                Dim datas As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Type.Missing, Type.Missing)
                                Dim ss As String = "VoucherTypes_NA"
                                Try
                                    Dim RName As String = Nothing
                                    ' ListOfSheetNames supplies the name from the
                                    ' "VoucherTypes_NA" base; a rename failure is ignored.
                                    RName = ListOfSheetNames(ss)
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = RName

                                Catch ex As Exception

                                End Try
                                Try
                                    Globals.ThisAddIn.Application.Cells.Select()
                                    Globals.ThisAddIn.Application.Selection.UnMerge()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                                Catch ex As Exception

                                End Try

                                Dim wks1 As Object
                                wks1 = Globals.ThisAddIn.Application.ActiveSheet
                                Dim rng As Object = Type.Missing
                                With wks1
                                    .Range("A1", rng).EntireRow.Font.Bold = True
                                End With
                                .DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                .DataGridView1.SelectAll()
                                Dim Fdata As String = TryCast(.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                                Clipboard.SetText(Fdata, TextDataFormat.UnicodeText)

                                With wks1
                                    ' The paste range is sized from the grid. For example, 2
                                    ' columns and 4 rows give "A2:B5".
                                    .Range("A2:" & ConvertToLetter(frmNav.DataGridView1.ColumnCount) & (frmNav.DataGridView1.RowCount + 1), rng).Select()
                                End With
                                Threading.Thread.Sleep(5000)
                                wks1.Paste()
                                Clipboard.Clear()

                                releaseObject1(wks1)

                                ' Headings are written after the paste, above the pasted pairs.
                                Globals.ThisAddIn.Application.Cells(1, 1).value = "Voucher Type Name"
                                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                                Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = RGB(255, 0, 0)
                                EndProgressBar()
                            Else
                                ListOfValidOrNot.Add(False)
                                EndProgressBar()
                                ' A binding failure records False and shows the message with
                                ' WINCER_Err_Msg before moving on.
                                MessageBox.Show(Me, "Voucher Types could not be validated. Please check if the data is in correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Continue For
                            End If
                        End With
                        EndProgressBar()
                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Names ($Name) of the given collection in the open company, read over the same ODBC DSN the
    ''' other routines use; Nothing when the company cannot be read.
    ''' </summary>
    Private Function TallyNamesOf(ByVal Collection As String) As HashSet(Of String)
        ' Case-insensitive comparison makes "sundry debtors" match "Sundry Debtors". The set also
        ' drops duplicate names.
        Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ' The DSN is picked by process bitness as in ValidateAccounting, with port, driver and
        ' server keys added to the connection string.
        Dim dsn As String = If(IntPtr.Size = 4, "DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}", "DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        Try
            Using con As New System.Data.Odbc.OdbcConnection(dsn)
                con.Open()
                ' Collection is placed straight into the statement. The callers below pass only
                ' the fixed collection names chosen by their Select Case.
                Using cmd As New System.Data.Odbc.OdbcCommand("Select $Name from " & Collection, con)
                    Using dr As System.Data.Odbc.OdbcDataReader = cmd.ExecuteReader()
                        While dr.Read()
                            ' Only the first column is read, and it is trimmed so that padding in
                            ' the source cannot cause false mismatches.
                            names.Add(dr(0).ToString.Trim())
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Any failure to connect, run the query or read rows restores Excel's settings, shows
            ' the message and returns Nothing. The caller treats Nothing as a signal to stop.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End Try
        Return names
    End Function

    ''' <summary>
    ''' Create mode: the ticked sheets in sheetNamescontainingInvMasters are checked by their parent
    ''' column.
    ''' </summary>
    Protected Sub ValidateInventory()
        ValidateInventoryMasters(sheetNamescontainingInvMasters, False)
    End Sub

    ''' <summary>
    ''' Alter mode: the ticked sheets in sheetNamescontainingInvMasters_Alter are checked by their
    ''' own names in column A.
    ''' </summary>
    Protected Sub ValidateInventory_Alter()
        ValidateInventoryMasters(sheetNamescontainingInvMasters_Alter, True)
    End Sub

    ''' <summary>
    ''' For each checked inventory master sheet (picked by its A1 heading), checks against the open
    ''' company the parents in column B (stock groups, categories, godowns) when creating, or the
    ''' names in column A when altering. Names not found go to a red-tabbed "_NA" sheet and a False
    ''' is added to ListOfValidOrNot, as ValidateAccounting does.
    ''' </summary>
    Private Sub ValidateInventoryMasters(ByVal InvSheets As List(Of String), ByVal AlterMode As Boolean)
        ' Excel's updating and alerts are switched off here as in ValidateAccounting; only the
        ' TallyNamesOf failure path turns them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            For l = 0 To chkl_Masters.CheckedItems.Count - 1
                ' The ticked item's text is the worksheet name, and it is used to activate the
                ' sheet.
                Dim shtName As String = chkl_Masters.CheckedItems(l).ToString
                If Not InvSheets.Contains(shtName) Then Continue For
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtName).Activate()
                Try
                    ' Errors from the mandatory-field check are ignored, so the company comparison
                    ' still runs.
                    ValidateInputDataMandatoryField()
                Catch ex As Exception
                End Try

                ' CStr turns an empty A1 into an empty string, which falls to Case Else and skips
                ' the sheet.
                Dim head As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value)
                Dim ownColl As String = Nothing
                Dim parentColl As String = Nothing
                Dim kind As String = Nothing
                Select Case head
                    Case "Stock Group Name" : ownColl = "StockGroup" : parentColl = "StockGroup" : kind = "StockGroups"
                    Case "Stock Item Name" : ownColl = "StockItem" : parentColl = "StockGroup" : kind = "StockItems"
                    Case "Stock Category Name" : ownColl = "CategoryAnalysis" : parentColl = "CategoryAnalysis" : kind = "StockCategories"
                    Case "Godown Name" : ownColl = "ListofGodowns" : parentColl = "ListofGodowns" : kind = "Godowns"
                    ' Units have no parent collection, so parentColl stays Nothing. In create mode
                    ' a unit sheet is skipped; in alter mode its names are checked against the
                    ' Unit collection.
                    Case "Unit Name", "Symbol" : ownColl = "Unit" : kind = "Units"
                    Case Else
                        Continue For
                End Select
                ' Alter mode checks column A against the item's own collection; create mode checks
                ' column B against the parent collection. For example, a "Stock Item Name" sheet
                ' in create mode checks column B against StockGroup.
                Dim checkCol As Integer = If(AlterMode, 1, 2)
                Dim coll As String = If(AlterMode, ownColl, parentColl)
                If coll Is Nothing Then Continue For

                processThread.Show("Validating " & kind & "...Please wait")
                Dim known As HashSet(Of String) = TallyNamesOf(coll)
                ' Return rather than Continue For: a failed read ends validation of every
                ' remaining sheet.
                If known Is Nothing Then Return
                ' "Primary" and the ChrW(4) & " Primary" marker are treated as known, so the
                ' top-level parent is never reported as missing.
                known.Add("Primary")
                known.Add(ChrW(4) & " Primary")
                Dim missing As New List(Of String)
                ' Row count comes from UsedRange. It matches the last data row when the data
                ' starts in row 1 under the heading.
                Dim rows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                For r As Integer = 2 To rows
                    ' Numbers are turned into strings by CStr. Blank cells are passed over, so a
                    ' column with gaps is still fully scanned.
                    Dim v As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, checkCol).Value)
                    If v Is Nothing OrElse v.Trim() = "" Then Continue For
                    ' missing keeps first-seen order without repeats. Its Contains is
                    ' case-sensitive while known is not, so "Misc" and "misc" can both be listed.
                    If Not known.Contains(v.Trim()) AndAlso Not missing.Contains(v.Trim()) Then missing.Add(v.Trim())
                Next
                EndProgressBar()
                ' A sheet whose values are all found produces no result sheet and no
                ' ListOfValidOrNot entry.
                If missing.Count = 0 Then Continue For

                ListOfValidOrNot.Add(False)
                ' The result sheet is inserted right after the master sheet and becomes the active
                ' sheet written below.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, Type.Missing, Type.Missing)
                Try
                    ' ListOfSheetNames is given the kind plus "_NA", for example "StockItems_NA".
                    ' If the rename fails, the sheet keeps its default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(kind & "_NA")
                Catch ex As Exception
                End Try
                ' The heading is the master's own A1 text in alter mode and "Parent" in create
                ' mode.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = If(AlterMode, head, "Parent")
                For r As Integer = 0 To missing.Count - 1
                    ' The list starts under the heading. For example, three missing values fill A2
                    ' to A4.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(r + 2, 1).Value = missing(r)
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = RGB(255, 0, 0)
                ' The workbook is saved after each result sheet, so earlier flagged sheets persist
                ' even if a later one fails.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Next
        Catch ex As Exception
            ' Any unexpected error stops the loop over the remaining sheets and ends the progress
            ' display.
            EndProgressBar()
        End Try
    End Sub

End Class
