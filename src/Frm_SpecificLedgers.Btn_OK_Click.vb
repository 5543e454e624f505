' Extracts balances for chosen ledgers into a new worksheet. It builds an OR filter from the names
' ticked in one of three checked lists and queries the Ledger table through an ADO connection to
' the Tally ODBC data source. It lands the recordset on a new sheet through an Excel QueryTable,
' then splits each signed opening and closing balance into debit and credit columns and formats
' the sheet. Afterwards it deletes the debit/credit pairs the user did not ask for and moves
' Primary_Group to column C. Last, it fills the shared activity-log fields of GlobalVariable1 and
' logs the run.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.Math
Partial Public Class Frm_SpecificLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each radio branch shares fld, Cond and cn and runs the same steps in a fixed order: build
    ''' Cond, open cn, open the recordset, add and name a sheet, refresh the QueryTable, close cn,
    ''' then rewrite headers and format. The later pruning and the Primary_Group move act on
    ''' whatever sheet is active, which after a successful branch is the sheet that branch created.
    ''' </summary>
    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click

        ' Alerts and screen updates stay off through the sheet edits. Every early Exit Sub
        ' restores both itself, because it skips the restore at the end of this method.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' cn is declared outside the Try so that the outer Catch near the end can still see it and
        ' close it if a later step throws while it is open.
        Dim cn As Object = Nothing
        Try
            Dim fld As String = Nothing
            Dim Cond As String = Nothing
            Dim ConTyp As String = Nothing

            ' The query's column list is Name, Parent, signed opening balance, two blank
            ' placeholders, signed closing balance, two more placeholders, and primary group. The
            ' placeholders reserve sheet columns 4, 5, 7 and 8 for the debit/credit split written
            ' later. The order here must match the fixed header labels and the column numbers used
            ' in the split loop.
            fld = "$Name as [Name], " + _
                  "$Parent as [Parent]," + _
                  "$OpeningBalance,' ' as Opening_Debit,' ' as Opening_Credit, " + _
                  "$_ClosingBalance,' ' as Closing_Debit, ' ' as Closing_Credit," + _
                  "$_PrimaryGroup as [Primary_Group]"

            ' For the parent choice, ledgers are matched by the names ticked in Chk_Grpledger. All
            ' three branches build the same equality filter on $Name; only the source list and the
            ' sheet name differ.
            If Rb_Parent.Checked = True Then

                With Chk_Grpledger
                    For i = 0 To .CheckedItems.Count - 1
                        ' Each ticked item adds one equality term followed by " OR ". With items A
                        ' and B ticked, Cond becomes $Name ="A" OR $Name ="B" OR before trimming.
                        ' The item text goes in unchanged between double quotes.
                        Cond = Cond & "$Name =" & Chr(34) & _
                                      .CheckedItems(i).ToString & _
                                      Chr(34) & " OR "
                    Next
                    ' These three trims strip the trailing " OR ". Trimming spaces leaves ...OR,
                    ' trimming R leaves ...O, and trimming O leaves $Name ="A" OR $Name ="B" with
                    ' one trailing space. If nothing is ticked, Cond is still Nothing, so this
                    ' call throws and the outer Catch shows the error text and exits.
                    Cond = Cond.TrimEnd(" ")
                    Cond = Cond.TrimEnd("R")
                    Cond = Cond.TrimEnd("O")
                    ConTyp = "Ledger"
                End With

                ' The progress display starts here. The two connection-failure exits below and the
                ' normal end of this branch each call EndProgressBar.
                GlobalVariable1.STartProgressBar()
                Dim rs = Nothing

                Try
                    'Checking Whether the system is 32bit or 64bit Operating / Runninng
                    If IntPtr.Size = 4 Then '32Bit Operating System
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The data
                        ' source name therefore follows the bitness of the process hosting the
                        ' add-in, not of the operating system.
                        cn = CreateObject("ADODB.Connection")
                        ' Any exception while creating or opening the connection lands in the
                        ' Catch below. The user is told that Tally is not open, whatever the
                        ' actual cause was.
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then '64bit Operating System
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim J As Integer = 1
                Try
                    ' CursorLocation 3 and the 1 and 3 passed to Open are the ADO values for a
                    ' client-side cursor, a keyset cursor and optimistic locking. This gives a
                    ' recordset the QueryTable below can read in full.
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3
                    ' The SQL sent is Select followed by fld, then from Ledger where followed by
                    ' Cond, for example ... from Ledger where $Name ="A" OR $Name ="B". A failure
                    ' here, such as a rejected condition, is reported with the same Tally-not-open
                    ' message.
                    rs.Open("Select " & fld & " from  " & _
                                   ConTyp & " where " & _
                                                     Cond & " ", cn, 1, 3)

                    Try

                        GlobalVariable1.HttpReplace()

                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' cn was opened successfully above, so it is closed before leaving the method.
                    cn.Close()
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception

                End Try

                ' Sheets.Add makes the new sheet active, and every later step addresses
                ' ActiveSheet or the application's Cells. So nothing between here and the end of
                ' formatting may activate another sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' The rename throws if the workbook already has a sheet with this name. The
                    ' fallback appends the current millisecond, for example TB_Parent_437, so
                    ' repeated runs can each get their own sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Parent"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Parent" & "_" & Now.Millisecond
                End Try


                'Remove the Delimiters
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' The QueryTable is bound to the open recordset and anchored at A1 of the new
                ' active sheet. Refresh writes the field names into row 1 and one row per matching
                ' ledger below it.
                Dim objConnectionQT As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New DataSet
                objConnectionQT.Refresh()
                ' After Refresh the rows live in the sheet, so the connection is no longer needed.
                ' Setting cn to Nothing keeps the outer Catch from trying to close it again.
                cn.Close()
                cn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' These lines select the header row from A1 to the last contiguous header and
                    ' strip any $ characters from it. The nine labels are then overwritten by
                    ' position, so the fixed labels, not the query aliases, name the columns.
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    With Globals.ThisAddIn.Application
                        .Cells(1, 1).value = "Name"
                        .Cells(1, 2).value = "Parent"
                        .Cells(1, 3).value = "Opening Balance"
                        .Cells(1, 4).value = "Op_Debit"
                        .Cells(1, 5).value = "Op_Credit"
                        .Cells(1, 6).value = "Closing Balance"
                        .Cells(1, 7).value = "Cb_Debit"
                        .Cells(1, 8).value = "Cb_Credit"
                        .Cells(1, 9).value = "Primary_Group"
                    End With

                    ' The used-range row count includes the header, so with 50 ledgers it is 51
                    ' and the loop runs over rows 2 to 51.
                    Dim lastusedrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                    Dim LastUsedColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedRange.columns.count
                    For J = 2 To lastusedrow
                        Try
                            ' A positive balance goes to the credit column, and a zero or negative
                            ' one goes to the debit column as an absolute value. Opening 1500
                            ' gives Op_Credit 1500 and Op_Debit 0. Opening -2300 gives Op_Debit
                            ' 2300 and Op_Credit 0. Zero gives 0 in both.
                            If Globals.ThisAddIn.Application.Cells(J, 3).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(J, 5).value = Globals.ThisAddIn.Application.Cells(J, 3).value
                                Globals.ThisAddIn.Application.Cells(J, 4).value = 0
                            Else
                                Globals.ThisAddIn.Application.Cells(J, 5).value = 0
                                Globals.ThisAddIn.Application.Cells(J, 4).value = Abs(Globals.ThisAddIn.Application.Cells(J, 3).value)
                            End If
                        Catch ex As Exception
                        End Try
                        ' The closing balance in column 6 follows the same rule, into Cb_Credit
                        ' (8) and Cb_Debit (7). Each pair has its own Try, so a row whose value
                        ' cannot be compared leaves only that pair unfilled and the loop
                        ' continues.
                        Try
                            If Globals.ThisAddIn.Application.Cells(J, 6).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(J, 8).value = Globals.ThisAddIn.Application.Cells(J, 6).value
                                Globals.ThisAddIn.Application.Cells(J, 7).value = 0
                            Else
                                Globals.ThisAddIn.Application.Cells(J, 8).value = 0
                                Globals.ThisAddIn.Application.Cells(J, 7).value = Abs(Globals.ThisAddIn.Application.Cells(J, 6).value)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' Column 6 is deleted before column 3 so that Closing Balance is still at 6
                    ' when it goes. Deleting 3 first would shift it to 5, and the second delete
                    ' would remove Op_Credit instead. The result is A Name, B Parent, C Op_Debit,
                    ' D Op_Credit, E Cb_Debit, F Cb_Credit, G Primary_Group.
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.delete
                    Globals.ThisAddIn.Application.Cells(1, 3).entirecolumn.delete
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' With row 2 selected, freezing panes keeps the header row visible while
                    ' scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    ' The header row is centred and made bold after the body was set to top/left
                    ' alignment. The autofit that follows sizes the columns for the bold headers.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Try
                        ' After the deletions, C to F hold the four debit/credit columns, so they
                        ' are right-aligned and given the built-in Comma number style.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:F").EntireColumn.Select

                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch
                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select
                            ' AutoFilter applied from A1 covers the contiguous data block around
                            ' it and puts filter buttons on the header row.
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch
                        End Try
                        Try
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()
                        Catch
                        End Try
                        GlobalVariable1.FreezeHeaderRow()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        ' The form closes only once formatting reaches this point; the method then
                        ' continues with the pruning and logging below. If anything earlier in
                        ' this block throws, the empty Catch leaves the form open.
                        Me.Close()
                    Catch
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                ' The progress display ends whether or not the formatting steps above succeeded.
                GlobalVariable1.EndProgressBar()

            End If

            ' The ledger choice runs the same steps as the parent choice, with names taken from
            ' Chk_SelectLedger and a sheet named TB_Ledger.
            If Rb_Ledger.Checked = True Then

                With Chk_SelectLedger
                    For i = 0 To .CheckedItems.Count - 1
                        Cond = Cond & "$Name =" & Chr(34) & _
                                      .CheckedItems(i).ToString & _
                                      Chr(34) & " OR "
                    Next
                    Cond = Cond.TrimEnd(" ")
                    Cond = Cond.TrimEnd("R")
                    Cond = Cond.TrimEnd("O")
                    ConTyp = "Ledger"
                End With

                ' The connection opened in this branch uses the same data source selection and
                ' failure handling as in the parent branch.
                GlobalVariable1.STartProgressBar()
                Dim rs = Nothing

                Try
                    'Checking Whether the system is 32bit or 64bit Operating / Runninng
                    If IntPtr.Size = 4 Then '32Bit Operating System
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then '64bit Operating System
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim J As Integer = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3
                    ' The query text and its cursor settings are identical to the parent branch;
                    ' only the ticked names in Cond differ.
                    rs.Open("Select " & fld & " from  " & _
                                   ConTyp & " where " & _
                                                     Cond & " ", cn, 1, 3)

                    Try

                        GlobalVariable1.HttpReplace()

                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    cn.Close()
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' If TB_Ledger already exists, the millisecond suffix gives a name such as
                    ' TB_Ledger_58.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Ledger"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Ledger" & "_" & Now.Millisecond
                End Try


                'Remove the Delimiters
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' The QueryTable again targets A1 of the sheet just added, so the fixed column
                ' numbers used below hold as long as fld keeps its order.
                Dim objConnectionQT As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New DataSet
                objConnectionQT.Refresh()
                cn.Close()
                cn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    With Globals.ThisAddIn.Application
                        .Cells(1, 1).value = "Name"
                        .Cells(1, 2).value = "Parent"
                        .Cells(1, 3).value = "Opening Balance"
                        .Cells(1, 4).value = "Op_Debit"
                        .Cells(1, 5).value = "Op_Credit"
                        .Cells(1, 6).value = "Closing Balance"
                        .Cells(1, 7).value = "Cb_Debit"
                        .Cells(1, 8).value = "Cb_Credit"
                        .Cells(1, 9).value = "Primary_Group"
                    End With

                    Dim lastusedrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                    Dim LastUsedColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedRange.columns.count
                    For J = 2 To lastusedrow
                        Try
                            ' The debit/credit split uses the same sign rule as above: positive to
                            ' credit, zero or negative to debit as an absolute value.
                            If Globals.ThisAddIn.Application.Cells(J, 3).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(J, 5).value = Globals.ThisAddIn.Application.Cells(J, 3).value
                                Globals.ThisAddIn.Application.Cells(J, 4).value = 0
                            Else
                                Globals.ThisAddIn.Application.Cells(J, 5).value = 0
                                Globals.ThisAddIn.Application.Cells(J, 4).value = Abs(Globals.ThisAddIn.Application.Cells(J, 3).value)
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            If Globals.ThisAddIn.Application.Cells(J, 6).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(J, 8).value = Globals.ThisAddIn.Application.Cells(J, 6).value
                                Globals.ThisAddIn.Application.Cells(J, 7).value = 0
                            Else
                                Globals.ThisAddIn.Application.Cells(J, 8).value = 0
                                Globals.ThisAddIn.Application.Cells(J, 7).value = Abs(Globals.ThisAddIn.Application.Cells(J, 6).value)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' Column 6 is deleted before column 3 here for the same reason, leaving the
                    ' same seven-column layout.
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.delete
                    Globals.ThisAddIn.Application.Cells(1, 3).entirecolumn.delete
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:F").EntireColumn.Select

                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch
                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch
                        End Try
                        Try
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()
                        Catch
                        End Try
                        GlobalVariable1.FreezeHeaderRow()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        ' Closing the form here means a second click cannot start another extract
                        ' from this instance.
                        Me.Close()
                    Catch
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                GlobalVariable1.EndProgressBar()
            End If

            ' The containing choice uses the names ticked in Chk_Containing, again matched by
            ' exact equality on $Name, and writes to a TB_Contains sheet.
            If Rb_Containing.Checked = True Then

                With Chk_Containing
                    For i = 0 To .CheckedItems.Count - 1
                        Cond = Cond & "$Name =" & Chr(34) & _
                                      .CheckedItems(i).ToString & _
                                      Chr(34) & " OR "
                    Next
                    Cond = Cond.TrimEnd(" ")
                    Cond = Cond.TrimEnd("R")
                    Cond = Cond.TrimEnd("O")
                    ConTyp = "Ledger"
                End With

                ' The progress display and the two early exits below follow the same pattern as
                ' the other branches.
                GlobalVariable1.STartProgressBar()
                Dim rs = Nothing

                Try
                    'Checking Whether the system is 32bit or 64bit Operating / Runninng
                    If IntPtr.Size = 4 Then '32Bit Operating System
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then '64bit Operating System
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim J As Integer = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3
                    rs.Open("Select " & fld & " from  " & _
                                   ConTyp & " where " & _
                                                     Cond & " ", cn, 1, 3)

                    Try

                        GlobalVariable1.HttpReplace()

                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    cn.Close()
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' Repeated runs fall back to names such as TB_Contains_912.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Contains"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Contains" & "_" & Now.Millisecond
                End Try


                'Remove the Delimiters
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                Dim objConnectionQT As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New DataSet
                objConnectionQT.Refresh()
                cn.Close()
                cn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    With Globals.ThisAddIn.Application
                        .Cells(1, 1).value = "Name"
                        .Cells(1, 2).value = "Parent"
                        .Cells(1, 3).value = "Opening Balance"
                        .Cells(1, 4).value = "Op_Debit"
                        .Cells(1, 5).value = "Op_Credit"
                        .Cells(1, 6).value = "Closing Balance"
                        .Cells(1, 7).value = "Cb_Debit"
                        .Cells(1, 8).value = "Cb_Credit"
                        .Cells(1, 9).value = "Primary_Group"
                    End With

                    Dim lastusedrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                    Dim LastUsedColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedRange.columns.count
                    For J = 2 To lastusedrow
                        Try
                            ' With a closing balance of -75.5, Cb_Debit becomes 75.5 and Cb_Credit
                            ' 0.
                            If Globals.ThisAddIn.Application.Cells(J, 3).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(J, 5).value = Globals.ThisAddIn.Application.Cells(J, 3).value
                                Globals.ThisAddIn.Application.Cells(J, 4).value = 0
                            Else
                                Globals.ThisAddIn.Application.Cells(J, 5).value = 0
                                Globals.ThisAddIn.Application.Cells(J, 4).value = Abs(Globals.ThisAddIn.Application.Cells(J, 3).value)
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            If Globals.ThisAddIn.Application.Cells(J, 6).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(J, 8).value = Globals.ThisAddIn.Application.Cells(J, 6).value
                                Globals.ThisAddIn.Application.Cells(J, 7).value = 0
                            Else
                                Globals.ThisAddIn.Application.Cells(J, 8).value = 0
                                Globals.ThisAddIn.Application.Cells(J, 7).value = Abs(Globals.ThisAddIn.Application.Cells(J, 6).value)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' After these two deletes, C:F are again the four debit/credit columns that
                    ' the formatting below relies on.
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.delete
                    Globals.ThisAddIn.Application.Cells(1, 3).entirecolumn.delete
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:F").EntireColumn.Select

                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch
                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch
                        End Try
                        Try
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()
                        Catch
                        End Try
                        GlobalVariable1.FreezeHeaderRow()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        ' The form closes on success here too, before the pruning below reads the
                        ' option check boxes.
                        Me.Close()
                    Catch
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                GlobalVariable1.EndProgressBar()
            End If

            ' The opening columns are kept only when Chk_ShowOpBal is ticked. Otherwise the header
            ' row is scanned right to left from column 20 and any column titled Op_Debit or
            ' Op_Credit is deleted. Scanning right to left means a deletion only shifts columns
            ' already examined. With the layout above, y=4 deletes D and y=3 deletes C, leaving
            ' Cb_Debit and Cb_Credit at C and D.
            If Chk_ShowOpBal.Checked = True Then
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    Dim y As Integer
                    y = 20

                    Do While (y >= 1)

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Op_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Op_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                        y = y - 1

                    Loop

                Catch ex As Exception

                End Try
            End If

            ' The closing columns are searched by header text rather than fixed numbers because
            ' the opening pruning may already have moved them left. With both pairs removed, only
            ' Name, Parent and Primary_Group remain.
            If Chk_ShowClBal.Checked = True Then
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    Dim y As Integer
                    y = 20


                    Do While (y >= 1)

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Cb_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Cb_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                        y = y - 1

                    Loop


                Catch ex As Exception

                End Try
            End If

            Globals.ThisAddIn.Application.Cells(1, 1).Select
        Catch ex As Exception
            ' State 1 is ADO's open state. The connection is closed here only when a step after
            ' opening it threw before the branch closed and cleared it.
            If cn IsNot Nothing AndAlso cn.State = 1 Then cn.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try

            ' Moves the Primary_Group column, found by its header, in front of C, so the final
            ' order is Name, Parent, Primary_Group, then the debit and credit columns kept.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(1).Find(What:="Primary_Group", LookAt:=Excel.XlLookAt.xlWhole).EntireColumn.Select()

            ' If no header matches, Find returns Nothing, the Select call throws and the empty
            ' Catch leaves the columns as they are. Inserting the cut column at C shifts the
            ' debit/credit columns one place right.
            Globals.ThisAddIn.Application.Selection.Cut
            Globals.ThisAddIn.Application.Columns("C:C").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)

            Globals.ThisAddIn.Application.Range("A2").Select

        Catch

        End Try
        'TCAAT Activity log code
        GlobalVariable1.GFName = "Specific Ledger"
        ' The activity-log entry is built here. Each radio choice sets PeriodType and a condition
        ' text; the parent choice records each ticked group as $Parent ="X", the other two as
        ' $Name ="X".
        Try
            Dim ConditionToDisplay As String = Nothing
            Dim PeriodType As String = Nothing
            If Rb_Parent.Checked = True Then
                PeriodType = "Parent"
                Try

                    With Chk_Grpledger
                        For GetCondToDisp = 0 To .CheckedItems.Count - 1
                            ConditionToDisplay = ConditionToDisplay & "$Parent =" + Chr(34) + .CheckedItems.Item(GetCondToDisp).ToString + Chr(34) & " OR "
                        Next
                    End With

                Catch
                End Try
            End If
            If Rb_Ledger.Checked = True Then
                PeriodType = "Ledger"
                Try

                    With Chk_SelectLedger
                        For GetCondToDisp = 0 To .CheckedItems.Count - 1
                            ConditionToDisplay = ConditionToDisplay & "$Name =" + Chr(34) + .CheckedItems.Item(GetCondToDisp).ToString + Chr(34) & " OR "
                        Next
                    End With

                Catch
                End Try
            End If
            If Rb_Containing.Checked = True Then
                PeriodType = "Containing"
                Try

                    With Chk_Containing
                        For GetCondToDisp = 0 To .CheckedItems.Count - 1
                            ConditionToDisplay = ConditionToDisplay & "$Name =" + Chr(34) + .CheckedItems.Item(GetCondToDisp).ToString + Chr(34) & " OR "
                        Next
                    End With

                Catch
                End Try
            End If

            Dim IncrementType As String = Nothing
            ' IncrementType lists the ticked output options, for example "Opening Balance,Closing
            ' Balance" once the trailing comma is trimmed. With none ticked it stays Nothing;
            ' TrimEnd then throws and the empty Catch keeps it Nothing.
            If Chk_ShowOpBal.Checked Then
                IncrementType = IncrementType & "Opening Balance,"
            End If

            If Chk_ShowClBal.Checked Then
                IncrementType = IncrementType & "Closing Balance,"
            End If

            If Chk_ShowTrans.Checked Then
                IncrementType = IncrementType & "Transactions,"
            End If

            Try
                IncrementType = IncrementType.TrimEnd(",")
            Catch ex As Exception

            End Try
            ' The same trailing " OR " strip is used as for the query. If no item was ticked,
            ' ConditionToDisplay is Nothing, this line throws, and the surrounding Catch skips the
            ' whole log entry.
            ConditionToDisplay = ConditionToDisplay.TrimEnd(" ")
            ConditionToDisplay = ConditionToDisplay.TrimEnd("R")
            ConditionToDisplay = ConditionToDisplay.TrimEnd("O")
            GlobalVariable1.GetCompanyName()

            ' After the OR trimming, any trailing comma is also removed from the logged condition.
            ConditionToDisplay = ConditionToDisplay.TrimEnd(",")


            ' The shared log fields are cleared, then filled, and only then is
            ' TCAAT_AddTo_Table(1) called, so the fields must all be set before that call.
            GlobalVariable1.EmptyAuditLogVariables()
            GlobalVariable1.GFName = "Specific Ledger"
            GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
            GlobalVariable1.ALgReCondtoDisp = ConditionToDisplay
            GlobalVariable1.ALgRePeriodType = PeriodType
            GlobalVariable1.ALgReIncrVal = IncrementType
            Try
                ' Each workbook property is read in its own Try, so a failure on one leaves that
                ' field as cleared while the others are still filled.
                GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch
            End Try
            Try
                GlobalVariable1.ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Catch
            End Try
            Try
                GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch
            End Try
            GlobalVariable1.ALgReintFld = "Specific Ledger"
            GlobalVariable1.TCAAT_AddTo_Table(1)
        Catch
        End Try
        'log code ends
        Globals.ThisAddIn.Application.DisplayAlerts = True
        ' These restores run on the normal path; the outer Catch above restores both itself before
        ' its Exit Sub.
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
