' Cleans the names in column A of the master sheet named by CurrentShtName and pulls that master's
' Name and Parent list from Tally over ODBC into a new sheet. It then splits the rows into names
' already in Tally and names that are not. The sheet is trimmed and cleaned in place, snapshotted
' as CurrentShtName_Org, and given a VLOOKUP comparison column against the fetched list. Matched
' rows are kept on CurrentShtName_Altered and unmatched rows on CurrentShtName_Copy, and the
' snapshot then replaces the working sheet before the workbook is saved. If every name is found, a
' message is shown, the status fields are set and the method returns early. Most steps act on
' Excel's active sheet and selection, so the order of the Select calls matters.
Imports System.Web
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.Data.Odbc

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the clean, fetch, compare and split sequence in one pass. Nearly every step sits in its
    ''' own Try with an empty Catch, so a step that throws is skipped silently and the rest
    ''' continues on whatever sheet is then active.
    ''' </summary>
    Private Sub LedgerNamesValidations4Import()
        Try
            '' ***************** Ledgers Available in Tally Company  *************************************************************************************

            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' Alerts stay off so the sheet deletions below run without confirmation prompts.
            ' Screen updating stays off while the many Select calls run, and it is turned back on
            ' only in the connection, query and fetch failure exits.
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' Later holds the used row count of the fetched Tally list, which becomes the last row
            ' of the VLOOKUP table range.
            Dim Checking As Integer = 0

            ' Column part of the master sheet's used range, filled in before the AutoFilter ranges
            ' are built. It stays Nothing if the address cannot be split.
            Dim EndColumn As String

            ' Read once, after the comparison column exists and before any row is deleted. Every
            ' later filter range and COUNTIF on all three sheets reuses this count, which matches
            ' the copies because they are made from the sheet at that size.
            Dim EndRow As Object

            'Unfiltering the sheet if the previous analysis is filtered option had been applied
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' ShowAllData raises an error when no filter is active, and the empty Catch
                ' absorbs it.
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Catch ex As Exception
            End Try

            Try
                ' The cleanup below works on the active sheet, so the master sheet must be
                ' selected first.
                Globals.ThisAddIn.Application.Sheets(CurrentShtName).Select()

                ' Taken from UsedRange.Rows.Count and used as the last row, which holds only when
                ' the used range starts at row 1.
                Dim Tally_LastRow As Integer

                ''' **********Checking List of Ledgers********************************************************

                Tally_LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count ' Finding Last Row

                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select() ' Inserting Column

                ' Shifting right leaves the names in A and an empty helper column in B, so the
                ' original columns move right by one until B is deleted again.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)

                ' Forces General format so the formula written next is evaluated, even if the
                ' inserted column inherited a Text format from column A.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "General"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select() 'Adding Columns Headers

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Test1"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select() ' Applying TRIM Function to extract Ledgers excess spaces

                ' RC[-1] is column A of the same row, so B2 becomes TRIM(A2), and filling down
                ' gives TRIM(A3), TRIM(A4) and so on.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=TRIM(RC[-1])"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()

                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & Tally_LastRow))

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & Tally_LastRow).Select() ' Pastring as Values if we don't have Spaces in the Ledger Names

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                ' Pasting the values over A2 replaces each name with its trimmed text, so column A
                ' no longer depends on B when B is reused for the next formula.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone,
                                        SkipBlanks:=False, Transpose:=False)

                ' Drops the copy marquee so the next formula entry and paste are not tied to the
                ' old clipboard range.
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select() ' Applying TRIM+CLEAN Formula for Checking the Whether any Non-Printable Characters in the Ledger Names

                ' CLEAN runs on names that are already trimmed, so a space exposed by removing a
                ' control character is kept. For example, "abc " followed by a control character
                ' passes TRIM unchanged and comes out of CLEAN as "abc " with a trailing space.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CLEAN(RC[-1])"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()

                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & Tally_LastRow))

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & Tally_LastRow).Select() ' Pastring as Values if we have Non-Printable Characters in the Ledgers

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone,
                                        SkipBlanks:=False, Transpose:=False)

                Globals.ThisAddIn.Application.CutCopyMode = False

                ' Removing the helper column restores the original column positions, so the
                ' comparison column inserted later lands in C.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()   ' Deleting B Column 

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() ' selecting First Cell

            Catch ex As Exception
            End Try

            '''''''''''''''''''''''' Deleting temp Sheet  ''''''''''''''''''''''''''''''        

            ''' *************Deleting Temp Sheets*****************************************************

            Try
                ' Leftover sheets from an earlier run are removed. Each delete has its own Try so
                ' a missing sheet does not stop the others, and alerts are off, so Excel does not
                ' ask for confirmation.
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Org").Delete()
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

            Globals.ThisAddIn.Application.Sheets(CurrentShtName).Select()

            ' The copy goes before the active sheet, which is the master sheet itself, and the
            ' copy becomes active, so the rename below applies to it. The snapshot holds the
            ' cleaned names and no comparison column.
            Globals.ThisAddIn.Application.Sheets(CurrentShtName).Copy(Before:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))

            Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName & "_Org"

            ' Copy left the snapshot active, so the master sheet has to be reselected before the
            ' fetch and comparison.
            Globals.ThisAddIn.Application.Sheets(CurrentShtName).Select()

            ''' **************End Here**************************************************************************

            Dim adoCn As Object = Nothing
            Dim adoRs As Object = Nothing
            Dim Strsql As String = Nothing
            Dim LastRow As String
            Checking = 0

            Try

                adoCn = Nothing
                adoRs = Nothing

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the matching
                    ' ODBC DSN is opened. For any other size, no connection object is created and
                    ' adoCn stays Nothing.
                    If (System.IntPtr.Size = 4) Then

                        adoCn = CreateObject("ADODB.Connection")
                        adoCn.Open("DSN=TallyODBC_9000;")
                    ElseIf System.IntPtr.Size = 8 Then

                        adoCn = CreateObject("ADODB.Connection")
                        adoCn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    ' A failed Open is reported as Tally not being open. The progress bar is
                    ' closed and screen updating restored before returning, while the _Org
                    ' snapshot made above stays in the workbook.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try


                Try
                    ' Called after opening the connection and again after the query, and any error
                    ' it raises is ignored each time.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                Dim Rowcount As Integer = 1

                Try

                    adoRs = CreateObject("ADODB.Recordset")

                    ' 3 is the ADO client-side cursor (adUseClient). The Open calls below pass 1,
                    ' a keyset cursor, and 3, optimistic locking.
                    adoRs.CursorLocation = 3

                    ' Each of the five supported sheet names maps to one Tally collection, always
                    ' selecting $Name and $Parent under the aliases Name and Parent. Any other
                    ' sheet name leaves the recordset unopened.
                    If CurrentShtName = "Groups" Then

                        adoRs.Open("Select $Name as [Name], $Parent as [Parent] From  Groups", adoCn, 1, 3)

                    ElseIf CurrentShtName = "Ledgers" Then

                        adoRs.Open("Select $Name as [Name], $Parent as [Parent] From  ListofAllLedgers", adoCn, 1, 3)

                    ElseIf CurrentShtName = "Voucher_Types" Then

                        adoRs.Open("Select $Name as [Name], $Parent as [Parent] From  VoucherType", adoCn, 1, 3)

                    ElseIf CurrentShtName = "CostCategory" Then

                        adoRs.Open("Select $Name as [Name], $Parent as [Parent] From  CostCategory", adoCn, 1, 3)

                    ElseIf CurrentShtName = "CostCentre" Then

                        adoRs.Open("Select $Name as [Name], $Parent as [Parent] From  CostCentreBreakup", adoCn, 1, 3)

                    End If

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                '    ''*****************Creating Sheet for Filling Data From SQL Query***************************************************************

                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Sheets.Add made the new sheet active, and it is named Listof plus the master
                    ' sheet name. If that rename throws, for example because the name is taken,
                    ' the current second (0 to 59) is appended instead, as in ListofLedgers_37.
                    ' ListOfLedgersShtName keeps whichever name succeeded, for the VLOOKUP formula
                    ' and the later deletes.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Listof" & (CurrentShtName) & ""

                    ListOfLedgersShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Listof" & (CurrentShtName) & "_" & (Now.Second)
                    ListOfLedgersShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                ' The open recordset is bound as the QueryTable source at A1 of the new sheet.
                ' Refresh then writes the field names into row 1 and the records below them.
                Dim QueryTbl As Microsoft.Office.Interop.Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRs,
                    Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                ''' ''''''''''''''''''''''''END HERE ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                GlobalVariable1.cDs = New DataSet()

                QueryTbl.Refresh()

                ' Once Refresh has written the rows to the sheet, the connection is no longer
                ' needed.
                adoCn.Close()

                adoCn = Nothing

                Try

                    ' Counts the used rows of the list sheet, header included, to give the last
                    ' row of the lookup table. For example, 120 Tally records give 121 rows, so
                    ' the table is R2C1:R121C2.
                    Checking = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    ' Any $ in the header row, from A1 to the last filled cell on the right, is
                    ' removed. Then A1 and B1 are overwritten with Name and Parent regardless.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                                           SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                ''''''''''''''''''''''''''''''''''''''''''''''''
                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' Any other failure in the fetch shows the exception text and returns, leaving
                ' behind whatever sheets were already created.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            '''' ******** End HERE ***************************************************************

            '' *********Checking Ledger Names Existing or Not*******************************************

            EndColumn = Nothing

            Globals.ThisAddIn.Application.Sheets(CurrentShtName).Select()

            EndRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select() ' Inserting Column

            ' Inserting at C, with the format taken from the left, places the comparison in the
            ' third column. That column is field 3 for every AutoFilter below.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select() 'Adding Columns Headers

            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Comparison"

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select() ' Applying VLOOKUP

            ' Exact-match VLOOKUP (last argument 0) of the column-A name against the Name column
            ' in rows 2 to Checking of the list sheet. A match returns the name and a miss returns
            ' #N/A. Example: for ListofLedgers with Checking = 121 the formula is
            ' VLOOKUP(RC[-2],ListofLedgers!R2C1:R121C2,1,0). The sheet name is written unquoted,
            ' so it must be a plain name without spaces.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & ListOfLedgersShtName & "!R2C1:R" & Checking & "C2,1,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()

            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & EndRow & ""))

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & EndRow & "").Select() ' Pasting as Values if we have Non-Printable Characters in the Ledgers

            Globals.ThisAddIn.Application.Selection.Copy()

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()

            ' Pasting values freezes the lookup results. Misses stay as #N/A error values, which
            ' the Find, COUNTIF and AutoFilter steps below look for.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone,
                                           SkipBlanks:=False, Transpose:=False)

            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select() ' Finding Error

                ' Find returns Nothing when no cell in column C holds #N/A, and calling Select on
                ' Nothing throws. The Catch branch is therefore the case where every name is
                ' already in Tally. A found #N/A means at least one name is new, so the status is
                ' cleared.
                Globals.ThisAddIn.Application.Selection.Find(What:="#N/A", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                                           LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                ' Not Existing in Tally
                ExistingGroupsOfLedgers_Status = ""


            Catch ex As Exception
                ' Setting Function Variable for GroupName Exisiting or NOT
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
                ' With nothing new to create, the comparison column, the snapshot and the list
                ' sheet are discarded, and the master sheet is left with its cleaned names.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete() ' Deleting Error Removing Code

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() ' Selecting A1 cell 

                Try


                    Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Org").Delete()

                Catch ex3 As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Sheets(ListOfLedgersShtName).Delete()

                Catch ex4 As Exception
                End Try

                Globals.ThisAddIn.Application.Sheets(CurrentShtName).Select()

                Dim NewCheckSheetValidation As Boolean
                Dim ReadValidationCell As String = Nothing

                Dim ValidationCellValue As String = Nothing

                Dim a, b, c, d As Boolean

                '' Validating Ledger Existing or not in the Tally Date

                If chkl_Masters.CheckedItems.Count = 1 Then

                    ' Runs only when exactly one master is ticked in chkl_Masters, so the loop
                    ' makes a single pass. LedgerAlreadyExist_Status becomes True when that item
                    ' is this sheet, and empty otherwise.
                    For i2 As Integer = 0 To chkl_Masters.CheckedItems.Count - 1

                        Dim Z As String = ""

                        Z = chkl_Masters.CheckedItems.Item(i2).ToString

                        If Z = CurrentShtName Then

                            LedgerAlreadyExist_Status = "True"

                            Exit Sub

                        Else

                            LedgerAlreadyExist_Status = ""

                        End If
                    Next
                End If

                ' This all-found path returns without saving the workbook.
                Exit Sub

            End Try

            ''***************** Existing Code ******************************************************************************************

            Try

                ' From here on, at least one name is missing from Tally. The list sheet is no
                ' longer needed because the lookup results are pasted as values.
                Globals.ThisAddIn.Application.Sheets(ListOfLedgersShtName).Delete()

            Catch ex3 As Exception
            End Try

            Try

                Globals.ThisAddIn.Application.Sheets(CurrentShtName).Select()

                Dim strarray() As String

                Dim ValueString As String

                Try
                    ' UsedRange.Address has the form $A$1:$D$10. Splitting on the colon and
                    ' dropping the $ signs yields D10, which goes through
                    ' GlobalVariable1.REMOVEALPHA and is then used as the column part of the
                    ' filter ranges. A single-cell used range has no colon, so the index throws
                    ' and EndColumn stays Nothing.
                    ValueString = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address ' $A$1:$B$10

                    strarray = ValueString.Split(New Char() {":"c})

                    strarray(1) = strarray(1).Replace("$", "")

                    EndColumn = strarray(1)

                    EndColumn = GlobalVariable1.REMOVEALPHA(EndColumn)

                Catch ex As Exception

                End Try

                ' Both copies are made from the compared master sheet before any filtering. Each
                ' copy lands after the active sheet and is renamed while active: _Altered will
                ' keep the matched names and _Copy the unmatched ones.
                Globals.ThisAddIn.Application.Sheets(CurrentShtName).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))

                Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName & "_Altered"

                Globals.ThisAddIn.Application.Sheets(CurrentShtName).Select()

                Globals.ThisAddIn.Application.Sheets(CurrentShtName).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))

                Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName & "_Copy"

                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Altered").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                ' The rows 2 to EndRow are selected before the filter is applied, so the delete
                ' that follows acts on that block as seen through the filter.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & EndRow & "").Select()

                ' Filtering field 3 on #N/A leaves visible only the rows whose name is not in
                ' Tally. Deleting the selected rows then removes just those visible rows, so
                ' _Altered keeps the names that already exist.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & EndColumn & "$" & EndRow & "").AutoFilter(Field:=3, Criteria1:="#N/A")

                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                ' The comparison column is dropped once the filtering is done.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Dim EndRowAlter As Integer

                EndRowAlter = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                ' Removes every row from just below the last used row down to where End(xlDown)
                ' stops, so nothing below the remaining data is left in the sheet's used range.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("" & (EndRowAlter + 1) & ":" & (EndRowAlter + 1) & "").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try

                    ' Clears the remaining filter state. It throws when nothing is filtered, and
                    ' the Catch absorbs that.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ex As Exception
                End Try

                ' Empty cells A2 to C5 are taken to mean no rows were kept. An empty cell's Value
                ' is Nothing, which equals "" under late binding. In that case the sheet is
                ' cleared and A1 gets a message instead.
                Try
                    '' Checking the Ledgers are Satisfied condition of Tally or not not?

                    If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("B3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("A4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B4").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("C4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A5").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("B5").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C5").Value = "" Then

                        Globals.ThisAddIn.Application.DisplayAlerts = False


                        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Ledgers are not available to alter"

                    End If

                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try


            '' ***************************************************************************************************************************************************************
            ''*****************************Existing Code Ends here ************************************************************************************

            '' Finding Empty Cells after Removing Error Cells

            ''************************Here Creating sheet*******************************************************************************************************************************************************

            ' Checking these ledgers are already created


            ''*********************** Existing Code ********************************************************************

            Try

                ' _Copy still holds every row and the comparison column, because it was copied
                ' before the _Altered filtering.
                Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Copy").Select()

                Dim strarray() As String

                Dim ValueString As String

                Dim EndRowCopy As Integer

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("D" & (EndRow + 1) & "").Select()

                    ' The COUNTIF goes one row below the data in column D and counts #N/A in C2 to
                    ' C{EndRow}. Example: with EndRow = 10 it sits in D11 as
                    ' R[-9]C[-1]:R[-1]C[-1], which is C2:C10.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=COUNTIF(R[-" & (EndRow - 1) & "]C[-1]:R[-1]C[-1],""#N/A"")"

                    Dim Blank As String = Nothing

                    ' The count is read and the helper cell is cleared, so nothing extra is left
                    ' in column D.
                    Blank = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & (EndRow + 1) & "").Value

                    Globals.ThisAddIn.Application.ActiveSheet.Range("D" & (EndRow + 1) & "").Select()

                    Globals.ThisAddIn.Application.Selection.ClearContents

                    ' If the count plus the header row equals EndRow, every data row is #N/A and
                    ' every name is new, so the filter and delete are skipped and all rows stay.
                    ' Example: 9 of 9 rows new gives 9 + 1 = 10 = EndRow.
                    If (CInt(Blank) + 1) = EndRow Then

                        Exit Try

                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & EndRow & "").Select()

                    ' Filtering on <>#N/A shows the rows already in Tally. Deleting them leaves
                    ' only the names that are to be created.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & EndColumn & "$" & EndRow & "").AutoFilter(Field:=3, Criteria1:="<>#N/A", Operator:=XlAutoFilterOperator.xlAnd)

                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                Catch ex As Exception

                End Try

                ' Column C is removed even when the filter step was skipped.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                '' Ledgers are created before Checking

                Try

                    EndRowCopy = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                    Globals.ThisAddIn.Application.ActiveSheet.Rows("" & (EndRowCopy + 1) & ":" & (EndRowCopy + 1) & "").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()

                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                Try

                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ex As Exception
                End Try


                Try
                    '' Checking the Ledgers are Satisfied condition of Tally or not not?

                    If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("B3").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("A4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B4").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("C4").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("A5").Value = "" And
                       Globals.ThisAddIn.Application.ActiveSheet.Range("B5").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C5").Value = "" Then

                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Ledgers are not available to create"

                    End If

                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try

            ''''''''''''''''''''''''''''''''Checking these ledgers are already created**************************************************************************************************************************************************

            Try
                ' The same create-side filtering is applied to the master sheet itself, this time
                ' without the empty-result message.
                Globals.ThisAddIn.Application.Sheets(CurrentShtName).Select()

                Dim strarray() As String

                Dim ValueString As String

                Dim EndRowCopy As Integer

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("D" & (EndRow + 1) & "").Select()

                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=COUNTIF(R[-" & (EndRow - 1) & "]C[-1]:R[-1]C[-1],""#N/A"")"

                    Dim Blank As String = Nothing

                    Blank = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & (EndRow + 1) & "").Value

                    Globals.ThisAddIn.Application.ActiveSheet.Range("D" & (EndRow + 1) & "").Select()

                    Globals.ThisAddIn.Application.Selection.ClearContents

                    If (CInt(Blank) + 1) = EndRow Then

                        Exit Try

                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & EndRow & "").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & EndColumn & "$" & EndRow & "").AutoFilter(Field:=3, Criteria1:="<>#N/A", Operator:=XlAutoFilterOperator.xlAnd)

                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                '' Ledgers are created before Checking

                Try

                    EndRowCopy = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                    Globals.ThisAddIn.Application.ActiveSheet.Rows("" & (EndRowCopy + 1) & ":" & (EndRowCopy + 1) & "").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()

                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                Try

                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ex As Exception
                End Try
            Catch ex As Exception

            End Try


            ''''''''''''''''''''''''''''''''''''''''''''' End of the code here


            '' '''''''''''''''''''''''''''''''''''''''''''' End of Altering Cehck''''''''''''''''''''''''''

            ' Ledgers Creating Checking *****************************************************************************************************************************************

            Try

                ' Reaching this point requires the #N/A search above to have succeeded, and that
                ' search set the status to empty, so the Else branch runs. The filtered master
                ' sheet is deleted, and the _Org snapshot, with cleaned names and no comparison
                ' column, takes back the master sheet's name.
                If (ExistingGroupsOfLedgers_Status = "Available") Then


                Else


                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Sheets(CurrentShtName).Delete()

                    Globals.ThisAddIn.Application.Sheets(CurrentShtName & "_Org").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentShtName

                End If

            Catch ex As Exception
            End Try


            ' Saving the Excel sheet            

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        Catch ex As Exception

        End Try

    End Sub


End Class
