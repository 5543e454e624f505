' Pulls employee master records from an ODBC data source through late-bound ADO and writes them to
' a new worksheet in the active Excel workbook. Payroll_Employee builds a field list from either a
' fixed default set or the user's chosen fields in TCAAT_DisplayFldList19. It opens a connection
' whose DSN depends on process bitness and runs a SELECT on the Employees table. The recordset
' feeds an Excel QueryTable, the connection is closed, and the sheet is then formatted: headers
' are cleaned and relabelled, the first row is frozen and bolded, and an autofilter is added. An
' empty result replaces the whole sheet with a single message.
Imports Microsoft.Office.Interop
Imports System.IO.Path
Imports System.Management
Imports System.Security.Cryptography
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports System.Drawing.Color
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports WINCER_Tab
Imports WINCER_Tab.WINCER
Imports WINCER_GRD
Imports WINCER_GRD.CustomDataGridView
Imports WINCER_PF
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The two radio buttons are read twice, once for the field list and once for the header
    ''' labels, so both steps follow the same choice.
    ''' </summary>
    Public Sub Payroll_Employee()
        Try
            Dim FldStr As String = Nothing
            Dim tlb As String = Nothing

            If Rb_Default.Checked = True Then
                ' Each field carries a bracketed alias because the aliases contain spaces; the
                ' leading "$" on the column names is stripped from the sheet headers later.
                FldStr = "$Name,$EmpDisplayName as [Employee Display Name],$Parent,$Category,$DateOfBirth as [Date Of Birth],$DateOfJoin as [Date Of Join],$DeactivationDate as [Deactivation Date],$PFJoiningDate as [PF Joining Date],$BankDetails as [Bank Details],$Function as [Function],$Location,$Designation,$PFAccountNumber as [PF Account Number],$PANNumber as [PAN],$Gender,$EmailID as [Email Id],$BankAccountNumber as [Bank Account No],$BankBranch as [Bank Branch],$FPFAccountNumber as [FPA Account No],$$Alias as [Alias]"
            ElseIf Rb_Display_Flds.Checked = True Then
                ' An empty custom selection stops the method before any connection is opened or
                ' any sheet is added.
                If TCAAT_DisplayFldList19.Count = 0 Then
                    MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' Joins the chosen fields with commas; for example, items "$Name" and "$Parent"
                ' give "$Name,$Parent," and TrimEnd then removes the final comma.
                For L As Integer = 0 To TCAAT_DisplayFldList19.Count - 1
                    FldStr = FldStr & TCAAT_DisplayFldList19.Item(L).ToString & ","
                Next
                FldStr = FldStr.TrimEnd(","c)
            End If

            tlb = "Employees"

            processThread.Show("Loading Employee Info Results...Please Wait")
            Dim Conn
            Dim rs

            Conn = Nothing
            rs = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is chosen.
                If IntPtr.Size = 4 Then        'on 32-Bit
                    Conn = CreateObject("ADODB.Connection") : Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then    'on 64-Bit
                    Conn = CreateObject("ADODB.Connection") : Conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection is reported as the source not being open;
                ' screen updating is restored before the method exits.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim recordsAffected As Integer = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' Value 3 requests a client-side cursor; the Open call below also passes 1 and 3,
                ' which in ADO are a keyset cursor and optimistic locking.
                rs.CursorLocation = 3 'ADODB.CursorLocationEnum.adUseClient
                ' The field list is inserted into the SQL text exactly as built above, aliases
                ' included.
                rs.Open("Select " & FldStr & " from  " & tlb & " ", Conn, 1, 3)

                Try
                    ' Failures in HttpReplace are swallowed here and at the second call, so they
                    ' never stop the import.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If Conn IsNot Nothing Then Conn.Close()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            GFName = "Employee_Info"

            Try

            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference points
            ' at it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Employee_Info"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming fails when the name is already in use, so a millisecond suffix is
                ' added, for example "Mst_Employee_Info_417"; CurrentSheetName records whichever
                ' name took effect.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Employee_Info_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables

                ' The QueryTable is bound to the open recordset at A1; Refresh copies the rows
                ' onto the sheet, so it must run before the Finally block closes rs and Conn.
                Dim qry As Excel.QueryTable = .Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet

                qry.Refresh()
            End With

            Finally
                ' Both objects are closed whether or not the sheet was created and filled.
                rs.Close()
                Conn.Close()
            End Try
            Conn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Selects from A1 rightward to the last non-blank header, so a blank header cell
                ' ends the range.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                End With
                With Globals.ThisAddIn.Application.Selection
                    ' Removes every "$" from the selected headers; for example, "$Name" becomes
                    ' "Name".
                    .Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                             SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                             ReplaceFormat:=False)
                End With

                If Rb_Default.Checked = True Then
                    ' In default mode, fixed labels overwrite the returned headers, and some
                    ' differ from the SQL aliases, for example "Date Of Joining" where the alias
                    ' is "Date Of Join".
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Employee Display Name"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Category"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Date Of Birth"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Date Of Joining"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Deactivation Date"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "PF Joining Date"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Bank Details"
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
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "Alias"
                End If

                With Globals.ThisAddIn.Application.ActiveSheet.Tab
                    .ColorIndex = 4
                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .VerticalAlignment = XlVAlign.xlVAlignTop
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Columns("A")
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                End With


                ' Selecting row 2 before freezing keeps row 1 visible while the data scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet
                    With .Cells(1, 1)
                        .Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    End With
                    With .Cells(1, 1)
                        .EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    End With
                    With .cells(1, 1)
                        .EntireRow.font.bold = True
                    End With
                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' In the default layout, columns E to H hold the four date fields and Q holds
                    ' the bank account number; these are right-aligned. In custom mode the same
                    ' letters are aligned whatever they contain.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:H2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("Q2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 applies to the contiguous data region around that cell.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    ' Failures in these two calls are ignored so the remaining formatting still
                    ' runs.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' The whole of row 2 is tested. If it is empty, the
                    ' whole sheet is cleared and replaced by a single "No Records Found" cell.
                    If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(2)) = 0 Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A formatting failure ends the progress display and re-enables alerts without
                ' showing a message, leaving the sheet as far as it got.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' An outer failure ends the progress display and shows the error message.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
