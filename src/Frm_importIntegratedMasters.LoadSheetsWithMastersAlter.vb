' Scans the active workbook for sheets that alter masters, fills the form's checked lists with
' their names, and reads company names through ODBC. Both loading routines select each worksheet
' in turn and skip sheets whose names contain "_Altered" or "_Copy". They sort the remaining
' sheets by their row-1 header text, storing a key-to-sheet-name entry in DictToArrangeSheets and
' adding the sheet name to category lists. The lists are then copied into a checked list box,
' guided by the radio buttons or module checkboxes, and the matching select-all box is ticked.
' Both routines turn alerts and screen updating off for the scan and turn them back on before
' every exit.
Imports System.Data.Odbc
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Frequently used Functions and Subroutines"
    ''' <summary>
    ''' Builds the accounting or inventory checklist. Each call first clears the dictionary, the
    ''' checklist and both sheet lists, so results from an earlier call never mix in.
    ''' </summary>
    Public Sub Load_Sheets_With_Masters_Acc_Or_Inv_Alter()
        DictToArrangeSheets.Clear()
        chkl_Masters.Items.Clear()
        sheetNamescontainingAccMasters_Alter.Clear()
        sheetNamescontainingInvMasters_Alter.Clear()
        Try
            ' Hides the sheet switching caused by Select below. Every exit path of this method
            ' sets both flags back to True.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim c1 As Integer = 1
            c1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            Dim i As Integer
            Dim sName As String
            Try


                ' Selecting a sheet makes it the ActiveSheet, which every later read in this loop
                ' relies on. An error on any sheet jumps to the empty Catch and ends the scan, but
                ' sheets already found stay listed.
                For i = 1 To c1
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select
                    sName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The match is a substring test, so sheet names such as "Ledger_Copy2" or
                    ' "Stock_Altered_1" are skipped too.
                    If sName.Contains("_Altered") Then
                        Continue For
                    ElseIf sName.Contains("_Copy") Then
                        Continue For
                    End If
                    Dim c As Integer = 1
                    c = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim r As Integer = 1
                    r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                    ' A sheet needs a header row plus at least one data row. A sheet whose used
                    ' range is one row tall gives r = 1 and is ignored.
                    If r > 1 Then
                        Dim ci As Integer
                        ' Each row-1 header is tested. A sheet that has two matching headers is
                        ' added to a list once per matching column.
                        For ci = 1 To c
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ci).Value = "New Group Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ci).Value = "New Voucher Type Name" Then
                                Try
                                    ' The key is the header in column 1, not the matched column.
                                    ' Any exception from Add is swallowed, so the sheet is still
                                    ' listed even when no entry is stored.
                                    DictToArrangeSheets.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value, sName)
                                Catch ex As Exception
                                End Try
                                sheetNamescontainingAccMasters_Alter.Add(sName)
                            ElseIf Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ci).Value = "New Ledger Name" And Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Value <> "New Bill-Wise On" Then
                                Try
                                    DictToArrangeSheets.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value, sName)
                                Catch ex As Exception
                                End Try
                                sheetNamescontainingAccMasters_Alter.Add(sName)
                            End If
                            ' This is a separate If, not an ElseIf, so one sheet can land in both
                            ' the accounting and the inventory list.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ci).Value = "New Unit Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ci).Value = "New Stock Group Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ci).Value = "New Stock Category Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ci).Value = "New Stock Item Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ci).Value = "New Godown Name" Then
                                Try
                                    DictToArrangeSheets.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value, sName)
                                Catch ex As Exception
                                End Try
                                sheetNamescontainingInvMasters_Alter.Add(sName)
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try
            ' With no sheets of either kind, nothing is listed. With only inventory sheets, the
            ' inventory radio button is switched on. Otherwise the accounting names are listed
            ' whatever the radio state.
            If sheetNamescontainingAccMasters_Alter.Count = 0 And sheetNamescontainingInvMasters_Alter.Count = 0 Then
            ElseIf sheetNamescontainingAccMasters_Alter.Count = 0 And sheetNamescontainingInvMasters_Alter.Count <> 0 Then
                rb_Inventories.Checked = True
            Else
                For j As Integer = 0 To sheetNamescontainingAccMasters_Alter.Count - 1
                    chkl_Masters.Items.Add(sheetNamescontainingAccMasters_Alter.Item(j).ToString())
                Next
            End If
            ' When inventory is chosen, its names are appended after any accounting names already
            ' added above.
            If rb_Inventories.Checked Then
                If sheetNamescontainingInvMasters_Alter.Count = 0 Then
                    MessageBox.Show(Me, "Current workbook does not contain Inventories masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Falls back to accounting when such sheets exist; otherwise inventory is
                    ' simply unchecked.
                    If sheetNamescontainingAccMasters_Alter.Count <> 0 Then
                        rb_Accounting.Checked = True
                    Else
                        rb_Inventories.Checked = False
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' The early return skips the restore at the end of the method, which is why
                    ' the flags are reset just above. It also leaves the select-all box unchanged.
                    Return
                End If
                For j As Integer = 0 To sheetNamescontainingInvMasters_Alter.Count - 1
                    chkl_Masters.Items.Add(sheetNamescontainingInvMasters_Alter.Item(j).ToString())
                Next
            End If
            chk_SelectAll.Checked = True
            ' Ends the scan with the first sheet active instead of whichever sheet was selected
            ' last.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' The error path repeats the cleanup so the host application is not left with alerts
            ' and screen updating off.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
    ''' <summary>
    ''' Builds the module checklist from the cost centre, bill-wise and attendance checkboxes. Each
    ''' category is searched only when its checkbox is ticked, and only the header in column 2 is
    ''' examined.
    ''' </summary>
    Public Sub Load_Sheets_With_Masters_CC_Or_BW_Alter()
        DictToArrangeSheets.Clear()
        chkl_ModulesMasters.Items.Clear()
        sheetNamescontainingModules_CC_alter.Clear()
        sheetNamescontainingModules_BW_alter.Clear()
        sheetNamescontainingModules_Attendance_alter.Clear()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim AddList As New List(Of String)
            Dim AlterList As New List(Of String)
            Dim DeleteList As New List(Of String)
            Dim c1 As Integer = 1
            c1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            Dim i As Integer
            Dim sName As String
            Try


                For i = 1 To c1
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select
                    sName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    If sName.Contains("_Altered") Then
                        Continue For
                    ElseIf sName.Contains("_Copy") Then
                        Continue For
                    End If
                    Dim c As Integer = 1
                    c = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim r As Integer = 1
                    r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    If r > 1 Then
                        If chk_CostCentres.Checked Then
                            ' For cost-centre sheets, the column-1 header text is stored as the
                            ' dictionary key.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Cost Category Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Cost Centre Name" Then
                                Try
                                    DictToArrangeSheets.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value, sName)
                                Catch ex As Exception
                                End Try
                                sheetNamescontainingModules_CC_alter.Add(sName)
                            End If
                        End If
                        If chk_BillWise.Checked Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Bill-Wise On" Then
                                Try
                                    ' Every bill-wise sheet shares the fixed key "Bill Wise Ledger
                                    ' Name", so a failing Add for a later sheet is swallowed and
                                    ' that sheet is still listed.
                                    DictToArrangeSheets.Add("Bill Wise Ledger Name", sName)
                                Catch ex As Exception
                                End Try
                                sheetNamescontainingModules_BW_alter.Add(sName)
                            End If
                        End If
                        If chk_Attendance.Checked Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Attendance Type Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Employee Name" Then
                                ' Attendance sheets go only to their list and get no dictionary
                                ' entry.
                                sheetNamescontainingModules_Attendance_alter.Add(sName)
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Restored before the checks below, because any of them may show a message and return
            ' early.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' Categories are handled in the order cost centre, bill-wise, attendance. The first
            ' ticked category with no sheets shows a message, unticks its box and returns. Names
            ' from earlier categories stay in the checklist, and the select-all box is left as it
            ' was.
            If chk_CostCentres.Checked And sheetNamescontainingModules_CC_alter.Count = 0 Then
                MessageBox.Show(Me, "Current workbook does not contain Cost Centre masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                chk_CostCentres.Checked = False
                Return
            End If
            For j As Integer = 0 To sheetNamescontainingModules_CC_alter.Count - 1
                chkl_ModulesMasters.Items.Add(sheetNamescontainingModules_CC_alter.Item(j).ToString())
            Next

            If chk_BillWise.Checked And sheetNamescontainingModules_BW_alter.Count = 0 Then
                MessageBox.Show(Me, "Current workbook does not contain Bill-Wise masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                chk_BillWise.Checked = False
                Return
            End If
            For j As Integer = 0 To sheetNamescontainingModules_BW_alter.Count - 1
                chkl_ModulesMasters.Items.Add(sheetNamescontainingModules_BW_alter.Item(j).ToString())
            Next
            If chk_Attendance.Checked And sheetNamescontainingModules_Attendance_alter.Count = 0 Then
                MessageBox.Show(Me, "Current workbook does not contain Attendance masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                chk_Attendance.Checked = False
                Return
            End If
            For j As Integer = 0 To sheetNamescontainingModules_Attendance_alter.Count - 1
                chkl_ModulesMasters.Items.Add(sheetNamescontainingModules_Attendance_alter.Item(j).ToString())
            Next
            ' Reached only when every ticked category found at least one sheet.
            chk_AllModuleMasters.Checked = True
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
    ''' <summary>
    ''' Fills SelCompanies with the Name of every company the ODBC source returns. Any earlier
    ''' contents are cleared first.
    ''' </summary>
    Private Sub CheckSelectedCompanies()
        SelCompanies.Clear()
        Try
            Dim spath As String = Nothing
            Dim con As OdbcConnection = Nothing
            ' The pointer size tells a 32-bit process (4 bytes) from a 64-bit one (8 bytes), and
            ' the matching DSN is chosen for each.
            If IntPtr.Size = 4 Then
                con = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                con = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim requet_com As String = "Select $Name from Company"
            Try
                Dim com As New OdbcCommand(requet_com)
                con.Open()
                com.Connection = con
                Dim reader As OdbcDataReader = com.ExecuteReader
                ' Each row's first column becomes one entry, kept in reader order.
                While reader.Read
                    SelCompanies.Add(reader.Item(0).ToString)
                End While
                ' The progress bar is ended on both the success path and the failure path.
                GlobalVariable1.EndProgressBar() ' Turns off progress bar

                con.Close()

            Catch ex As Exception
                ' Any failure while opening or reading shows a message asking the user to open the
                ' source application and choose a company, then returns. SelCompanies keeps
                ' whatever names were read before the failure.
                con.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return

            End Try

        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
