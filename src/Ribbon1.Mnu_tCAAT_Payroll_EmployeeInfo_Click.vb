' Imports employee master records from the Tally ODBC source into a new worksheet when the ribbon
' menu item is clicked. The handler turns off screen updating and alerts and checks a prerequisite
' through TallyCrush and CrushTally. It then saves an unsaved workbook, asks for confirmation,
' opens an ADO connection and recordset, and binds the recordset to an Excel QueryTable on a newly
' added sheet. After that it rewrites and formats the header row, adds a filter, and shows "No
' Records Found" when the first data row is blank. Shared fields such as CrushTally,
' TCAAT_Rerun_Status and the ActivityLog values carry state between this handler and the helper
' routines it calls.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop
Imports Mixpanel
Imports System
Imports System.Threading.Tasks
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.ComponentModel
Partial Public Class Ribbon1
    Inherits RibbonBase

    ''' <summary>
    ''' The early exits below each turn ScreenUpdating and DisplayAlerts back on, because both are
    ''' switched off on entry and Excel keeps them off until something resets them.
    ''' </summary>
    Private Sub Mnu_tCAAT_Payroll_EmployeeInfo_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_List.Click
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' TallyCrush sets the shared CrushTally flag. A value of "Yes" stops the import before
            ' the workbook is saved or any query runs.
            TallyCrush()
            If CrushTally = "Yes" Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim FileFullName As String
                FileFullName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' A workbook that has never been saved has a FullName with no backslash or forward slash. It is
                ' saved to the per-user TemporaryFiles folder, with the date and time appended to
                ' the name, for example "Book1_20240105_104207_317.xlsx". Any failure here is
                ' ignored and the import continues.
                If FileFullName.Contains("\") Or FileFullName.Contains("/") Then
                Else
                    Dim FilNam As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & FilNam & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook)
                End If
            Catch ex As Exception

            End Try

            ' Any answer other than Yes cancels the import. By this point an unsaved workbook may
            ' already have been saved by the step above.
            If MessageBox.Show("Do you want to import ""Employee details"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> DialogResult.Yes Then
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Try
                Dim SqlString As String = Nothing
                Dim TallyFunctionName As String = Nothing
                ' Each field carries a $ prefix and some have aliases. The header row is later
                ' stripped of $ and then overwritten by position with fixed names, so these 19
                ' fields must stay in the same order as the 19 header cells written below.
                SqlString = "$Name,$EmpDisplayName as [Employee Display Name],$Parent,$Category,$DateOfBirth as [Date Of Birth],$DateOfJoin as [Date Of Join],$DeactivationDate as [Deactivation Date],$PFJoiningDate as [PF Joining Date],$BankDetails as [Bank Details],$Function as [Function],$Location,$Designation,$PFAccountNumber as [PF Account Number],$PANNumber as [PAN],$Gender,$EmailID as [Email Id],$BankAccountNumber as [Bank Account No],$BankBranch as [Bank Branch],$FPFAccountNumber as [FPA Account No]"
                ' Used as the table name in the FROM clause of the query built below.
                TallyFunctionName = "Employees"
                STartProgressBar()
                Dim oQT As Excel.QueryTable
                Dim oConn = Nothing
                Dim oRs = Nothing
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and it selects
                    ' the DSN that matches the process bitness.
                    If IntPtr.Size = 4 Then
                        oConn = CreateObject("ADODB.Connection")
                        oConn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        oConn = CreateObject("ADODB.Connection")
                        oConn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Dim TimeOutValue As Integer = 1
                Try
                    oRs = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient. In the Open call, 1 is adOpenKeyset and 3 is
                    ' adLockOptimistic. The client-side cursor holds the full result set for the
                    ' QueryTable to read.
                    oRs.CursorLocation = 3
                    oRs.Open("Select " & SqlString & " from  " & TallyFunctionName & " ", oConn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' The connection is already open here, so it is closed before returning when
                    ' the query itself fails.
                    oConn.Close()
                    oConn = Nothing
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                GFName = "Employee_Info"
                Try
                    ' On a rerun (TCAAT_Rerun_Status "Yes") no activity-log entry is written.
                    ' Otherwise the company name and the workbook, sheet and path are captured
                    ' before TCAAT_AddTo_Table(1) records the run. These values are read before
                    ' the new sheet is added, so they describe the sheet that was active at click
                    ' time. Each read has its own Try so that one failure does not block the
                    ' others.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "Employee_Info"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try
                        ALgReintFld = "List"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try
                ' Sheets.Add makes the new sheet the active one, and every later step addresses it
                ' through ActiveSheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Employee_Info"
                Catch ex As Exception
                    ' Renaming fails when a sheet with that name already exists, so a millisecond
                    ' suffix is added, for example "Mst_Employee_Info_317". A failure on this
                    ' second name is not caught here and falls to the enclosing handler, which
                    ' shows the error text.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Employee_Info" & "_" & Now.Millisecond
                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Worksheets(ActiveSheet.Index) resolves to the active sheet by its position. The
                ' QueryTable writes the recordset starting at A1.
                oQT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                Try
                    ' Refresh copies the rows into the sheet. The Finally block closes the
                    ' connection whether or not the refresh succeeds, and any exception still
                    ' reaches the outer handler.
                    oQT.Refresh()
                Finally
                    oConn.Close()
                    oConn = Nothing
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' Selects from A1 to the last filled cell before the first gap in row 1, so
                    ' the $ removal on the next line touches only the header row.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' Header cells are replaced by position with fixed display names, regardless
                    ' of how the aliases in the query were returned.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Employee Display Name"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Category"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Date Of Birth"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Date Of Joining"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Deactivation Date"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "PF Joining Date"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Bank Detais"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Function"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Location"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Designation"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "PF Account Number"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "PAN"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Gender"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Email Id"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Bank Account No"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Bank Branch"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "FPA Account No"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes row 1 as the header.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Try
                        ' Columns E to H hold the four date fields and column Q holds the bank
                        ' account number, and these are right-aligned. A failure here leaves the
                        ' rest of the formatting untouched.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:H2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("Q2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                    Catch ex As Exception

                    End Try
                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    Try
                        ' The import counts as empty when cells A2 to E2 are all blank. The whole
                        ' sheet is then cleared and only the message in A1 remains, with the
                        ' header and data gone.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value() = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value() = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value() = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value() = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value() = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception

                    End Try
                    FreezeHeaderRow()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any other failure, including a failed refresh or rename, ends the progress bar
                ' and shows the exception text to the user.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

        End Try
        Try
            ' The usage event goes to Mixpanel on a background task so the ribbon click returns
            ' without waiting. The event name joins "Employees" with the menu label, for example
            ' "Employees - " followed by that label. This line runs after a completed import or
            ' after a failure caught above, but the early Exit Sub returns skip it.
            Task.Run(Function() Add_MixPanel("Employees" & " - " & Mnu_TCAAT_List.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Payroll.Label))
        Catch ex As Exception

        End Try
    End Sub

End Class
