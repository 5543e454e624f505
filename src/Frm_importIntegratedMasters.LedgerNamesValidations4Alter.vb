' Splits the rows of the worksheet named by CurrentShtName into those whose column A name is found
' among the company's masters and those that are not. The company's masters are read over an ODBC
' data source. It first backs up the input sheet as a _Org copy. It then loads the company's Name
' and Parent pairs into a temporary list sheet through an ADO recordset and a QueryTable, and
' writes a VLOOKUP result into a new column C of the input sheet, frozen as values. Three copies
' of the sheet become _Existing, _Altered and _NotExisting through AutoFilter-and-delete passes on
' that column. If every name is found, a message is shown and the input sheet is kept; otherwise
' the input sheet is replaced by its _Org backup before the workbook is saved.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports System.Management
Imports System.Math
Imports System.Security.Cryptography
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Net.Sockets

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects a sheet named CurrentShtName with headings in row 1 and names in column A from row
    ''' 2. Column A is the lookup key, and the comparison column is always written at C. Reads
    ''' CurrentShtName and chkl_Masters, and sets ListOfLedgersShtName,
    ''' ExistingGroupsOfLedgers_Status and LedgerAlreadyExist_Status for use elsewhere.
    ''' </summary>
    Private Sub LedgerNamesValidations4Alter()
        Try
            ' Alerts are turned off so the sheet deletions below run without Excel's confirmation
            ' prompt, and screen updating is off while the many Select calls run.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim LastRow1 As Integer
            Dim LastRow1AlphabetColumn As String
            Dim booklastcolumn
            ' Sheets left from an earlier run are removed first, because their names are reused
            ' for new copies and renaming a sheet to a name already in use fails. Each delete has
            ' its own empty Catch, so a missing sheet is simply skipped.
            Try
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Org").Delete()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Existing").Delete()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_NotExisting").Delete()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Altered").Delete()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Copy").Delete()
            Catch ex As Exception

            End Try

            ' Copying with Before places the copy in front of the active sheet, which is the input
            ' sheet just selected. The copy becomes active and is renamed _Org, an untouched
            ' backup that FinalizeSheets may restore under the original name.
            Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Select()
            Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Copy(Before:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name()))
            Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName & "_Org"

            Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Select()
            LastRow1 = 0
            Dim cnADO
            Dim rsADO

            Try

                Try
                    ' IntPtr.Size shows whether the process is 32-bit (4) or 64-bit (8), and a
                    ' different DSN is opened for each. If opening fails, the progress bar is
                    ' ended, a message is shown and the method returns with only the _Org backup
                    ' made.
                    If IntPtr.Size = 4 Then
                        cnADO = CreateObject("ADODB.Connection")
                        cnADO.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then

                        cnADO = CreateObject("ADODB.Connection")
                        cnADO.Open("DSN=TallyODBC64_9000;")

                    End If
                Catch Ex As Exception
                    Call GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try

                    ' HttpReplace is called after each ADO step with any error ignored, so a
                    ' failure there never stops the import.
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                Dim cModeRecord As Integer
                cModeRecord = 1

                Try
                    ' CursorLocation 3 is ADO's client-side cursor, and the Open arguments 1 and 3
                    ' are a keyset cursor and optimistic locking. The query is picked by sheet
                    ' name: each of the five names reads Name and Parent from its own collection,
                    ' and for any other name no query is opened.
                    rsADO = CreateObject("ADODB.Recordset")
                    rsADO.CursorLocation = 3
                    If CurrentShtName = "Groups" Then
                        rsADO.Open("Select $Name as [Name], $Parent as [Parent] From  Groups", cnADO, 1, 3)
                    ElseIf CurrentShtName = "Ledgers" Then
                        rsADO.Open("Select $Name as [Name], $Parent as [Parent] From  ListofAllLedgers", cnADO, 1, 3)
                    ElseIf CurrentShtName = "Voucher_Types" Then
                        rsADO.Open("Select $Name as [Name], $Parent as [Parent] From  VoucherType", cnADO, 1, 3)
                    ElseIf CurrentShtName = "CostCategory" Then
                        rsADO.Open("Select $Name as [Name], $Parent as [Parent] From  CostCategory", cnADO, 1, 3)
                    ElseIf CurrentShtName = "CostCentre" Then
                        rsADO.Open("Select $Name as [Name], $Parent as [Parent] From  CostCentreBreakup", cnADO, 1, 3)
                    End If

                    Try

                        Call GlobalVariable1.HttpReplace()

                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' A failed query closes the connection, ends the progress bar, shows the same
                    ' message as a failed connection and returns.
                    Try
                        cnADO.Close()
                    Catch ex1 As Exception

                    End Try
                    Call GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try

                    Call GlobalVariable1.HttpReplace()

                Catch ex As Exception

                End Try

                ' Sheets.Add makes the new sheet active, so the ActiveSheet calls that follow all
                ' act on the list sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                ' If renaming to "Listof" plus the sheet name fails, for example because that name
                ' is taken, the current second of the clock is appended instead, as in
                ' ListofLedgers_37. ListOfLedgersShtName keeps whichever name was set, because the
                ' VLOOKUP formulas and the final deletion refer to it.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Listof" & CurrentShtName & ""
                    ListOfLedgersShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Listof" & CurrentShtName & "_" & Now.Second
                    ListOfLedgersShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try
                Try
                    Call GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' The QueryTable takes the open recordset as its source and writes it from A1 of
                ' the list sheet; Refresh pulls the rows, with field names in row 1. The recordset
                ' and connection are closed only after Refresh has copied the data into the sheet.
                Dim r As Microsoft.Office.Interop.Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsADO, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New System.Data.DataSet

                r.Refresh()

                rsADO.Close()
                rsADO = Nothing
                cnADO.Close()
                cnADO = Nothing

                Try

                    ' LastRow1 counts the used rows of the list sheet, header included, so the
                    ' lookup range R2C1:R{LastRow1}C2 covers exactly the data rows. Example: 50
                    ' masters plus the header give LastRow1 = 51 and a range over rows 2 to 51.
                    LastRow1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    ' Selects row 1 from A1 to its last filled cell and strips any $ from the
                    ' headings. A1 and B1 are then set to Name and Parent whatever the driver
                    ' returned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                Catch ex As Exception
                    ' A failure while tidying the headings only ends the progress bar and turns
                    ' alerts back on; the method carries on with the list as loaded.
                    Call GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                Call GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                ' Any other failure during the load closes whichever ADO objects exist. Each close
                ' has its own Try, since either object may be unset or already closed. The error
                ' text is then shown and the method returns.
                Try
                    rsADO.Close()
                Catch ex1 As Exception

                End Try
                Try
                    cnADO.Close()
                Catch ex1 As Exception

                End Try
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            LastRow1AlphabetColumn = Nothing
            Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Select()

            ' Despite its name, booklastcolumn holds the used row count of the input sheet, header
            ' included. It bounds the fill, the row selections and the filter ranges below.
            ' Inserting at C shifts the input's own column C and everything to its right one place
            ' right, so none of that data is overwritten.
            booklastcolumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").select()


            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Comparison"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").select()

            ' RC[-2] is column A of the same row. The lookup searches column A of the list sheet
            ' for an exact match (last argument 0) and returns the name itself, or #N/A when the
            ' company has no such master. As with any VLOOKUP, the match ignores letter case.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & ListOfLedgersShtName & "!R2C1:R" & LastRow1 & "C2,1,0)"


            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' The formula in C2 is filled down to the last used row, and the column is then copied
            ' and pasted over itself as values. After that the results no longer depend on the
            ' list sheet, which is deleted later. Example: 120 used rows fill C2:C120.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & booklastcolumn & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & booklastcolumn & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.range("A1").Select()

            Try
                ' ############### filter LedgerName Found ###############'
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                ' Find returns Nothing when no cell in column C holds #N/A, and calling Select on
                ' Nothing throws, so the Catch below is the path where every name was found. When
                ' a #N/A is found, the status is cleared and processing goes on to build the three
                ' result sheets.
                Globals.ThisAddIn.Application.Selection.Find(What:="#N/A", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                ExistingGroupsOfLedgers_Status = ""
            Catch ex As Exception
                ' Every name exists: the status becomes Available and a message for the sheet type
                ' is shown. The comparison column and both helper sheets (_Org and the list) are
                ' then removed, leaving the input sheet as it was.
                ExistingGroupsOfLedgers_Status = "Available"

                If CurrentShtName = "Groups" Then
                    MessageBox.Show("GroupNames are already existing in the Tally Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf CurrentShtName = "Ledgers" Then
                    MessageBox.Show("LedgerNames are already existing in the Tally Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf CurrentShtName = "Voucher_Types" Then
                    MessageBox.Show("VoucherTypes are already existing in the Tally Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf CurrentShtName = "CostCategory" Then
                    MessageBox.Show("CostCategory are already existing in the Tally Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf CurrentShtName = "CostCentre" Then
                    MessageBox.Show("CostCentre are already existing in the Tally Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                Try
                    Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Org").Delete()
                Catch ex1 As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Sheets(ListOfLedgersShtName & "").Delete()
                Catch ex1 As Exception

                End Try

                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Select()


                ' With exactly one master type checked, the loop runs once. If that item is this
                ' sheet, LedgerAlreadyExist_Status becomes True and the method returns without
                ' saving; otherwise the status is emptied. Other counts leave it untouched. Paths
                ' that do not return jump to FinalizeSheets, where the Available status skips the
                ' restore, and the workbook is then saved.
                If chkl_Masters.CheckedItems.Count = 1 Then
                    For i = 0 To chkl_Masters.CheckedItems.Count - 1
                        Dim CurrentLedger As String = chkl_Masters.CheckedItems(i).ToString
                        Select Case CurrentLedger
                            Case CurrentShtName & ""
                                LedgerAlreadyExist_Status = "True"
                                Exit Sub
                            Case Else
                                LedgerAlreadyExist_Status = ""
                        End Select
                    Next
                End If

                GoTo FinalizeSheets
            End Try

            Try
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Select()

                Try
                    ' The used range address, such as $A$1:$F$120 now that column C was inserted,
                    ' is split at the colon and its $ signs removed, giving F120. The result of
                    ' REMOVEALPHA on that is used below as the last column of every filter range.
                    ' If this step fails, the variable stays Nothing.
                    Dim UsedrangeOfLastColumn As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    Dim separatecolums() As String = UsedrangeOfLastColumn.Split(":")
                    separatecolums(1) = separatecolums(1).Replace("$", "")
                    LastRow1AlphabetColumn = separatecolums(1)
                    LastRow1AlphabetColumn = GlobalVariable1.REMOVEALPHA(LastRow1AlphabetColumn)
                Catch ex As Exception

                End Try

                ' Three copies of the input sheet, each carrying the frozen comparison column, are
                ' placed after the input sheet, which is reselected before each copy. They end up
                ' ordered _Altered, _NotExisting, _Existing to the right of it.
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name()))
                Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName & "_Existing"

                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Select()
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name()))
                Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName & "_NotExisting"

                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Select()
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name()))
                Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName & "_Altered"


                ' ############## EXISTING [PASTE ONLY FILTERED LEDGERS]

                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Existing").select
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                ' The selection runs from row 2 to the last used row, so a blank name does not
                ' end the selected block early.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & booklastcolumn & "").Select()


                ' Rows from 2 to the last used row are selected before the filter
                ' is set. Deleting whole rows of a filtered selection removes only the visible
                ' ones. Here the visible rows are the #N/A ones, so this sheet keeps the names
                ' found in the company. Example: last column E and 120 rows give $A$1:$E$120, and
                ' field 3 is the comparison column C.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastRow1AlphabetColumn & "$" & booklastcolumn & "").AutoFilter(Field:=3, Criteria1:="#N/A")
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                '------------------------------------------------------
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' After column C is removed, the used row count is read again. Everything from the
                ' first row below it down to the next filled row, or to the sheet's last row, is
                ' selected with End(xlDown) and deleted, so nothing is left beneath the kept rows.
                Dim lRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Rows("" & lRows + 1 & ":" & lRows + 1 & "").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

                Globals.ThisAddIn.Application.ActiveSheet.range("A1").Select()

                ' ShowAllData throws when no filter is active, so its failure is ignored.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Catch ex2 As Exception

                End Try

                Try
                    ' The sheet counts as empty when A2:C5, the first three columns of the first
                    ' four data rows, are all blank; its contents are then cleared and a note is
                    ' put in A1. Column C here is the input's own column again, since the
                    ' comparison column was deleted.
                    If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A5").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B5").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C5").Value = "" Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Cells().Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Existing Ledgers are not available"
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            Try
                ' ############## ALTERED [PASTE ONLY FILTERED LEDGERS]

                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Altered").Select
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & booklastcolumn & "").Select()

                ' Deleting the visible rows here removes names not found in the company and leaves
                ' those found.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastRow1AlphabetColumn & "$" & booklastcolumn & "").AutoFilter(Field:=3, Criteria1:="#N/A")
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                '------------------------------------------------------
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Dim lRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Rows("" & lRows + 1 & ":" & lRows + 1 & "").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                Globals.ThisAddIn.Application.ActiveSheet.range("A1").Select()

                ' A second pass rebuilds the comparison on the rows that are left, filling only to
                ' lastrow, the used row count after trimming; for example, 30 found names plus the
                ' header give C2:C31. The filter range uses booklastcolumn from the full sheet.
                ' Deleting the #N/A rows again keeps only names the lookup still finds, and the
                ' column is removed afterwards.
                Try
                    Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C1").select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Comparison"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & ListOfLedgersShtName & "!R2C1:R" & LastRow1 & "C2,1,0)"


                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrow & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrow & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.range("A1").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & booklastcolumn & "").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastRow1AlphabetColumn & "$" & booklastcolumn & "").AutoFilter(Field:=3, Criteria1:="#N/A")
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Catch ex2 As Exception

                End Try

                Try
                    ' Same emptiness test as on _Existing, with a note of its own.
                    If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A5").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B5").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C5").Value = "" Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Cells().Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Ledgers are not available to alter"
                    End If
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try

            ' ############## NOTEXISTING [PASTE ONLY FILTERED LEDGERS]
            Try

                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_NotExisting").Select
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & booklastcolumn & "").Select()

                ' Here the filter shows rows whose comparison is anything but #N/A, that is the
                ' found names, so deleting the visible rows leaves only names missing from the
                ' company.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastRow1AlphabetColumn & "$" & booklastcolumn & "").AutoFilter(Field:=3, Criteria1:="<>#N/A", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                '------------------------------------------------------

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Dim lRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Globals.ThisAddIn.Application.ActiveSheet.Rows("" & lRows + 1 & ":" & lRows + 1 & "").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

                Globals.ThisAddIn.Application.ActiveSheet.range("A1").Select()

                ' This second pass mirrors the one on _Altered but again deletes the rows that do
                ' not show #N/A, keeping only names still missing.
                Try
                    Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C1").select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Comparison"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & ListOfLedgersShtName & "!R2C1:R" & LastRow1 & "C2,1,0)"


                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrow & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrow & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.range("A1").Select()

                    ' ############### filter Ledgers Not Found ###############'
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & booklastcolumn & "").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastRow1AlphabetColumn & "$" & booklastcolumn & "").AutoFilter(Field:=3, Criteria1:="<>#N/A", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                    Catch ex2 As Exception

                    End Try

                    Try
                        ' Same emptiness test as the other result sheets, with a note of its own.
                        If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A5").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B5").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C5").Value = "" Then
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Cells().Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Not Existing Ledgers are not available"
                        End If
                    Catch ex2 As Exception

                    End Try

                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try

            Try

                ' Reaching this block means at least one name was missing, so FinalizeSheets will
                ' delete this sheet and put _Org back under its name. The first pass deletes the
                ' found rows; the second recomputes the lookup and deletes the rows showing #N/A.
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & booklastcolumn & "").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastRow1AlphabetColumn & "$" & booklastcolumn & "").AutoFilter(Field:=3, Criteria1:="<>#N/A", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                '------------------------------------------------------

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Dim lRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Globals.ThisAddIn.Application.ActiveSheet.Rows("" & lRows + 1 & ":" & lRows + 1 & "").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

                Globals.ThisAddIn.Application.ActiveSheet.range("A1").Select()

                Try
                    Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C1").select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Comparison"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & ListOfLedgersShtName & "!R2C1:R" & LastRow1 & "C2,1,0)"


                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrow & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrow & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.range("A1").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & booklastcolumn & "").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & LastRow1AlphabetColumn & "$" & booklastcolumn & "").AutoFilter(Field:=3, Criteria1:="#N/A")
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            ' The list sheet is deleted only after every lookup pass above, because their formulas
            ' refer to it; the values pasted earlier no longer need it.
            Try
                Globals.ThisAddIn.Application.Sheets(ListOfLedgersShtName & "").Delete()
            Catch ex As Exception

            End Try
' The all-found path and the normal path meet here.
FinalizeSheets:
            Try
                ' With Available, the input sheet has already lost its comparison column and
                ' stays. Otherwise the input sheet is deleted first and _Org is then renamed to
                ' its name; this order matters because two sheets cannot share a name. Alerts are
                ' off so the delete asks for no confirmation.
                If ExistingGroupsOfLedgers_Status = "Available" Then
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(CurrentShtName & "").Delete()

                    Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Org").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName & ""
                End If
            Catch ex As Exception

            End Try
            ' The workbook is saved on every path that reaches this point, including the all-found
            ' path when the single-check early return was not taken.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        Catch ex As Exception
            ' Any error not caught inside ends the progress bar, turns screen updating back on and
            ' shows the message with an error icon.
            Call GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
