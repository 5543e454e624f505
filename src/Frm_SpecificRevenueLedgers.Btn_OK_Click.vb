' Builds an Excel worksheet of ledger balances read over ODBC, for the names checked in the list
' that matches whichever of three radio buttons is checked. Each branch joins the checked names
' into an OR filter on $Name and opens an ADO connection through a DSN chosen by process bitness.
' It then loads the recordset into a new sheet through a QueryTable, splits each signed opening
' and closing balance into debit and credit columns, and formats the sheet. Afterwards two
' checkboxes decide whether those column pairs are removed from the active sheet, and
' Primary_Group is moved to column C. Excel alerts and screen updating stay off for the run and
' are restored on each early exit and at the end.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_SpecificRevenueLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when OK is clicked. Each radio-button branch that is checked builds its own sheet and
    ''' closes the form. The balance-column removal and the Primary_Group move after the branches
    ''' then act on whichever sheet is active at that point, because closing the form does not stop
    ''' this method.
    ''' </summary>
    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Dim connection As Object
        Dim selectFields As String
        Dim whereClause As String
        Dim tableName As String
        Dim ledgerConnection As Object
        Dim recordset As Object
        Dim queryTable As QueryTable

        Dim rowIndex As Integer
        Dim itemIndex As Integer
        Dim rowCount As Integer
        Dim colCount As Integer

        ' Alerts are off so Excel raises no prompts while sheets and columns change, and screen
        ' updating is off so building the sheet causes no repaints. Both settings are turned back
        ' on at the end and on each path that leaves early.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' These start as Nothing. The loops below append to whereClause, and VB string
            ' concatenation treats Nothing as empty, so Nothing & "x" gives "x".
            selectFields = Nothing
            whereClause = Nothing
            tableName = Nothing

            ' Column list for the query, with the source fields named by a $ prefix. The four
            ' quoted single spaces are placeholder columns that reserve room for the debit and
            ' credit split. Fetched order: A Name, B Parent, C opening balance, D and E blanks, F
            ' closing balance, G and H blanks, I Primary_Group.
            selectFields = "$Name as [Name], $Parent as [Parent],$OpeningBalance,' ' as Opening_Debit,' ' as Opening_Credit, $_ClosingBalance,' ' as Closing_Debit, ' ' as Closing_Credit,$_PrimaryGroup as [Primary_Group]"

            ' Parent mode builds its filter from the items checked in Chk_Grpledger and writes to
            ' a sheet named Spec_Revn_Led_Parent.
            If Rb_Parent.Checked = True Then

                For itemIndex = 0 To Chk_Grpledger.CheckedItems.Count - 1
                    ' Each checked item's text is wrapped in double quotes (the doubled quotes in
                    ' the literal) and followed by OR. The text goes into the query exactly as it
                    ' appears in the list.
                    whereClause = whereClause & "$Name =""" & Chk_Grpledger.CheckedItems(itemIndex).ToString & """ OR "

                Next
                ' Strips the trailing " OR " one character at a time, in this order, so `$Name
                ' ="A" OR $Name ="B" OR ` becomes `$Name ="A" OR $Name ="B" `. Each TrimEnd
                ' removes every trailing copy of its character, which is harmless here because the
                ' clause then ends in a closing quote. With nothing checked, whereClause is still
                ' Nothing and TrimEnd throws. The outer Catch then reports the error and leaves the
                ' method, with no new sheet.
                whereClause = whereClause.TrimEnd(" "c)
                whereClause = whereClause.TrimEnd("R"c)
                whereClause = whereClause.TrimEnd("O"c)
                ' All three modes query the same table; they differ only in which list feeds the
                ' filter and in the sheet name.
                tableName = "ListofAllLedgers"

                ' EndProgressBar is called on the connect and query failure paths below and again
                ' once the sheet is built.
                GlobalVariable1.STartProgressBar()

                connection = Nothing
                recordset = Nothing


                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN is
                    ' therefore chosen to match the running process, because a 32-bit ODBC DSN
                    ' cannot be opened from a 64-bit process and the reverse also fails.
                    If (IntPtr.Size = 4) Then
                        connection = CreateObject("ADODB.Connection")
                        connection.Open("DSN=TallyODBC_9000;")


                    ElseIf (IntPtr.Size = 8) Then
                        connection = CreateObject("ADODB.Connection")
                        connection.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception
                    ' Any failure to open is reported with the same message as a failed query.
                    ' Screen updating and alerts are restored here because Exit Sub skips the
                    ' restore at the end of the method.
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub


                End Try

                rowIndex = 1

                Try
                    ' ADO constants: CursorLocation 3 is adUseClient, cursor type 1 is
                    ' adOpenKeyset and lock type 3 is adLockOptimistic.
                    recordset = CreateObject("ADODB.Recordset")
                    recordset.CursorLocation = 3 ' adUseClient 
                    ' The query reads as Select <fields> from ListofAllLedgers where <filter>. A
                    ' driver error or a malformed filter falls into the Catch below, which reports
                    ' it with the same message as a closed source.
                    recordset.Open("Select " & selectFields & " from  " & tableName & " where " & whereClause & " ", connection, 1, 3)
                    Try
                        ' Errors from this shared helper are swallowed so that a failure there is
                        ' not treated as a failed query by the outer Catch.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The connection is closed here because Exit Sub leaves before the close that
                    ' normally follows the refresh.
                    connection.Close()
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

                ' Sheets.Add inserts a new sheet and makes it active. The ActiveSheet calls below
                ' rely on it staying the active sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' Renaming throws when a sheet with this name already exists, for example on a
                    ' second run in the same workbook. The fallback appends the current
                    ' millisecond (0 to 999), giving a name such as Spec_Revn_Led_Parent_437.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Spec_Revn_Led_Parent"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Spec_Revn_Led_Parent_" & Now.Millisecond
                End Try

                Try
                    ' Errors from this shared helper are ignored, so the load goes ahead whatever
                    ' it does.
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                ' The recordset itself is the QueryTable's source, placed at A1 of the active
                ' sheet, which is found by its index in Worksheets. Row 1 receives the field names
                ' and the records follow from row 2.
                queryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                ' A fresh DataSet is stored in the shared field before the refresh; this method
                ' does not fill it.
                GlobalVariable1.cDs = New DataSet
                Try
                    ' Refresh writes the rows into the sheet. The Finally closes the connection
                    ' whether or not Refresh succeeds. An error from Refresh then goes on to the
                    ' method's outer Catch.
                    queryTable.Refresh()
                Finally
                    connection.Close()
                    connection = Nothing
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selects from A1 to the last filled cell of row 1 and removes any $ from
                    ' those header cells.
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' The headers are then set outright in the order of selectFields, which also
                    ' names the four placeholder columns D, E, G and H.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Op_Debit"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Op_Credit"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Cb_Debit"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Cb_Credit"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Primary_Group"

                    ' Because the data starts at A1, the used-range row count equals the last data
                    ' row. A result with only the header row gives 1, and then the loop below does
                    ' not run.
                    rowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                    colCount = Globals.ThisAddIn.Application.ActiveSheet.usedRange.columns.count

                    For rowIndex = 2 To rowCount


                        Try
                            ' Column C holds the signed opening balance. A positive value is
                            ' copied to E (Op_Credit) and D is set to 0. Zero or a negative value
                            ' goes to D (Op_Debit) as its absolute value and E is set to 0.
                            ' Example: 1500 gives D=0, E=1500; -2500 gives D=2500, E=0; 0 gives
                            ' D=0, E=0.
                            If Globals.ThisAddIn.Application.Cells(rowIndex, 3).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(rowIndex, 5).value() = Globals.ThisAddIn.Application.Cells(rowIndex, 3).value
                                Globals.ThisAddIn.Application.Cells(rowIndex, 4).value() = 0

                            Else
                                Globals.ThisAddIn.Application.Cells(rowIndex, 5).value() = 0
                                Globals.ThisAddIn.Application.Cells(rowIndex, 4).value() = Math.Abs(Globals.ThisAddIn.Application.Cells(rowIndex, 3).value)
                            End If
                        Catch ex As Exception

                        End Try


                        Try
                            ' Same split for the closing balance in F, into H (Cb_Credit) and G
                            ' (Cb_Debit). Each half has its own Try, so an error in the opening
                            ' split does not stop the closing split for the same row.
                            If Globals.ThisAddIn.Application.Cells(rowIndex, 6).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(rowIndex, 8).value() = Globals.ThisAddIn.Application.Cells(rowIndex, 6).value
                                Globals.ThisAddIn.Application.Cells(rowIndex, 7).value() = 0
                            Else
                                Globals.ThisAddIn.Application.Cells(rowIndex, 8).value() = 0
                                Globals.ThisAddIn.Application.Cells(rowIndex, 7).value() = Math.Abs(Globals.ThisAddIn.Application.Cells(rowIndex, 6).value)

                            End If
                        Catch ex As Exception

                        End Try

                    Next

                    ' F is deleted before C because deleting C first would shift the closing
                    ' balance to E, leaving Cb_Debit in column 6. After both deletions the layout
                    ' is A Name, B Parent, C Op_Debit, D Op_Credit, E Cb_Debit, F Cb_Credit, G
                    ' Primary_Group.
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.delete()
                    Globals.ThisAddIn.Application.Cells(1, 3).entirecolumn.delete()


                    ' Sets the sheet tab colour by Excel palette index.
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ' The whole used range is first aligned top-left. Row 1 and columns C to F are
                    ' then given their own alignment below.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' FreezePanes freezes the rows above the selection, so selecting row 2 keeps
                    ' the header row fixed while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' Fits the columns again after row 1 is made bold, because bold headers can be
                    ' wider than the first fit allowed.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        ' C2:F2, widened to whole columns, covers the four debit and credit
                        ' columns. They are right-aligned here and given the Comma number style
                        ' next.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:F").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter started from A1 applies to the contiguous block of cells
                            ' around it, which here is the whole table.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try


                        Try
                            ' Errors from these two shared helpers are ignored, so the built sheet
                            ' is kept even if they fail.
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()

                        Catch ex As Exception
                        End Try

                        GlobalVariable1.FreezeHeaderRow()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        ' The form closes here, but the method keeps running and the steps after
                        ' the branches still act on this sheet.
                        Me.Close()

                    Catch ex As Exception
                    End Try

                    ' Reached whether or not the inner formatting Try failed.
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception

                    ' Catches a failure in the header or split steps. The sheet stays as far as it
                    ' got, and alerts are turned back on.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try

                GlobalVariable1.EndProgressBar()
            End If

            ' Ledger mode runs the same steps as parent mode. It filters on the items checked in
            ' Chk_SelectLedger and writes to a sheet named Spec_Revn_Ledgers.
            If Rb_Ledger.Checked = True Then

                For itemIndex = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                    whereClause = whereClause & "$Name =""" & Chk_SelectLedger.CheckedItems(itemIndex).ToString & """ OR "

                Next
                ' Same trailing-OR trim as in parent mode; an error here goes to the method's
                ' outer Catch.
                whereClause = whereClause.TrimEnd(" "c)
                whereClause = whereClause.TrimEnd("R"c)
                whereClause = whereClause.TrimEnd("O"c)
                tableName = "ListofAllLedgers"

                GlobalVariable1.STartProgressBar()

                ledgerConnection = Nothing
                recordset = Nothing


                ' This branch opens ledgerConnection, which the method's outer Catch closes if it
                ' is still open.
                Try
                    If (IntPtr.Size = 4) Then
                        ledgerConnection = CreateObject("ADODB.Connection")
                        ledgerConnection.Open("DSN=TallyODBC_9000;")


                    ElseIf (IntPtr.Size = 8) Then
                        ledgerConnection = CreateObject("ADODB.Connection")
                        ledgerConnection.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub


                End Try

                rowIndex = 1

                Try
                    recordset = CreateObject("ADODB.Recordset")
                    recordset.CursorLocation = 3 ' adUseClient 
                    ' Same query shape and ADO options as in parent mode.
                    recordset.Open("Select " & selectFields & " from  " & tableName & " where " & whereClause & " ", ledgerConnection, 1, 3)
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ledgerConnection.Close()
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' Same rename fallback as in parent mode, with a millisecond suffix when the
                    ' name is taken.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Spec_Revn_Ledgers"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Spec_Revn_Ledgers_" & Now.Millisecond
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try


                queryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                GlobalVariable1.cDs = New DataSet
                ' Refresh has no Finally here. If it throws, control jumps to the outer Catch,
                ' which closes ledgerConnection when its State is 1 (adStateOpen).
                queryTable.Refresh()


                ledgerConnection.Close()
                ledgerConnection = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Op_Debit"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Op_Credit"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Cb_Debit"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Cb_Credit"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Primary_Group"

                    rowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                    colCount = Globals.ThisAddIn.Application.ActiveSheet.usedRange.columns.count

                    ' Same debit and credit split as in parent mode. For example, an opening
                    ' balance of -800 in C gives Op_Debit 800 and Op_Credit 0.
                    For rowIndex = 2 To rowCount


                        Try
                            If Globals.ThisAddIn.Application.Cells(rowIndex, 3).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(rowIndex, 5).value() = Globals.ThisAddIn.Application.Cells(rowIndex, 3).value
                                Globals.ThisAddIn.Application.Cells(rowIndex, 4).value() = 0

                            Else
                                Globals.ThisAddIn.Application.Cells(rowIndex, 5).value() = 0
                                Globals.ThisAddIn.Application.Cells(rowIndex, 4).value() = Math.Abs(Globals.ThisAddIn.Application.Cells(rowIndex, 3).value)
                            End If
                        Catch ex As Exception

                        End Try


                        Try
                            If Globals.ThisAddIn.Application.Cells(rowIndex, 6).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(rowIndex, 8).value() = Globals.ThisAddIn.Application.Cells(rowIndex, 6).value
                                Globals.ThisAddIn.Application.Cells(rowIndex, 7).value() = 0
                            Else
                                Globals.ThisAddIn.Application.Cells(rowIndex, 8).value() = 0
                                Globals.ThisAddIn.Application.Cells(rowIndex, 7).value() = Math.Abs(Globals.ThisAddIn.Application.Cells(rowIndex, 6).value)

                            End If
                        Catch ex As Exception

                        End Try

                    Next

                    ' F is deleted before C for the same reason as in parent mode, giving the same
                    ' final layout.
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.delete()
                    Globals.ThisAddIn.Application.Cells(1, 3).entirecolumn.delete()


                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:F").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try


                        Try
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()

                        Catch ex As Exception
                        End Try

                        GlobalVariable1.FreezeHeaderRow()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        ' Closes the form; the steps after the branches still run on this sheet.
                        Me.Close()

                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception

                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try

                GlobalVariable1.EndProgressBar()
            End If
            ' Containing mode takes its names from Chk_Containing. Each name is matched with = on
            ' $Name, the same test as in the other modes, and the result goes to a sheet named
            ' Spec_Revn_Led_Contains.
            If Rb_Containing.Checked = True Then

                For itemIndex = 0 To Chk_Containing.CheckedItems.Count - 1
                    whereClause = whereClause & "$Name =""" & Chk_Containing.CheckedItems(itemIndex).ToString & """ OR "

                Next
                whereClause = whereClause.TrimEnd(" "c)
                whereClause = whereClause.TrimEnd("R"c)
                whereClause = whereClause.TrimEnd("O"c)
                tableName = "ListofAllLedgers"

                GlobalVariable1.STartProgressBar()

                ledgerConnection = Nothing
                recordset = Nothing


                Try
                    If (IntPtr.Size = 4) Then
                        ledgerConnection = CreateObject("ADODB.Connection")
                        ledgerConnection.Open("DSN=TallyODBC_9000;")


                    ElseIf (IntPtr.Size = 8) Then
                        ledgerConnection = CreateObject("ADODB.Connection")
                        ledgerConnection.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub


                End Try

                rowIndex = 1

                Try
                    recordset = CreateObject("ADODB.Recordset")
                    recordset.CursorLocation = 3 ' adUseClient 
                    ' Same query as in the other modes, run on ledgerConnection.
                    recordset.Open("Select " & selectFields & " from  " & tableName & " where " & whereClause & " ", ledgerConnection, 1, 3)
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ledgerConnection.Close()
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Spec_Revn_Led_Contains"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Spec_Revn_Led_Contains_" & Now.Millisecond
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try


                queryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                GlobalVariable1.cDs = New DataSet
                ' As in ledger mode, a failed Refresh goes straight to the outer Catch, which
                ' closes the open connection.
                queryTable.Refresh()


                ledgerConnection.Close()
                ledgerConnection = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Op_Debit"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Op_Credit"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Cb_Debit"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Cb_Credit"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Primary_Group"

                    rowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                    colCount = Globals.ThisAddIn.Application.ActiveSheet.usedRange.columns.count

                    For rowIndex = 2 To rowCount


                        Try
                            If Globals.ThisAddIn.Application.Cells(rowIndex, 3).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(rowIndex, 5).value() = Globals.ThisAddIn.Application.Cells(rowIndex, 3).value
                                Globals.ThisAddIn.Application.Cells(rowIndex, 4).value() = 0

                            Else
                                Globals.ThisAddIn.Application.Cells(rowIndex, 5).value() = 0
                                Globals.ThisAddIn.Application.Cells(rowIndex, 4).value() = Math.Abs(Globals.ThisAddIn.Application.Cells(rowIndex, 3).value)
                            End If
                        Catch ex As Exception

                        End Try


                        Try
                            If Globals.ThisAddIn.Application.Cells(rowIndex, 6).value > 0 Then
                                Globals.ThisAddIn.Application.Cells(rowIndex, 8).value() = Globals.ThisAddIn.Application.Cells(rowIndex, 6).value
                                Globals.ThisAddIn.Application.Cells(rowIndex, 7).value() = 0
                            Else
                                Globals.ThisAddIn.Application.Cells(rowIndex, 8).value() = 0
                                Globals.ThisAddIn.Application.Cells(rowIndex, 7).value() = Math.Abs(Globals.ThisAddIn.Application.Cells(rowIndex, 6).value)

                            End If
                        Catch ex As Exception

                        End Try

                    Next

                    ' F is deleted before C so that the column indexes stay valid, as in the other
                    ' modes.
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.delete()
                    Globals.ThisAddIn.Application.Cells(1, 3).entirecolumn.delete()


                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:F").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try


                        Try
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()

                        Catch ex As Exception
                        End Try

                        GlobalVariable1.FreezeHeaderRow()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        ' Closes the form; the removal and move steps below still apply to this
                        ' sheet.
                        Me.Close()

                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception

                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try

                GlobalVariable1.EndProgressBar()
            End If
            ''delete likes or show op balance
            If Chk_ShowOpBal.Checked = True Then
            Else
                ' Runs when opening balances are not to be shown, on whichever sheet is active.
                ' Row 1 is scanned from column T (20) back to A for Op_Debit and Op_Credit, and
                ' each match is deleted. Scanning right to left means a deletion only shifts
                ' columns already scanned. Example with the layout above: D (Op_Credit) is deleted
                ' first, then C (Op_Debit), leaving Cb_Debit in C, Cb_Credit in D and
                ' Primary_Group in E.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()


                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For opColIndex As Integer = 20 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, opColIndex).Value = "Op_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(opColIndex).Select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, opColIndex).Value = "Op_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(opColIndex).Select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            If Chk_ShowClBal.Checked = True Then

            Else
                ' Same right-to-left scan for Cb_Debit and Cb_Credit. If only these are removed, E
                ' and F go and Primary_Group ends in E. If the opening pair was already removed, C
                ' and D go and Primary_Group ends in C.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For clColIndex As Integer = 20 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, clColIndex).Value = "Cb_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(clColIndex).Select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, clColIndex).Value = "Cb_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(clColIndex).Select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    Next
                Catch ex As Exception

                End Try

            End If
            ' Leaves A1 selected on the active sheet.
            Globals.ThisAddIn.Application.Cells(1, 1).Select()
        Catch ex As Exception
            ' Errors not handled inside a branch end up here, such as a filter that is still
            ' Nothing or a failed Refresh. ledgerConnection is closed if its State is 1 (open).
            ' The exception's own message is shown, and Exit Sub skips the Primary_Group move.
            If ledgerConnection IsNot Nothing AndAlso ledgerConnection.State = 1 Then ledgerConnection.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End Try
        Try
            ' Primary_Group is in G only when both balance pairs are kept. With one pair deleted
            ' it sits in E, and with both deleted in C. The column is found by its header, and
            ' this step is skipped when the main block failed.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(1).Find(What:="Primary_Group", LookAt:=XlLookAt.xlWhole).EntireColumn.Select()
            ' Cut followed by Insert with xlToRight puts Primary_Group into C and shifts the
            ' columns from C onward one place right. Example with both pairs kept: G moves to C,
            ' and the four balance columns go from C:F to D:G. If no header matches, Find returns
            ' Nothing, the chained call throws, and the empty Catch skips the move.
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.Columns("C:C").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
            Globals.ThisAddIn.Application.Range("A2").Select()
        Catch ex As Exception
        End Try

        ' Final restore on the normal path. The early-exit paths above restore these settings
        ' themselves before leaving.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
