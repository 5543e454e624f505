' Checks the master lists on the checked worksheets against lists read live over ODBC, and writes
' any names missing from the live lists onto new result sheets. For each checked sheet that is
' also listed in sheetNamescontainingAccMasters, the header in A1 picks one of three branches:
' groups, ledgers or voucher types. Each branch first pulls a reference list through an ADODB
' recordset into a new helper sheet by way of an Excel QueryTable. It then runs one or two NOT IN
' comparisons by setting the shared fields gReFirstFld, gReSecFld and gREQryStr, calling
' FrmResultsEarlyBinding and reading the rows back from cDs. Failing checks append False to
' ListOfValidOrNot and list the offending values on an _NA result sheet, while masters that pass
' every check have their helper and result sheets deleted again.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Threading
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Net.Http
Imports Newtonsoft.Json


Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Takes no arguments and reports only through side effects: worksheets added or deleted,
    ''' entries appended to ListOfValidOrNot, message boxes, workbook saves, and the shared fields
    ''' it assigns for the comparison queries. It expects each checked item in chkl_Masters to be
    ''' the name of a worksheet in the active workbook. A checked name that is not in
    ''' sheetNamescontainingAccMasters is skipped without any message.
    ''' </summary>
    Protected Sub ValidateAccounting_Alter()
        ' Screen updating and alerts stay off for the whole loop. With alerts off, Excel deletes
        ' worksheets without asking for confirmation, and every Delete call below depends on that.
        ' Only the connection and query failure branches switch both settings back on before
        ' leaving, so any new early exit should restore them in the same way.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Any exception that escapes the per-branch handlers ends the whole loop silently. The
        ' remaining checked masters are then not processed and no message is shown.
        Try
            ' j walks CheckedItems in display order. Each pass handles one master sheet from start
            ' to finish, and the Continue For statements deep inside the branches jump straight to
            ' the next checked item, skipping whatever cleanup follows them.
            For j = 0 To chkl_Masters.CheckedItems.Count - 1
                ' Contains is matched against the item's text, so the checked item's ToString must
                ' equal an entry in sheetNamescontainingAccMasters for the sheet to be validated
                ' at all.
                If sheetNamescontainingAccMasters.Contains(chkl_Masters.CheckedItems(j).ToString) Then

                    ' Activation matters because everything below works through ActiveSheet and
                    ' Selection rather than through a held worksheet reference. The A1 header read
                    ' next therefore comes from this master sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_Masters.CheckedItems(j).ToString()).Activate()

                    Dim HasNeg As String

                    Try
                        ' Called with the master sheet active. Any exception it raises is
                        ' discarded, and validation carries on whatever happened inside it.
                        ValidateInputDataMandatoryField()
                    Catch ex As Exception
                    End Try

                    HasNeg = Nothing
                    ' A1 holds the master's first column header, and that header chooses the
                    ' branch. An empty A1 leaves HasNeg as Nothing. A header other than the three
                    ' literal strings matches no Case, so such a sheet is passed over without
                    ' output or a ListOfValidOrNot entry.
                    HasNeg = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value

                    ' Each Case compares the whole header string, so extra spaces or different
                    ' wording in A1 make the sheet match no branch.
                    Select Case HasNeg
                        ' Groups branch. It fetches the live group names into a helper sheet, then
                        ' runs two checks against that sheet: first the master's Group Name
                        ' values, then its Parent values.
                        Case "Group Name"

                            ' NewTable and the two ADO objects are declared at Case level so that
                            ' the later checks and the fetch's outer Catch can still reach them
                            ' after the fetch Try ends. NewTable ends up holding the helper
                            ' sheet's final name, whichever rename succeeded.
                            Dim NewTable As String = Nothing
                            Dim GODBCConn As Object = Nothing
                            Dim GODBCRS As Object = Nothing
                            Try
                                Dim strNew As String = Nothing
                                Dim strNew1 As String = Nothing
                                ' strNew is the select list and strNew1 the table. Joined below,
                                ' they give the command Select $Name as [Parent] from  Groups, so
                                ' the fetched column first arrives under the alias Parent and is
                                ' relabelled after the refresh.
                                strNew = "$Name as [Parent]"
                                strNew1 = "Groups"

                                ' EndPrb runs before the progress window is shown with the groups
                                ' message. This call appears only in the Groups branch, not before
                                ' the ledger or voucher fetches.
                                EndPrb()
                                processThread.Show("Validating Groups...Please wait")
                                Try
                                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one,
                                    ' and each size picks the DSN registered for that bitness. Any
                                    ' other size would leave GODBCConn as Nothing, and the
                                    ' recordset Open below would then fail into its Catch.
                                    If IntPtr.Size = 4 Then
                                        GODBCConn = CreateObject("ADODB.Connection")
                                        GODBCConn.Open("DSN=TallyODBC_9000;")
                                    ElseIf IntPtr.Size = 8 Then
                                        GODBCConn = CreateObject("ADODB.Connection")
                                        GODBCConn.Open("DSN=TallyODBC64_9000;")
                                    End If
                                Catch ex As Exception
                                    ' A failed Open aborts the entire run with Exit Sub, not just
                                    ' this master. Before leaving, it closes the progress display
                                    ' and restores the two Excel settings switched off at the
                                    ' start.
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                Try
                                    ' HttpReplace is called before and after the recordset opens,
                                    ' each time with its exceptions discarded, so a failure in it
                                    ' never stops the fetch.
                                    HttpReplace()
                                Catch ex As Exception
                                End Try
                                Dim FLD As Integer
                                FLD = 1

                                Try
                                    GODBCRS = CreateObject("ADODB.Recordset")
                                    ' CursorLocation 3 is ADO's client-side cursor, and the 1 and
                                    ' 3 passed to Open are ADO's keyset cursor and optimistic lock
                                    ' values. With a client cursor, the recordset holds its rows
                                    ' locally, and the QueryTable below is bound to it.
                                    GODBCRS.CursorLocation = 3
                                    GODBCRS.Open("Select " & strNew & " from  " & strNew1 & " ", GODBCConn, 1, 3)

                                    Try
                                        HttpReplace()
                                    Catch ex As Exception
                                    End Try

                                Catch ex As Exception
                                    ' A failed query is reported with the same message as a failed
                                    ' connection and also ends the run. The connection is closed
                                    ' first, and any error from Close is ignored.
                                    EndProgressBar()
                                    Try
                                        GODBCConn.Close()
                                    Catch
                                    End Try
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                Try
                                    HttpReplace()
                                Catch ex As Exception
                                End Try

                                ' gFName is a shared field. It is set here and reassigned before
                                ' each comparison query below, so its value at any moment depends
                                ' on which step last ran.
                                gFName = "Ledger Groups"
                                ' Sheets.Add with the active sheet as the After argument inserts
                                ' the helper sheet just right of the master and makes it the
                                ' active sheet. The rename, the QueryTable and all the formatting
                                ' lines that follow rely on it being active.
                                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                                Try
                                    ' Renaming throws if a sheet of this name already exists, for
                                    ' example one left by an earlier run, and the Catch then tries
                                    ' a suffixed name.
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups_Tally"
                                    NewTable = Globals.ThisAddIn.Application.ActiveSheet.Name
                                Catch ex As Exception
                                    ' The fallback appends an underscore and the current
                                    ' millisecond, a number from 0 to 999. A rename at 437 ms
                                    ' therefore ends in _437. If that name is also taken, the
                                    ' exception goes to the branch's outer Catch and NewTable
                                    ' stays unset.
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups_Tally" & "_" & Now.Millisecond
                                    NewTable = Globals.ThisAddIn.Application.ActiveSheet.Name
                                End Try

                                Try
                                    ' Delimiters runs before the QueryTable is created, and any
                                    ' exception from it is ignored.
                                    Delimiters()

                                Catch ex As Exception
                                End Try

                                Dim QT As Excel.QueryTable
                                ' The QueryTable is bound directly to the open ADO recordset and
                                ' anchored at A1 of the active helper sheet, which is looked up
                                ' again by its index in Worksheets.
                                QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=GODBCRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                                ' cDs is replaced with an empty DataSet before the refresh. The
                                ' cDs.Tables(0) read after FrmResultsEarlyBinding therefore cannot
                                ' hold rows left over from a previous master or check.
                                cDs = New DataSet()
                                ' Refresh writes the recordset onto the sheet, with field names in
                                ' row 1 and one row per record below. It has to run before the
                                ' connection is closed on the next line.
                                QT.Refresh()
                                GODBCConn.Close()
                                ' Setting the variable to Nothing after Close keeps the outer
                                ' Catch's IsNot Nothing test from closing the same connection a
                                ' second time.
                                GODBCConn = Nothing
                                Try
                                    Globals.ThisAddIn.Application.DisplayAlerts = False

                                    ' Selecting A1 first makes Selection the anchor for the header
                                    ' range built on the next line.
                                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                                    Dim Rg As Object
                                    ' Rg spans from A1 to the last filled cell going right along
                                    ' row 1, which is the header row the QueryTable wrote. With
                                    ' only one fetched column and B1 empty, End(xlToRight) from A1
                                    ' runs to the sheet's last column, so the whole first row is
                                    ' selected.
                                    Rg = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                                    Rg.Select()

                                    ' Removes every $ from the selected header cells. LookAt
                                    ' xlPart replaces the character wherever it occurs inside a
                                    ' cell, not only where a cell consists of it alone.
                                    Globals.ThisAddIn.Application.Selection.Replace(What:="$",
                                        Replacement:="", LookAt:=XlLookAt.xlPart,
                                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
                                        SearchFormat:=False, ReplaceFormat:=False)

                                    ' A1 must read Groups because both comparison queries below
                                    ' take their reference list from sf.[Groups] on this helper
                                    ' sheet.
                                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Groups"

                                    ' Helper sheets get tab ColorIndex 33 here, while the result
                                    ' sheets created further down get Tab.Color 255.
                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                                    ' Top and left alignment is applied to the whole used range
                                    ' first. The header row is then re-aligned separately below.
                                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                                    ' With row 2 selected, FreezePanes fixes row 1 on screen while
                                    ' the list scrolls.
                                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                                    ' Row 1 is centred and bolded as a header, overriding the
                                    ' top-left alignment just applied to the used range.
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                                    Try
                                        Globals.ThisAddIn.Application.Range("A1").Select
                                        ' AutoFilter on A1 toggles Excel's filter on the data
                                        ' block around A1. A failure here is ignored and
                                        ' formatting continues.
                                        Globals.ThisAddIn.Application.Selection.AutoFilter
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' No data rows is taken to mean that A2 through E2 are all
                                        ' empty. VB treats an empty string as equal to Nothing, so
                                        ' cells holding empty text count as empty too. And
                                        ' evaluates all five reads rather than stopping at the
                                        ' first non-empty cell.
                                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                            ' Selects every cell of the sheet, from A1 to the last
                                            ' column and row, so ClearContents removes the header
                                            ' as well as any stray values.
                                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                                            Globals.ThisAddIn.Application.Selection.ClearContents

                                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                            ' The message is written and the column fitted just
                                            ' before the sheet itself is deleted on the next
                                            ' lines.
                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

                                            ' NewTable is this active helper sheet, so the message
                                            ' just written is deleted together with it. Save then
                                            ' writes the workbook with no helper or result sheet
                                            ' added for this master.
                                            Globals.ThisAddIn.Application.Worksheets(NewTable).Delete
                                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                            ' Skips both comparison checks for this master and
                                            ' adds nothing to ListOfValidOrNot.
                                            Continue For
                                        End If
                                        Dim RowCnt As Integer
                                        RowCnt = 1
                                        Try
                                            ' The used range starts at A1 here, so its row count
                                            ' is the last filled row. With a header and 40 group
                                            ' names it is 41, and the extra entry goes to row 42.
                                            ' If the count cannot be read, RowCnt stays 1 and the
                                            ' entry would land in row 2.
                                            RowCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                                            ' Appends one more value to the reference column,
                                            ' built from ChrW(4) followed by a space and the text
                                            ' Primary, so the NOT IN subqueries below see that
                                            ' value as part of the group list.
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCnt + 1, 1).Value = ChrW(4) & " Primary"
                                        Catch ex As Exception
                                        End Try
                                    Catch ex As Exception
                                    End Try
                                    ' Leaves A1 selected on the helper sheet before the comparison
                                    ' checks begin.
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                                    Globals.ThisAddIn.Application.DisplayAlerts = False
                                Catch ex As Exception
                                    EndProgressBar()
                                End Try

                            Catch ex As Exception
                                ' Reached when something after the query fails, including a failed
                                ' fallback rename. Both ADO objects are closed if still set, with
                                ' errors from Close ignored, and the comparison checks below still
                                ' run afterwards.
                                EndProgressBar()
                                Try
                                    If GODBCRS IsNot Nothing Then GODBCRS.Close()
                                Catch
                                End Try
                                Try
                                    If GODBCConn IsNot Nothing Then GODBCConn.Close()
                                Catch
                                End Try
                            End Try

                            ' First groups check: master Group Name values that are not found in
                            ' the helper's Groups column. gReFirstFld is the checked sheet name
                            ' plus $, the form the Jet and ACE OLE DB providers use to address a
                            ' whole worksheet as a table.
                            Try
                                'Group Table
                                gReFirstFld = chkl_Masters.CheckedItems(j).ToString & "$"
                                ' gReSecFld addresses the helper sheet in the same way, so this
                                ' check depends on NewTable having been set by the fetch above.
                                gReSecFld = NewTable & "$"
                                gFName = "E2TallySoft"
                                ' ALgReFirstFld and ALgReSecFld are copied from the query fields
                                ' only after EmptyAuditLogVariables has returned, so that call
                                ' runs before they receive this check's values.
                                EmptyAuditLogVariables()

                                ALgReFirstFld = gReFirstFld
                                ALgReSecFld = gReSecFld

                                ' For a master sheet named Masters and a helper named Groups_X,
                                ' the text reads SELECT pf.[Group Name] FROM [Masters$] AS pf
                                ' WHERE pf.[Group Name] Not IN (SELECT sf.[Groups] FROM
                                ' [Groups_X$] AS sf) Group By pf.[Group Name]. Group By returns
                                ' each missing name once, even if it repeats in the master.
                                gREQryStr = "SELECT pf.[Group Name] FROM [" & gReFirstFld & "] " & "AS pf WHERE " & "pf.[Group Name] " & "Not IN " & "(SELECT sf.[Groups] FROM [" & gReSecFld & "] AS sf) " & "Group By pf.[Group Name]"

                                ' s receives the active workbook's full path before
                                ' FrmResultsEarlyBinding is called.
                                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                                ' A fresh FrmNavigate is created for each check. Here it serves
                                ' only as a holder for DataGridView1, whose contents feed the
                                ' clipboard copy below.
                                Dim frmNicenames As New FrmNavigate
                                With frmNicenames
                                    ' FrmResultsEarlyBinding is called with gREQryStr,
                                    ' gReFirstFld, gReSecFld and s already set. A True result
                                    ' leads to reading cDs.Tables(0). A False result leads to the
                                    ' failure message with WINCER_Err_Msg on its second line.
                                    If FrmResultsEarlyBinding() Then
                                        ' Zero rows means every group name in the master was found
                                        ' in the live list.
                                        If cDs.Tables(0).Rows.Count = 0 Then
                                            EndProgressBar()
                                            ' Worksheets.Add activates the new sheet, so the name
                                            ' and text written next land on it.
                                            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                                            Dim newtblname As String = "Groups_NA"
                                            Try
                                                Dim sheetname As String = Nothing
                                                ' ListOfSheetNames turns the base name into the name
                                                ' that is actually applied. If it or the rename
                                                ' fails, the error is ignored and the sheet keeps
                                                ' the default name Excel gave it.
                                                sheetname = ListOfSheetNames(newtblname)
                                                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                                            Catch ex As Exception
                                            End Try

                                            Globals.ThisAddIn.Application.Range("A1").Select
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                            ' The header written into A1 of the result sheet
                                            ' matches the master's column name.
                                            Globals.ThisAddIn.Application.Cells(1, 1).Value = "Group Name"

                                            ' The exact text All Records are valid in A2, with a
                                            ' capital R, is what the Parent check below looks for
                                            ' before deleting this sheet.
                                            Globals.ThisAddIn.Application.Cells(2, 1).Value = "All Records are valid"
                                            Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                                            Globals.ThisAddIn.Application.Range("A1").Select
                                            Globals.ThisAddIn.Application.Selection.Font.Bold = True
                                            ' Exit Try leaves this check's Try at once, skipping
                                            ' the EndProgressBar and the frmNicenames reset
                                            ' further down, and moves on to the Parent check.
                                            Exit Try
                                        Else
                                            ' Only False is ever appended in this method, once per
                                            ' failing check, so a single master can add two
                                            ' entries.
                                            ListOfValidOrNot.Add(False)
                                            If cDs.Tables(0).Rows.Count = 0 Then

                                            Else
                                                ' Binding the result table to the grid is what the
                                                ' clipboard copy below reads. The grid belongs to a
                                                ' form that this method never displays.
                                                .DataGridView1.DataSource = cDs.Tables(0)
                                            End If

                                            ' A second new sheet receives the failing names. It is
                                            ' named from the same base through ListOfSheetNames
                                            ' and becomes the active sheet.
                                            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                                            Dim newtblname As String = "Groups_NA"
                                            Try
                                                Dim sheetname As String = Nothing
                                                sheetname = ListOfSheetNames(newtblname)
                                                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                                            Catch ex As Exception
                                            End Try

                                            Try
                                                ' Unmerges every cell of the new sheet before the
                                                ' paste. Any error is ignored.
                                                Globals.ThisAddIn.Application.Cells.select
                                                Globals.ThisAddIn.Application.Selection.unmerge
                                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

                                            Catch ex As Exception
                                            End Try

                                            Dim xlActiveSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                                            ' Missing.Value fills Range's optional second
                                            ' argument, so the call addresses the single cell A1,
                                            ' whose whole row is then bolded as a header.
                                            Dim misValue As Object = System.Reflection.Missing.Value
                                            Dim xlWrkSht As Object
                                            xlWrkSht = xlActiveSheet

                                            Dim newRng1 As Object
                                            newRng1 = xlWrkSht.Range("A1", misValue)
                                            newRng1.EntireRow.Font.Bold = True
                                            ' EnableWithoutHeaderText makes the grid copy only
                                            ' cell values, one tab-separated line per row. The
                                            ' paste therefore fills data rows only, and the header
                                            ' is written separately afterwards.
                                            .DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                            .DataGridView1.SelectAll()
                                            ' GetClipboardContent returns the selected cells as a
                                            ' DataObject. Its UnicodeText format is taken as a
                                            ' string, and TryCast yields Nothing if that format is
                                            ' absent.
                                            Dim c As String = TryCast(.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                                            ' The text goes onto the Windows clipboard and
                                            ' replaces whatever the user had copied there.
                                            Clipboard.SetText(c, TextDataFormat.UnicodeText)

                                            ' The target starts at A2 so that row 1 stays free for
                                            ' the header. It ends at the grid's column count
                                            ' converted to a column letter and at row RowCount +
                                            ' 1, so 3 grid rows end on row 4.
                                            Dim rng As Object = xlWrkSht.Range("A2:" & ConvertToLetter(.DataGridView1.ColumnCount) & (.DataGridView1.RowCount + 1), misValue)
                                            rng.Select()

                                            ' Blocks the calling thread for 5000 ms before
                                            ' pasting. Every failing check that takes this path
                                            ' adds five seconds to the run, during which Excel and
                                            ' the form do not respond.
                                            Thread.Sleep(5000)

                                            ' Worksheet.Paste puts the clipboard text into the
                                            ' current selection, which is the range selected
                                            ' above.
                                            xlWrkSht.Paste()

                                            ' The clipboard is emptied afterwards. The user's
                                            ' earlier clipboard content is not restored.
                                            Clipboard.Clear()

                                            xlWrkSht = Nothing
                                            ' releaseObject1 receives the sheet reference once the
                                            ' paste is done. The worksheet itself stays in the
                                            ' workbook.
                                            releaseObject1(xlActiveSheet)
                                            ' Row 1 is written after the paste, so the header is
                                            ' Group Name whatever the grid's column names were.
                                            Globals.ThisAddIn.Application.Cells(1, 1).Value = "Group Name"
                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.Cells(1, 1).Select
                                            ' The result sheet's tab is given Color 255, the same
                                            ' value used for every result sheet in this method.
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                        End If

                                        EndProgressBar()
                                    Else
                                        ' A False result counts as a failed check. False is
                                        ' recorded, the message shows WINCER_Err_Msg on a second
                                        ' line, and Exit Try moves on to the Parent check.
                                        ListOfValidOrNot.Add(False)
                                        MessageBox.Show(Me, "Group Name could not be validated. Please check if the data is the correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        EndProgressBar()
                                        Exit Try
                                    End If
                                    frmNicenames = Nothing
                                    ' Both success paths that reach this point close the progress
                                    ' display here.
                                    EndProgressBar()
                                End With
                            Catch ex As Exception
                                EndProgressBar()
                            End Try

                            ' Second groups check: master Parent values that are not found in the
                            ' same Groups column. Its results go into column B of whichever sheet
                            ' is active, normally the result sheet the first check has just
                            ' created.
                            Try
                                gReFirstFld = chkl_Masters.CheckedItems(j).ToString & "$"
                                gReSecFld = NewTable & "$"
                                gFName = "E2TallySoft"
                                EmptyAuditLogVariables()

                                ALgReFirstFld = gReFirstFld
                                ALgReSecFld = gReSecFld

                                ' Same shape as the first query with pf.[Parent] in place of Group
                                ' Name. Parents are therefore matched against group names,
                                ' including the extra entry appended after the fetch.
                                gREQryStr = "SELECT pf.[Parent] FROM [" & gReFirstFld & "] " & "AS pf WHERE " & "pf.[Parent] " & "Not IN " & "(SELECT sf.[Groups] FROM [" & gReSecFld & "] AS sf) " & "Group By pf.[Parent]"

                                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                                Dim frmNicenames As New FrmNavigate
                                With frmNicenames
                                    If FrmResultsEarlyBinding() Then
                                        ' No unknown parents. The result sheet and the helper
                                        ' sheet are removed only when the first check also passed.
                                        If cDs.Tables(0).Rows.Count = 0 Then
                                            EndProgressBar()

                                            Try
                                                ' A result sheet from a passed first check has
                                                ' exactly two used rows: the header and the valid
                                                ' text. If the first check listed one missing name,
                                                ' the sheet also has two rows, but A2 holds that
                                                ' name, so the text test keeps the sheet.
                                                If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.count = 2 Then
                                                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = "All Records are valid" Then
                                                        ' The active result sheet goes first, then the
                                                        ' helper by name. No Save follows at this point in
                                                        ' the Groups branch.
                                                        Globals.ThisAddIn.Application.ActiveSheet.Delete
                                                        Globals.ThisAddIn.Application.Worksheets(NewTable).Delete
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' Moves to the next checked master, skipping the
                                            ' EndProgressBar and reset lines after End If.
                                            Continue For
                                        Else

                                            ' Missing parents are recorded as one more failure for
                                            ' this master.
                                            ListOfValidOrNot.Add(False)
                                            Dim Table As New DataTable
                                            If cDs.Tables(0).Rows.Count = 0 Then
                                            Else
                                                frmNicenames.DataGridView1.DataSource = cDs.Tables(0)
                                                Table = cDs.Tables(0)
                                            End If

                                            Try
                                                Globals.ThisAddIn.Application.Cells.Select
                                                Globals.ThisAddIn.Application.Selection.unmerge
                                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                                            Catch ex As Exception
                                            End Try
                                            Dim myCount As Integer = 0
                                            myCount = 1
                                            ' myCount starts at 1 and is raised before each write,
                                            ' so the first missing parent goes to row 2, the
                                            ' second to row 3, and so on.
                                            For Each R As DataRow In Table.Rows
                                                myCount += 1

                                                For Each Col As DataColumn In Table.Columns

                                                    ' Every column of a row is written to the same cell
                                                    ' in column B. The query selects a single column, so
                                                    ' each row yields exactly one value there.
                                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(myCount, 2) = R(Col.ColumnName)

                                                Next

                                            Next
                                            Globals.ThisAddIn.Application.ActiveSheet.Range("1:1").Font.Bold = True
                                            ' B1 gets the header after the loop. Column A keeps
                                            ' whatever the first check wrote.
                                            Globals.ThisAddIn.Application.Cells(1, 2).Value = "Parent"

                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.Cells(1, 1).Select
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255

                                        End If
                                        EndProgressBar()
                                    Else
                                        ' A failed Parent query records False, shows its message
                                        ' and moves straight to the next master.
                                        ListOfValidOrNot.Add(False)
                                        MessageBox.Show(Me, "Parent of the Group Name could not be validated. Please check if the data is the correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        EndProgressBar()
                                        Continue For
                                    End If
                                    frmNicenames = Nothing
                                    EndProgressBar()
                                End With
                            Catch ex As Exception
                                EndProgressBar()
                            End Try

                        ' Ledgers branch. It fetches the live ledger names and checks the master's
                        ' Ledger Name column, then fetches the live group names into a second
                        ' helper sheet and checks the master's Parent column against them.
                        Case "Ledger Name"
                            '-----------------------------------------Ledgers------------------------------------------------
                            Dim NewTable As String = Nothing
                            Dim GODBCConn As Object = Nothing
                            Dim GODBCRS As Object = Nothing
                            Try


                                Dim strNew As String = Nothing
                                Dim strNew1 As String = Nothing
                                ' Same select list as the Groups branch but read from table
                                ' Ledger, so the command is Select $Name as [Parent] from  Ledger.
                                strNew = "$Name as [Parent]"
                                strNew1 = "Ledger"

                                ' Unlike the Groups branch, no EndPrb call precedes the progress
                                ' window here.
                                processThread.Show("Validating Ledgers...Please wait")

                                ' Connection handling matches the Groups branch: bitness picks the
                                ' DSN, and a failure ends the whole run after restoring the Excel
                                ' settings.
                                Try
                                    If IntPtr.Size = 4 Then
                                        GODBCConn = CreateObject("ADODB.Connection")
                                        GODBCConn.Open("DSN=TallyODBC_9000;")
                                    ElseIf IntPtr.Size = 8 Then
                                        GODBCConn = CreateObject("ADODB.Connection")
                                        GODBCConn.Open("DSN=TallyODBC64_9000;")
                                    End If
                                Catch ex As Exception
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                Try
                                    HttpReplace()
                                Catch ex As Exception
                                End Try
                                Dim FLD As Integer
                                FLD = 1

                                Try
                                    GODBCRS = CreateObject("ADODB.Recordset")
                                    GODBCRS.CursorLocation = 3
                                    ' Opened with the same client cursor, keyset and lock
                                    ' arguments as the group fetch.
                                    GODBCRS.Open("Select " & strNew & " from  " & strNew1 & " ", GODBCConn, 1, 3)

                                    Try
                                        HttpReplace()
                                    Catch ex As Exception
                                    End Try

                                Catch ex As Exception
                                    EndProgressBar()
                                    Try
                                        GODBCConn.Close()
                                    Catch
                                    End Try
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                Try
                                    HttpReplace()
                                Catch ex As Exception
                                End Try

                                ' gFName takes the same value as in the Groups fetch and is
                                ' replaced again before the ledger comparison.
                                gFName = "Ledger Groups"
                                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                                Try
                                    ' Ledger helper sheet. As before, a name clash falls back to a
                                    ' millisecond suffix, and a second clash sends control to the
                                    ' outer Catch.
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers_Tally"
                                    NewTable = Globals.ThisAddIn.Application.ActiveSheet.Name
                                Catch ex As Exception
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers_Tally" & "_" & Now.Millisecond
                                    NewTable = Globals.ThisAddIn.Application.ActiveSheet.Name
                                End Try

                                Try
                                    Delimiters()
                                Catch ex As Exception
                                End Try

                                Dim QT As Excel.QueryTable
                                ' Bound to the ledger recordset. Refresh below fills the new
                                ' active sheet from A1.
                                QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=GODBCRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                                cDs = New DataSet()
                                QT.Refresh()
                                GODBCConn.Close()
                                GODBCConn = Nothing
                                Try
                                    Globals.ThisAddIn.Application.DisplayAlerts = False

                                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                                    Dim Rg As Object

                                    Rg = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                                    Rg.Select()

                                    Globals.ThisAddIn.Application.Selection.Replace(What:="$",
                                        Replacement:="", LookAt:=XlLookAt.xlPart,
                                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
                                        SearchFormat:=False, ReplaceFormat:=False)

                                    ' A1 must read Ledgers because the ledger check selects
                                    ' sf.[Ledgers] from this sheet.
                                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Ledgers"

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
                                        Globals.ThisAddIn.Application.Range("A1").Select
                                        Globals.ThisAddIn.Application.Selection.AutoFilter
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' Same empty test as for groups: nothing in A2 through E2
                                        ' means no ledgers came back. The helper is then deleted,
                                        ' the workbook saved and the master skipped with no entry
                                        ' recorded, so the Parent fetch never runs.
                                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                                            Globals.ThisAddIn.Application.Selection.ClearContents

                                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

                                            Globals.ThisAddIn.Application.Worksheets(NewTable).Delete
                                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                            Continue For
                                        End If
                                        Dim RowCnt As Integer
                                        RowCnt = 1
                                        Try
                                            RowCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                                            ' The extra entry is appended to the ledger list too,
                                            ' one row below the last fetched ledger.
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCnt + 1, 1).Value = ChrW(4) & " Primary"
                                        Catch ex As Exception
                                        End Try
                                    Catch ex As Exception
                                    End Try
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                                Catch ex As Exception
                                    EndProgressBar()
                                End Try

                            Catch ex As Exception
                                ' On a failure after the query, both ADO objects are closed if
                                ' still set, and the ledger check below still runs.
                                EndProgressBar()
                                Try
                                    If GODBCRS IsNot Nothing Then GODBCRS.Close()
                                Catch
                                End Try
                                Try
                                    If GODBCConn IsNot Nothing Then GODBCConn.Close()
                                Catch
                                End Try
                            End Try

                            ' Declared at Case level so that the Parent check further down can
                            ' reselect the ledger result sheet by name. It stays Nothing if the
                            ' ledger check never creates that sheet.
                            Dim newtblname As String = Nothing

                            Try
                                gReFirstFld = chkl_Masters.CheckedItems(j).ToString & "$"
                                gReSecFld = NewTable & "$"
                                gFName = "E2TallySoft"
                                EmptyAuditLogVariables()

                                ALgReFirstFld = gReFirstFld
                                ALgReSecFld = gReSecFld

                                ' Master Ledger Name values that are not in the helper's Ledgers
                                ' column, each reported once because of Group By.
                                gREQryStr = "SELECT pf.[Ledger Name] FROM [" & gReFirstFld & "] " & "AS pf WHERE " & "pf.[Ledger Name] " & "Not IN " & "(SELECT sf.[Ledgers] FROM [" & gReSecFld & "] AS sf) " & "Group By pf.[Ledger Name]"

                                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                                Dim frmNicenames As New FrmNavigate
                                With frmNicenames
                                    If FrmResultsEarlyBinding() Then

                                        ' Zero rows means every ledger in the master exists in the
                                        ' live list.
                                        If cDs.Tables(0).Rows.Count = 0 Then
                                            EndProgressBar()
                                            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                                            newtblname = "Ledgers_NA"
                                            Try
                                                Dim sheetname As String = Nothing
                                                sheetname = ListOfSheetNames(newtblname)
                                                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                                                ' newtblname keeps the final name returned by
                                                ' ListOfSheetNames rather than the base name, so the
                                                ' later Select finds the sheet that was actually
                                                ' created.
                                                newtblname = sheetname
                                            Catch ex As Exception
                                            End Try
                                            Globals.ThisAddIn.Application.Range("A1").Select
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Ledger Name"

                                            ' Lower-case records here. The Parent check for
                                            ' ledgers tests for this exact spelling, unlike the
                                            ' capitalised text in the Groups branch.
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = "All records are valid"
                                            Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                                            Globals.ThisAddIn.Application.Range("A1").Select
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                            Globals.ThisAddIn.Application.Selection.Font.Bold = True

                                            ' Delete the sheet if there are no records
                                            Globals.ThisAddIn.Application.Worksheets(NewTable).Delete
                                            ' Once every ledger has matched, the ledger helper
                                            ' sheet is deleted and the workbook saved. When
                                            ' ledgers fail, the helper is left in place.
                                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                            ' Leaves the ledger check without reaching the reset
                                            ' lines and continues to the Parent fetch.
                                            Exit Try
                                        Else
                                            ' Failing ledgers are recorded, then pasted onto a new
                                            ' result sheet through the grid and the clipboard, as
                                            ' in the Groups branch.
                                            ListOfValidOrNot.Add(False)
                                            If cDs.Tables(0).Rows.Count = 0 Then
                                            Else
                                                .DataGridView1.DataSource = cDs.Tables(0)
                                            End If
                                            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                                            newtblname = "Ledgers_NA"
                                            Try
                                                Dim sheetname As String = Nothing

                                                sheetname = ListOfSheetNames(newtblname)
                                                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                                                newtblname = sheetname
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                Globals.ThisAddIn.Application.Cells.Select
                                                Globals.ThisAddIn.Application.Selection.unmerge
                                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                                            Catch ex As Exception
                                            End Try
                                            Dim xlActiveSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                                            Dim misValue As Object = System.Reflection.Missing.Value
                                            Dim xlWrkSht As Object
                                            xlWrkSht = xlActiveSheet

                                            Dim newRng1 As Object
                                            newRng1 = xlWrkSht.Range("A1", misValue)
                                            newRng1.EntireRow.Font.Bold = True

                                            .DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                            .DataGridView1.SelectAll()
                                            ' The copied text holds only the failing ledger names,
                                            ' one per line, because header text is excluded above.
                                            Dim c As String = TryCast(.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                                            Clipboard.SetText(c, TextDataFormat.UnicodeText)

                                            ' Paste target from A2 downwards. For example, 12
                                            ' failing ledgers in one column fill rows 2 to 13.
                                            Dim rng As Object = xlWrkSht.Range("A2:" & ConvertToLetter(.DataGridView1.ColumnCount) & (.DataGridView1.RowCount + 1), misValue)
                                            rng.Select()

                                            ' The same five-second block before pasting applies
                                            ' here.
                                            Thread.Sleep(5000)

                                            xlWrkSht.Paste()

                                            Clipboard.Clear()

                                            xlWrkSht = Nothing
                                            releaseObject1(xlActiveSheet)
                                            ' The header is rewritten after the paste, so it reads
                                            ' Ledger Name whatever the grid's column name was.
                                            Globals.ThisAddIn.Application.Cells(1, 1).Value = "Ledger Name"
                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.Cells(1, 1).Select
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                        End If

                                        EndProgressBar()
                                    Else
                                        ' A failed ledger query records False and shows its
                                        ' message. Exit Try then lets the Parent fetch run anyway.
                                        ListOfValidOrNot.Add(False)
                                        EndProgressBar()
                                        MessageBox.Show(Me, "Ledgers could not be validated. Please check if the data is in correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Try
                                    End If

                                    frmNicenames = Nothing
                                    EndProgressBar()
                                End With
                            Catch ex As Exception
                                EndProgressBar()
                            End Try

                            ' Holds the name of the second helper sheet, the one with the live
                            ' group names used for the Parent check and later deleted by name.
                            Dim LedParentSheetName As String = Nothing

                            Try
                                Dim ST As String = Nothing
                                Dim ST1 As String = Nothing
                                ' ST and ST1 build Select $Name as [Parent] from  Groups, the same
                                ' group list that the Groups branch fetches.
                                ST = "$Name as [Parent]"
                                ST1 = "Groups"

                                processThread.Show("Validating Ledgers...Please wait")

                                ' Both ADO variables are cleared so that the Catch at the end of
                                ' this fetch closes only objects opened here, not the connection
                                ' already closed above.
                                GODBCConn = Nothing
                                GODBCRS = Nothing
                                ' A fresh connection is opened. As before, a failure ends the
                                ' whole run with Exit Sub.
                                Try
                                    If IntPtr.Size = 4 Then
                                        GODBCConn = CreateObject("ADODB.Connection")
                                        GODBCConn.Open("DSN=TallyODBC_9000;")
                                    ElseIf IntPtr.Size = 8 Then
                                        GODBCConn = CreateObject("ADODB.Connection")
                                        GODBCConn.Open("DSN=TallyODBC64_9000;")
                                    End If
                                Catch ex As Exception
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                Try
                                    HttpReplace()
                                Catch ex As Exception
                                End Try
                                Dim FLD As Integer
                                FLD = 1

                                Try
                                    GODBCRS = CreateObject("ADODB.Recordset")
                                    GODBCRS.CursorLocation = 3
                                    ' The recordset is opened on the new connection with the same
                                    ' arguments as the other fetches.
                                    GODBCRS.Open("Select " & ST & " from  " & ST1 & " ", GODBCConn, 1, 3)

                                    Try
                                        HttpReplace()
                                    Catch ex As Exception
                                    End Try

                                Catch ex As Exception
                                    EndProgressBar()
                                    Try
                                        GODBCConn.Close()
                                    Catch
                                    End Try
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                Try
                                    HttpReplace()
                                Catch ex As Exception
                                End Try

                                ' gFName is set the same way as for the earlier fetches.
                                gFName = "Ledger Groups"
                                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                                Try
                                    ' Second helper sheet. Its final name is kept in
                                    ' LedParentSheetName for the query and for deletion.
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LedgersParent_Tally"
                                    LedParentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                Catch ex As Exception
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LedgersParent_Tally" & "_" & Now.Millisecond
                                    LedParentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                End Try

                                Try
                                    Delimiters()
                                Catch ex As Exception
                                End Try

                                Dim QT As Excel.QueryTable
                                ' Same QueryTable fetch onto the new active sheet, followed by an
                                ' immediate refresh and close.
                                QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=GODBCRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                                cDs = New DataSet()
                                QT.Refresh()
                                GODBCConn.Close()
                                GODBCConn = Nothing
                                Try
                                    Globals.ThisAddIn.Application.DisplayAlerts = False

                                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                                    Dim Rg As Object
                                    Rg = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                                    Rg.Select()

                                    Globals.ThisAddIn.Application.Selection.Replace(What:="$",
                                        Replacement:="", LookAt:=XlLookAt.xlPart,
                                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
                                        SearchFormat:=False, ReplaceFormat:=False)

                                    ' The header is Parent here because the Parent query selects
                                    ' sf.[Parent] from this sheet rather than sf.[Groups].
                                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"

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
                                        Globals.ThisAddIn.Application.Range("A1").Select
                                        Globals.ThisAddIn.Application.Selection.AutoFilter
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' An empty group list clears this helper, deletes it by
                                        ' its stored name, saves, and skips the master without
                                        ' running the Parent check.
                                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                                            Globals.ThisAddIn.Application.Selection.ClearContents

                                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

                                            Globals.ThisAddIn.Application.Worksheets(LedParentSheetName).Delete
                                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                            Continue For
                                        End If
                                        Dim RowCnt As Integer
                                        RowCnt = 1
                                        Try
                                            RowCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                                            ' The extra entry goes into the Parent column that the
                                            ' Parent check compares against.
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCnt + 1, 1).Value = ChrW(4) & " Primary"
                                        Catch ex As Exception
                                        End Try
                                    Catch ex As Exception
                                    End Try
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                                Catch ex As Exception
                                    ' A failure during formatting only closes the progress
                                    ' display. The Parent check below still runs against this
                                    ' helper.
                                    EndProgressBar()
                                End Try

                            Catch ex As Exception
                                EndProgressBar()
                                Try
                                    If GODBCRS IsNot Nothing Then GODBCRS.Close()
                                Catch
                                End Try
                                Try
                                    If GODBCConn IsNot Nothing Then GODBCConn.Close()
                                Catch
                                End Try
                            End Try

                            Try
                                'Group Table
                                gReFirstFld = chkl_Masters.CheckedItems(j).ToString & "$"
                                gReSecFld = LedParentSheetName & "$"
                                gFName = "E2TallySoft"
                                EmptyAuditLogVariables()

                                ALgReFirstFld = gReFirstFld
                                ALgReSecFld = gReSecFld

                                ' Master Parent values that are not present in the second helper's
                                ' Parent column. For a master sheet Ledgers and a helper
                                ' LedgersParent_X the text is SELECT pf.[Parent] FROM [Ledgers$]
                                ' AS pf WHERE pf.[Parent] Not IN (SELECT sf.[Parent] FROM
                                ' [LedgersParent_X$] AS sf) Group By pf.[Parent].
                                gREQryStr = "SELECT pf.[Parent] FROM [" & gReFirstFld & "] " & "AS pf WHERE " & "pf.[Parent] " & "Not IN " & "(SELECT sf.[Parent] FROM [" & gReSecFld & "] AS sf) " & "Group By pf.[Parent]"

                                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                                Dim frmNicenames As New FrmNavigate
                                With frmNicenames
                                    If FrmResultsEarlyBinding() Then
                                        ' All parents exist. The ledger result sheet is brought
                                        ' back to the front so that its used rows can be tested.
                                        If cDs.Tables(0).Rows.Count = 0 Then
                                            EndProgressBar()

                                            Try
                                                ' If newtblname is Nothing or names no sheet, the
                                                ' Select throws and the error is discarded. The test
                                                ' below then examines whichever sheet is active.
                                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(newtblname).Select
                                            Catch ex As Exception
                                            End Try

                                            Try
                                                ' Two used rows together with the exact lower-case
                                                ' text in A2 mean that both ledger checks passed for
                                                ' this master.
                                                If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.count = 2 Then
                                                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = "All records are valid" Then
                                                        ' The group helper is deleted by name first, then
                                                        ' the active ledger result sheet, and the workbook
                                                        ' is saved.
                                                        Globals.ThisAddIn.Application.Worksheets(LedParentSheetName).Delete
                                                        Globals.ThisAddIn.Application.ActiveSheet.Delete
                                                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' Ends this master and moves to the next checked item,
                                            ' whether or not the sheets were deleted.
                                            Continue For
                                        Else

                                            ' Missing parents add another False for this master.
                                            ListOfValidOrNot.Add(False)
                                            Dim Table As New DataTable
                                            If cDs.Tables(0).Rows.Count = 0 Then
                                            Else
                                                frmNicenames.DataGridView1.DataSource = cDs.Tables(0)
                                                Table = cDs.Tables(0)
                                            End If

                                            Try
                                                ' The ledger result sheet is reselected so that
                                                ' missing parents land beside the ledger results in
                                                ' column B. If the sheet is missing, they go to the
                                                ' active sheet instead.
                                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(newtblname).Select
                                            Catch ex As Exception
                                            End Try

                                            Try
                                                Globals.ThisAddIn.Application.Cells.Select
                                                Globals.ThisAddIn.Application.Selection.unmerge
                                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                                            Catch ex As Exception
                                            End Try

                                            Dim myCount As Integer = 0
                                            myCount = 1
                                            ' Row numbering as in the Groups Parent loop: the
                                            ' first value goes to row 2, the next to row 3.
                                            For Each R As DataRow In Table.Rows
                                                myCount += 1

                                                For Each Col As DataColumn In Table.Columns

                                                    ' One write per row, because the query returns a
                                                    ' single column.
                                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(myCount, 2) = R(Col.ColumnName)

                                                Next

                                            Next
                                            Globals.ThisAddIn.Application.ActiveSheet.Range("1:1").Font.Bold = True
                                            ' The B1 header is written after the values so that
                                            ' the loop cannot overwrite it.
                                            Globals.ThisAddIn.Application.Cells(1, 2).Value = "Parent"

                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.Cells(1, 1).Select
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255

                                        End If
                                    Else
                                        ' A failed query records False, shows its message and
                                        ' moves on to the next master.
                                        ListOfValidOrNot.Add(False)
                                        EndProgressBar()
                                        MessageBox.Show(Me, "Parent of the ledgers could not be validated. Please check if the data is in the correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Continue For
                                    End If
                                    frmNicenames = Nothing
                                    EndProgressBar()
                                End With
                            Catch ex As Exception
                                EndProgressBar()
                            End Try

                        ' Voucher type branch. It fetches the live names with their parents into a
                        ' single helper sheet, checks the master's names against it, then checks
                        ' the master's parents against the same name column.
                        Case "Voucher Type Name"

                            '-----------------------------------------Accounting Voucher Types------------------------------------------------
                            Dim VTSheetName As String = Nothing

                            ' Only one helper sheet is used here. Its name goes into VTSheetName,
                            ' which is declared at Case level for both checks and the final
                            ' deletion.
                            Dim GODBCConn As Object = Nothing
                            Dim GODBCRS As Object = Nothing
                            Try
                                Dim strNew As String = Nothing
                                Dim strNew1 As String = Nothing
                                ' Two fields this time. The command is Select $Name as
                                ' [Name],$Parent as [Parent] from  VoucherType, which fills
                                ' columns A and B.
                                strNew = "$Name as [Name],$Parent as [Parent]"
                                strNew1 = "VoucherType"

                                processThread.Show("Validating Voucher Types...Please wait")

                                ' Connection handling below matches the other branches, including
                                ' Exit Sub on failure.
                                Try
                                    If IntPtr.Size = 4 Then
                                        GODBCConn = CreateObject("ADODB.Connection")
                                        GODBCConn.Open("DSN=TallyODBC_9000;")
                                    ElseIf IntPtr.Size = 8 Then
                                        GODBCConn = CreateObject("ADODB.Connection")
                                        GODBCConn.Open("DSN=TallyODBC64_9000;")
                                    End If
                                Catch ex As Exception
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                Try
                                    HttpReplace()
                                Catch ex As Exception
                                End Try
                                Dim FLD As Integer
                                FLD = 1

                                Try
                                    GODBCRS = CreateObject("ADODB.Recordset")
                                    GODBCRS.CursorLocation = 3
                                    GODBCRS.Open("Select " & strNew & " from  " & strNew1 & " ", GODBCConn, 1, 3)

                                    Try
                                        HttpReplace()
                                    Catch ex As Exception
                                    End Try

                                Catch ex As Exception
                                    EndProgressBar()
                                    Try
                                        GODBCConn.Close()
                                    Catch
                                    End Try
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    Globals.ThisAddIn.Application.DisplayAlerts = True
                                    MessageBox.Show(Me, "Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                Try
                                    HttpReplace()
                                Catch ex As Exception
                                End Try

                                ' gFName takes a different value here than in the group and ledger
                                ' fetches.
                                gFName = "Voucher Type"
                                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                                Try
                                    ' Helper sheet for voucher types, suffixed with the
                                    ' millisecond if the name clashes.
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType_Tally"
                                    VTSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                Catch ex As Exception
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType_Tally" & "_" & Now.Millisecond
                                    VTSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                                End Try

                                Try
                                    Delimiters()
                                Catch ex As Exception
                                End Try

                                Dim QT As Excel.QueryTable
                                QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=GODBCRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                                cDs = New DataSet()
                                QT.Refresh()
                                GODBCConn.Close()
                                GODBCConn = Nothing
                                Try
                                    Globals.ThisAddIn.Application.DisplayAlerts = False

                                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                                    Dim Rg As Object
                                    Rg = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                                    Rg.Select()

                                    Globals.ThisAddIn.Application.Selection.Replace(What:="$",
                                        Replacement:="", LookAt:=XlLookAt.xlPart,
                                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
                                        SearchFormat:=False, ReplaceFormat:=False)

                                    ' The Name header in A1 is what both voucher queries read as
                                    ' sf.[Name]. B1 is labelled Parent, but neither query reads
                                    ' that column.
                                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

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
                                        Globals.ThisAddIn.Application.Range("A1").Select
                                        Globals.ThisAddIn.Application.Selection.AutoFilter
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' Same empty test across A2 to E2 as elsewhere. If no
                                        ' voucher types were returned, the helper is deleted and
                                        ' the master skipped.
                                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                                            Globals.ThisAddIn.Application.Selection.ClearContents

                                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found in Tally"
                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

                                            Globals.ThisAddIn.Application.Worksheets(VTSheetName).Delete
                                            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                            Continue For
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    ' Unlike the group and ledger fetches, no extra entry is
                                    ' appended to the voucher type list.
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                                Catch ex As Exception
                                    EndProgressBar()
                                End Try
                                ' The progress display is closed at the end of this fetch, before
                                ' the checks start.
                                EndProgressBar()
                            Catch ex As Exception
                                ' Cleanup after a failure following the query. Both checks below
                                ' still run.
                                EndProgressBar()
                                Try
                                    If GODBCRS IsNot Nothing Then GODBCRS.Close()
                                Catch
                                End Try
                                Try
                                    If GODBCConn IsNot Nothing Then GODBCConn.Close()
                                Catch
                                End Try
                            End Try

                            ' First voucher check: master Voucher Type Name values that are
                            ' missing from the helper's Name column.
                            Try
                                gReFirstFld = chkl_Masters.CheckedItems(j).ToString & "$"
                                gReSecFld = VTSheetName & "$"
                                gFName = "E2TallySoft"
                                EmptyAuditLogVariables()

                                ALgReFirstFld = gReFirstFld
                                ALgReSecFld = gReSecFld

                                ' Built the same way as the other queries, e.g. SELECT pf.[Voucher
                                ' Type Name] FROM [Master$] AS pf WHERE pf.[Voucher Type Name] Not
                                ' IN (SELECT sf.[Name] FROM [Helper$] AS sf ) Group By pf.[Voucher
                                ' Type Name].
                                gREQryStr = "SELECT pf.[Voucher Type Name] FROM [" & gReFirstFld & "] " & "AS pf WHERE " & "pf.[Voucher Type Name] " & "Not IN " & "(SELECT sf.[Name] FROM [" & gReSecFld & "] AS sf ) " & "Group By pf.[Voucher Type Name]"

                                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                                Dim frmNicenames As New FrmNavigate
                                With frmNicenames
                                    If FrmResultsEarlyBinding() Then
                                        ' All names were found. A result sheet with the valid text
                                        ' is created, and the helper is kept for the Parent check.
                                        If cDs.Tables(0).Rows.Count = 0 Then
                                            EndProgressBar()
                                            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                                            ' The base name goes through ListOfSheetNames. The
                                            ' final name is not stored, so the Parent check relies
                                            ' on this sheet still being active.
                                            Dim newtblname As String = "VoucherTypes_NA"
                                            Try
                                                Dim sheetname As String = Nothing

                                                sheetname = ListOfSheetNames(newtblname)
                                                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                                            Catch ex As Exception
                                            End Try
                                            Globals.ThisAddIn.Application.Range("A1").Select
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Voucher Type Name"

                                            ' Lower-case text, which the test at the end of the
                                            ' Parent check matches.
                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = "All records are valid"

                                            Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                                            Globals.ThisAddIn.Application.Range("A1").Select
                                            Globals.ThisAddIn.Application.Selection.Font.Bold = True
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255

                                            ' Exit Try goes straight to the Parent check with this
                                            ' result sheet active.
                                            Exit Try
                                        Else
                                            ' Failing names are recorded, then pasted onto a new
                                            ' result sheet through the grid and the clipboard.
                                            ListOfValidOrNot.Add(False)
                                            If cDs.Tables(0).Rows.Count = 0 Then
                                            Else
                                                .DataGridView1.DataSource = cDs.Tables(0)
                                            End If
                                            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                                            Dim newtblname As String = "VoucherTypes_NA"
                                            Try
                                                Dim sheetname As String = Nothing

                                                sheetname = ListOfSheetNames(newtblname)
                                                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                Globals.ThisAddIn.Application.Cells.Select
                                                Globals.ThisAddIn.Application.Selection.unmerge
                                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                                            Catch ex As Exception
                                            End Try
                                            Dim xlActiveSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                                            Dim misValue As Object = System.Reflection.Missing.Value
                                            Dim xlWrkSht As Object
                                            xlWrkSht = xlActiveSheet

                                            Dim newRng1 As Object
                                            newRng1 = xlWrkSht.Range("A1", misValue)
                                            newRng1.EntireRow.Font.Bold = True

                                            .DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                                            .DataGridView1.SelectAll()
                                            ' Only the values of the failing names are taken, as
                                            ' the copy mode excludes header text.
                                            Dim c As String = TryCast(.DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                                            Clipboard.SetText(c, TextDataFormat.UnicodeText)

                                            ' The paste block starts at A2 and runs to row
                                            ' RowCount + 1.
                                            Dim rng As Object = xlWrkSht.Range("A2:" & ConvertToLetter(.DataGridView1.ColumnCount) & (.DataGridView1.RowCount + 1), misValue)
                                            rng.Select()

                                            ' The same five-second wait precedes the paste.
                                            Thread.Sleep(5000)

                                            xlWrkSht.Paste()

                                            Clipboard.Clear()

                                            xlWrkSht = Nothing
                                            releaseObject1(xlActiveSheet)
                                            ' The header is written after the paste, so it reads
                                            ' Voucher Type Name.
                                            Globals.ThisAddIn.Application.Cells(1, 1).Value = "Voucher Type Name"
                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.Cells(1, 1).Select
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
                                        End If

                                        EndProgressBar()
                                    Else
                                        ' A False result records a failure and leaves through Exit
                                        ' Try to the Parent check.
                                        ListOfValidOrNot.Add(False)
                                        EndProgressBar()
                                        MessageBox.Show(Me, "Voucher Types could not be validated. Please check if the data is in the correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Try
                                    End If
                                    frmNicenames = Nothing
                                    EndProgressBar()
                                End With
                            Catch ex As Exception
                                EndProgressBar()
                            End Try

                            ' Second voucher check: master Parent values that do not appear as a
                            ' live voucher type name.
                            Try

                                gReFirstFld = chkl_Masters.CheckedItems(j).ToString & "$"
                                gReSecFld = VTSheetName & "$"
                                gFName = "E2TallySoft"
                                EmptyAuditLogVariables()

                                ALgReFirstFld = gReFirstFld
                                ALgReSecFld = gReSecFld

                                ' sf.[Name] again, so a parent is accepted only when it is itself
                                ' a voucher type name in the live list. A master row with Parent
                                ' Sales passes only if Sales was fetched into column A.
                                gREQryStr = "SELECT pf.[Parent] FROM [" & gReFirstFld & "] " & "AS pf WHERE " & "pf.[Parent] " & "Not IN " & "(SELECT sf.[Name] FROM [" & gReSecFld & "] AS sf ) " & "Group By pf.[Parent]"

                                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                                Dim frmNicenames As New FrmNavigate
                                With frmNicenames
                                    If FrmResultsEarlyBinding() Then
                                        ' No unknown parents. The valid text is written into
                                        ' column B of the active result sheet before deciding
                                        ' whether to delete it.
                                        If cDs.Tables(0).Rows.Count = 0 Then
                                            EndProgressBar()

                                            Globals.ThisAddIn.Application.Range("A1").Select
                                            ' Column B of the active sheet takes the Parent header
                                            ' and the text, next to the first check's column A.
                                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 2).Value = "Parent"
                                            Globals.ThisAddIn.Application.ActiveSheet.cells(2, 2).Value = "All records are valid"

                                            Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                                            Globals.ThisAddIn.Application.Range("A1").Select
                                            Globals.ThisAddIn.Application.Selection.Font.Bold = True
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255

                                            Try
                                                ' After B1 and B2 are filled, a fully valid sheet
                                                ' still spans two rows, so the row count and the A2
                                                ' text together mark both checks as passed. If the
                                                ' first check had listed 3 names, the sheet spans 4
                                                ' rows and is kept.
                                                If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count = 2 Then
                                                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = "All records are valid" Then
                                                        ' Deletes the active result sheet, then the helper
                                                        ' by VTSheetName, then saves the workbook.
                                                        Globals.ThisAddIn.Application.ActiveSheet.Delete
                                                        Globals.ThisAddIn.Application.Worksheets(VTSheetName).Delete
                                                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' Moves to the next checked master, skipping the reset
                                            ' lines below.
                                            Continue For
                                        Else

                                            ' Another False is recorded for this master's parents.
                                            ListOfValidOrNot.Add(False)
                                            Dim Table As New DataTable
                                            If cDs.Tables(0).Rows.Count = 0 Then
                                            Else
                                                frmNicenames.DataGridView1.DataSource = cDs.Tables(0)
                                                Table = cDs.Tables(0)
                                            End If
                                            Try
                                                Globals.ThisAddIn.Application.Cells.Select
                                                Globals.ThisAddIn.Application.Selection.unmerge
                                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                                            Catch ex As Exception
                                            End Try
                                            Dim myCount As Integer = 0
                                            myCount = 1
                                            ' The first missing parent goes to row 2 of column B,
                                            ' as in the other Parent loops.
                                            For Each R As DataRow In Table.Rows
                                                myCount += 1

                                                For Each Col As DataColumn In Table.Columns

                                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(myCount, 2) = R(Col.ColumnName)

                                                Next

                                            Next
                                            Globals.ThisAddIn.Application.ActiveSheet.Range("1:1").Font.Bold = True
                                            ' The B1 header is written after the loop fills the
                                            ' rows below it.
                                            Globals.ThisAddIn.Application.Cells(1, 2).Value = "Parent"

                                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                                            Globals.ThisAddIn.Application.Cells(1, 1).Select
                                            Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255

                                        End If
                                        EndProgressBar()
                                    Else
                                        ' A failed query records False, shows its message and
                                        ' moves on to the next master.
                                        ListOfValidOrNot.Add(False)
                                        EndProgressBar()
                                        MessageBox.Show(Me, "Parent of the voucher types could not be validated. Please check if the data is in the correct format." & vbNewLine & WINCER_Err_Msg, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Continue For
                                    End If
                                    frmNicenames = Nothing
                                    EndProgressBar()
                                End With
                            Catch ex As Exception
                                ' Errors during the Parent check only close the progress display.
                                ' The loop then carries on with the next checked master.
                                EndProgressBar()
                            End Try

                    End Select

                End If
            Next
        Catch ex As Exception
        End Try
    End Sub


End Class
