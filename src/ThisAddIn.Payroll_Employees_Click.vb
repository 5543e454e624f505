' Imports an employee master list from an ODBC data source into a new Excel worksheet when the
' user confirms a prompt. The click handler opens a late-bound ADO connection, fills a client-side
' recordset with a fixed SELECT, and binds that recordset to a QueryTable on a freshly added
' sheet. It then rewrites the headers, formats the sheet and replaces the data with a "No Records
' Found" note when no rows came back. Screen updating and alerts are switched off for the run, and
' each exit path switches them back on itself.
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports System.Windows.Forms.AxHost
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlFileFormat
Imports Microsoft.Office.Interop.Excel.XlFindLookIn
Imports Microsoft.Office.Interop.Excel.XlLookAt
Imports Microsoft.Office.Interop.Excel.XlSearchOrder
Imports Microsoft.Office.Interop.Excel.XlYesNoGuess
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Private Sub Payroll_Employees_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Payroll_Employees.Click

        ' Both settings stay off until one of the exit paths below turns them back on, so every
        ' early Exit Sub must restore them first.
        Me.Application.ScreenUpdating = False
        Me.Application.DisplayAlerts = False
        Try

            If MessageBox.Show("Do you want to import ""Employee details"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                ' Declared without a type, so it is an Object and every call on it is late-bound
                ' through COM.
                Dim connn                                               ' create new connection object.
                Try
                    Dim Columns As String = Nothing
                    Dim formName As String = Nothing
                    ' The SELECT list has 19 fields, and the header rewrite below assigns names by
                    ' column position 1 to 19. Adding, removing or reordering a field here means
                    ' changing those header lines to match.
                    Columns = "$Name,$EmpDisplayName as [Employee Display Name],$Parent,$Category,$DateOfBirth as [Date Of Birth],$DateOfJoin as [Date Of Join],$DeactivationDate as [Deactivation Date],$PFJoiningDate as [PF Joining Date],$BankDetails as [Bank Details],$Function as [Function],$Location,$Designation,$PFAccountNumber as [PF Account Number],$PANNumber as [PAN],$Gender,$EmailID as [Email Id],$BankAccountNumber as [Bank Account No],$BankBranch as [Bank Branch],$FPFAccountNumber as [FPA Account No]"
                    formName = "Employees"
                    STartProgressBar()


                    Dim QT As Microsoft.Office.Interop.Excel.QueryTable

                    ' Create new recordset object.
                    Dim rs
                    connn = Nothing
                    rs = Nothing

                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is
                    ' picked to match the bitness of the Excel host. If the size is neither, connn
                    ' stays Nothing.
                    If IntPtr.Size = 4 Then
                        Try
                            connn = CreateObject("ADODB.Connection")
                            connn.Open("DSN=TallyODBC_9000;")
                        Catch ex As Exception
                            ' This path leaves through Exit Sub, which skips the restore at the
                            ' end of the method, so it restores the Excel settings itself before
                            ' showing the message.
                            EndProgressBar()
                            Me.Application.ScreenUpdating = True
                            Me.Application.DisplayAlerts = True
                            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                    ElseIf IntPtr.Size = 8 Then
                        Try
                            connn = CreateObject("ADODB.Connection")
                            connn.Open("DSN=TallyODBC64_9000;")
                        Catch ex As Exception
                            EndProgressBar()
                            Me.Application.ScreenUpdating = True
                            Me.Application.DisplayAlerts = True
                            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                    End If


                    ' Start is assigned here and not read anywhere else in the method.
                    Dim Start = 1
                    Try
                        rs = CreateObject("ADODB.Recordset")
                        ' Open recordset.
                        rs.CursorLocation = 3 ' adUseClient
                        ' A client-side cursor (3) with keyset cursor type (1) and optimistic
                        ' locking (3) loads the full result into the recordset. This is the object
                        ' the QueryTable binds to below.
                        rs.Open("Select " & Columns & " from  " + formName + " ", connn, 1, 3)
                        Try
                            ' Any failure of this call is swallowed, so it never stops the import.
                            ' The same holds for its two later calls.
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                        Me.Application.ScreenUpdating = True
                        Me.Application.DisplayAlerts = True
                        ' The connection opened successfully if execution got here, so it is
                        ' closed before the early exit.
                        If connn IsNot Nothing Then connn.Close()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    GFName = "Employee_Info"

                    Try
                        ' When the rerun flag is "Yes", the whole logging block is skipped.
                        ' Otherwise the company name and activity-log fields are set before
                        ' TCAAT_AddTo_Table(1) is called.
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
                                ' Each read is wrapped on its own. If there is no active workbook
                                ' or sheet, that global keeps whatever value it held before.
                                ActivityLogWrkBkName = Me.Application.ActiveWorkbook.Name
                            Catch ex As Exception
                            End Try

                            Try
                                ActivityLogWrkShtName = Me.Application.ActiveSheet.Name
                            Catch ex As Exception
                            End Try

                            Try
                                ActivityLogFilePath = Me.Application.ActiveWorkbook.FullName
                            Catch ex As Exception
                            End Try

                            TCAAT_AddTo_Table(1)
                        End If

                    Catch ex As Exception

                    End Try

                    ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference
                    ' in this method depends on that.
                    Me.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        ' The rename fails when a sheet with this name already exists. The
                        ' fallback appends the current millisecond (0–999), e.g.
                        ' "Employee_Info_437". If that name also exists, the exception goes to the
                        ' outer handler, which shows its message.
                        Me.Application.ActiveSheet.Name = "Employee_Info"
                    Catch ex As Exception
                        Me.Application.ActiveSheet.Name = "Employee_Info" & "_" & Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    ' The QueryTable takes its data straight from the open recordset and writes it
                    ' from A1 downward. Row 1 receives the field names.
                    QT = Me.Application.Worksheets(Me.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Me.Application.Worksheets(Me.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    ' Refresh pulls the rows into the sheet. The connection is closed only after
                    ' this returns.
                    QT.Refresh()
                    ' Close connection.

                    connn.Close
                    connn = Nothing

                    Try
                        Me.Application.DisplayAlerts = False

                        Me.Application.Cells(1, 1).select

                        ' The range runs from A1 across the contiguous header row. Replacing "$"
                        ' strips any leftover field prefixes, e.g. "$Parent" becomes "Parent",
                        ' before the explicit headers overwrite row 1.
                        Dim Lastcolumn = Me.Application.ActiveSheet.Range(Me.Application.Selection, Me.Application.Selection.End(XlDirection.xlToRight))
                        Lastcolumn.Select()
                        Me.Application.Selection.Replace(What:="$", Replacement:="",
                        LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        ' The header names are set by position and must follow the order of the
                        ' Columns string. For example, column 5 is DateOfBirth and column 17 is
                        ' BankAccountNumber.
                        Me.Application.Cells(1, 1).value = "Name"
                        Me.Application.Cells(1, 2).value = "Employee Display Name"
                        Me.Application.Cells(1, 3).value = "Parent"

                        Me.Application.Cells(1, 4).value = "Category"
                        Me.Application.Cells(1, 5).value = "Date Of Birth"

                        Me.Application.Cells(1, 6).value = "Date Of Joining"
                        Me.Application.Cells(1, 7).value = "Deactivation Date"
                        Me.Application.Cells(1, 8).value = "PF Joining Date"
                        Me.Application.Cells(1, 9).value = "Bank Detais"

                        Me.Application.Cells(1, 10).value = "Function"
                        Me.Application.Cells(1, 11).value = "Location"
                        Me.Application.Cells(1, 12).value = "Designation"
                        Me.Application.Cells(1, 13).value = "PF Account Number"

                        Me.Application.Cells(1, 14).value = "PAN"
                        Me.Application.Cells(1, 15).value = "Gender"
                        Me.Application.Cells(1, 16).value = "Email Id"
                        Me.Application.Cells(1, 17).value = "Bank Account No"


                        Me.Application.Cells(1, 18).value = "Bank Branch"
                        Me.Application.Cells(1, 19).value = "FPA Account No"


                        Me.Application.ActiveSheet.Tab.ColorIndex = 33
                        Me.Application.ActiveSheet.columns.autofit
                        Me.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                        Me.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Me.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ' Selecting row 2 before setting FreezePanes freezes everything above it,
                        ' so header row 1 stays visible while scrolling.
                        Me.Application.ActiveSheet.Rows(2).Select
                        Me.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Me.Application.ActiveSheet.cells(1, 1).select
                        Me.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                        Me.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter


                        ' The columns are autofitted a second time because bolding the headers can
                        ' widen them.
                        Me.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                        Me.Application.ActiveSheet.columns.autofit

                        Try
                            ' Columns E to H hold the four date fields and column Q holds the bank
                            ' account number. These are right-aligned, while the rest of the used
                            ' range stays left-aligned. A failure here skips only this alignment
                            ' step.
                            Me.Application.ActiveSheet.Range("E2:H2").Select()
                            Me.Application.Selection.entirecolumn.select
                            Me.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                            Me.Application.ActiveSheet.Range("Q2").Select()
                            Me.Application.Selection.entirecolumn.select
                            Me.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                            Me.Application.ActiveSheet.cells(1, 1).select
                        Catch ex As Exception

                        End Try

                        Try
                            Me.Application.Range("A1").Select()
                            ' AutoFilter is applied to the region around A1, which covers the
                            ' imported table.
                            Me.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try

                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Try
                            ' The import counts as empty only when all of the first five cells of
                            ' row 2 are blank; an empty cell's Value is Nothing. The
                            ' non-short-circuit And reads all five cells in every case.
                            If Me.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Me.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Me.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Me.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Me.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                ' A1:XFD1048576 is the whole grid of an .xlsx sheet, so the
                                ' headers are cleared along with everything else before the note
                                ' is written to A1.
                                Me.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Me.Application.Selection.ClearContents()
                                Me.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Me.Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception

                        End Try
                        Me.Application.ActiveSheet.cells(1, 1).select
                        Me.Application.DisplayAlerts = True
                    Catch ex As Exception
                        ' A failure during formatting ends the progress bar and restores alerts.
                        ' Execution then continues to the code after this block, leaving the sheet
                        ' partly formatted.
                        EndProgressBar()
                        Me.Application.DisplayAlerts = True
                    End Try
                    EndProgressBar()
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' This catches any error not handled by an inner block, including a failed
                    ' fallback rename, and shows its message text to the user.
                    EndProgressBar()
                    If connn IsNot Nothing Then connn.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                ' This is reached after both a successful import and the outer catch, and restores
                ' the settings switched off at the start.
                Me.Application.ScreenUpdating = True
                Me.Application.DisplayAlerts = True
                Exit Sub
            Else
                ' When the user answers No, nothing is imported and only the Excel settings are
                ' restored.
                Me.Application.DisplayAlerts = True
                Me.Application.ScreenUpdating = True
                Exit Sub
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
