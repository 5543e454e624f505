' Builds a worksheet of customer and supplier ledgers from Tally whose party GSTIN repeats. The
' single method opens a late-bound ADO connection to a Tally ODBC DSN and queries ledgers in the
' Sundry Debtors and Sundry Creditors primary groups. It writes the recordset onto a newly added
' sheet through a QueryTable and formats that sheet. It then sorts by GSTIN, numbers each row
' within its run of equal GSTINs in an inserted helper column, deletes the rows numbered 1 through
' a filter, and removes the helper column. Almost every step works on the active sheet, so the new
' sheet must stay active from when it is added to the end.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The rows left at the end are the second and later ledgers sharing a GSTIN, because the first
    ''' row of each run is also numbered 1 and is deleted with the single rows. Most failures are
    ''' swallowed, while a failed Tally connection or query ends the method with a message.
    ''' </summary>
    Private Sub CustomerAndSupplierWithDuplicateGSTINNumbers()
        With Globals.ThisAddIn.Application
            ' Screen updating is turned back on only in the two Tally failure paths below, and no
            ' later step turns it on again.
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
        ' Both are declared as Object and created by ProgID, so ADO is late-bound. The outer catch
        ' checks both against Nothing before closing them.
        Dim connection As Object = Nothing, recordset As Object = Nothing
        Try
            Try
                WINCER_PF.processThread.Show("Extracting Customer & Supplier With Duplicate GST Numbers...Please Wait")
                Dim fldCount As Integer
                Dim querytable As Excel.QueryTable
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matching the host's bitness is opened. Any other size leaves connection as
                    ' Nothing.
                    If IntPtr.Size = 4 Then
                        connection = CreateObject("ADODB.Connection")
                        'Check TallyODBC_9000
                        connection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        connection = CreateObject("ADODB.Connection")
                        'Check TallyODBC64_9000
                        connection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
#Region "HTTPPOST"
                    HttpReplace()
#End Region
                    ' Any failure to open the DSN ends up here. The method restores screen
                    ' updating, shows the Tally message and returns before any sheet is added.
                    EndProgressBar()
                    With Globals.ThisAddIn.Application
                        .ScreenUpdating = True
                    End With
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try


                fldCount = 1

                Try
                    ' The query aliases the two Tally fields to Name and PartyGSTIN and keeps only
                    ' ledgers whose primary group is Sundry Debtors or Sundry Creditors.
                    recordset = CreateObject("ADODB.Recordset")
                    ' In ADO, CursorLocation 3 is adUseClient. The Open arguments 1 and 3 are a
                    ' keyset cursor and optimistic locking.
                    recordset.CursorLocation = 3

                    'v1.0-1806-001 - Replacing ListofloadedLedgers with ListofAllLedgers
                    recordset.Open("Select $Name As [Name], $PartyGSTIN As [PartyGSTIN] From ListOfAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' Or $_PrimaryGroup = 'Sundry Creditors'", connection, 1, 3)

                    Try
#Region "HTTPPOST"
                        HttpReplace()
#End Region
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
#Region "HTTPPOST"
                    HttpReplace()
#End Region
                    ' A failed query closes the already open connection before showing the same
                    ' Tally message and returning.
                    EndProgressBar()
                    With Globals.ThisAddIn.Application
                        .ScreenUpdating = True
                    End With
                    connection.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
#Region "HTTPPOST"
                    HttpReplace()
#End Region
                Catch ex1 As Exception
                End Try

                GFName = "Customers & Supplier With Duplicate GST Number"
                Try

                    ' On a rerun, the company lookup and the activity-log entry are skipped.
                    ' Otherwise the workbook name, sheet name and path are read here, before the
                    ' new sheet is added, so they describe whatever was active when the command
                    ' started.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try

                        ALgReActualFuncName = "Customers & Supplier With Duplicate GST Number"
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
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try

                ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference in
                ' the method depends on it staying active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "CusSup_WithDupGSTNo"
                Catch ex As Exception
                    ' If the fixed name cannot be set, for example because a sheet already has it,
                    ' the current second (0 to 59) is appended to the name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "CusSup_WithDupGSTNo" & Now.Second
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The QueryTable is bound to the open recordset and anchored at A1. Refresh writes
                ' the field names in row 1 and the ledgers below them, and only then are the
                ' recordset and connection closed.
                querytable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()

                querytable.Refresh()
                recordset.Close()
                connection.Close()
                connection = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selects from A1 to the last contiguous filled header cell and strips any "$"
                    ' there, before fixed header names are written into A1 and B1.
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                        With Globals.ThisAddIn.Application.Selection
                            .Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                                     SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                     ReplaceFormat:=False)
                        End With
                    End With
                    With Globals.ThisAddIn.Application
                        .Cells(1, 1).Value = "CustomerName"
                        .Cells(1, 2).Value = "PartyGSTIN"
                        .ActiveSheet.Tab.ColorIndex = 33
                        .ActiveSheet.columns.autofit()
                        .ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                        .ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        .ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft


                        ' Selecting row 2 before setting FreezePanes freezes the rows above it, so
                        ' the header stays visible while scrolling.
                        .ActiveSheet.Rows(2).Select()
                        .ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        .ActiveSheet.Cells(1, 1).Select()
                        .ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                        .ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                        .ActiveSheet.cells(1, 1).EntireRow.Font.Bold = True
                        .ActiveSheet.Columns.AutoFit()

                        Try
                            ' Left-aligns columns A and B and puts an AutoFilter on the header
                            ' row.
                            .ActiveSheet.Range("A2:B2").Select()
                            .Selection.EntireColumn.Select()
                            .Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Try
                                .Range("A1").Select
                                .Selection.AutoFilter
                            Catch ex As Exception

                            End Try
                            Try


                                Call HormoniseColName()
                                Call HormoniseWorksheetName()
                            Catch ex As Exception

                            End Try
                            Try
                                ' Resets A1 to centred, unwrapped, unmerged and unindented text.
                                .ActiveSheet.Range("A1").Select()
                                With .Selection
                                    .HorizontalAlignment = Constants.xlCenter
                                    .VerticalAlignment = Constants.xlCenter
                                    .WrapText = False
                                    .Orientation = 0
                                    .AddIndent = False
                                    .IndentLevel = 0
                                    .ShrinkToFit = False
                                    .ReadingOrder = Constants.xlContext
                                    .MergeCells = False
                                End With
                            Catch ex As Exception

                            End Try
                            .ActiveSheet.Cells(1, 1).Select
                        Catch ex As Exception

                        End Try


                    End With

                Catch ex As Exception
                    ' A formatting failure closes the progress window and re-enables alerts.
                    ' Processing still continues to the sort stage, which turns alerts off again.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()

            Catch ex As Exception
                ' A failure anywhere in the extraction stage closes the recordset and connection
                ' if they are still open (State 0 means closed) and returns. That skips the sort
                ' and dedupe stages and the final record check.
                EndProgressBar()
                If recordset IsNot Nothing AndAlso recordset.State <> 0 Then recordset.Close()
                If connection IsNot Nothing AndAlso connection.State <> 0 Then connection.Close()
                Exit Sub
            End Try

            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                    .ScreenUpdating = False
                    ' The sheet name is kept so that Sort is reached through the workbook's
                    ' Worksheets collection by name.
                    Dim ssheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Try
                        Dim usr As String
                        ' Data starts in row 1, so the used-range row count is also the last data
                        ' row. A header plus 40 ledgers gives "41", which is later joined into
                        ' range strings.
                        usr = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                        Dim usr2 As String
                        ' The used-range address has the form "$A$1:$B$41". The part after the
                        ' colon, with "$" removed, gives "B41", which becomes the bottom-right
                        ' corner of the sort range.
                        usr2 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        Dim token() As String
                        token = usr2.Split(":")
                        token(1) = token(1).Replace("$", "")

                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ssheet).Sort.SortFields.Clear()


                        Dim a, a1 As String
                        a = "PartyGSTIN"

                        ' Finds the PartyGSTIN header cell in row 1. Its address, passed through
                        ' REMOVEALPHA, is joined with row numbers to build the sort key from row 2
                        ' to row usr.
                        Globals.ThisAddIn.Application.Rows("1:1").Select()
                        With Globals.ThisAddIn.Application.Selection
                            .Find(What:="" & a & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                                , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                                MatchCase:=False, SearchFormat:=False).Select()
                        End With

                        a1 = Globals.ThisAddIn.Application.Selection.Address
                        a1 = REMOVEALPHA(a1)

                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ssheet).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("" & a1 & "2:" & a1 & "" & usr & ""),
                                    SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                        ' Sorts rows 2 to the last row ascending on GSTIN, with Header set to no
                        ' because row 1 lies outside the range. The sort puts equal GSTINs next to
                        ' each other, and the numbering loop depends on that.
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ssheet).Sort
                            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & token(1) & ""))
                            .Header = XlYesNoGuess.xlNo
                            .MatchCase = False
                            .Orientation = Constants.xlBoth
                            .SortMethod = XlSortMethod.xlPinYin
                            .Apply()
                        End With
                    Catch ex As Exception

                    End Try

                    Dim usr1 As String
                    usr1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                    Dim a12, a2 As String
                    a12 = "PartyGSTIN"


                    Globals.ThisAddIn.Application.Rows("1:1").Select()
                    With Globals.ThisAddIn.Application.Selection
                        .Find(What:="" & a12 & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                            , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                            MatchCase:=False, SearchFormat:=False).Select()
                    End With

                    a2 = Globals.ThisAddIn.Application.Selection.Address
                    a2 = REMOVEALPHA(a2)

                    ' Inserts a blank column at the GSTIN column, so GSTIN moves one column right
                    ' and the new PartyGSTIN_SeqNo column takes its old place.
                    Globals.ThisAddIn.Application.Columns("" & a2 & ":" & a2 & "").Select()

                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "General"

                    Globals.ThisAddIn.Application.Range(a2 & "1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = a12 & "_SeqNo"
                    Globals.ThisAddIn.Application.Columns(a2 & ":" & a2 & "").EntireColumn.AutoFit()

                    ' The header is searched for again because the insert moved it. After this,
                    ' a12 addresses the shifted GSTIN column and a2 still addresses the new
                    ' sequence column.
                    Globals.ThisAddIn.Application.Rows("1:1").Select()
                    With Globals.ThisAddIn.Application.Selection
                        .Find(What:="" & a12 & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                            , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                            MatchCase:=False, SearchFormat:=False).Select()
                    End With

                    a12 = Globals.ThisAddIn.Application.Selection.Address
                    a12 = REMOVEALPHA(a12)

                    ' Ab is the running count and Af holds the previous row's GSTIN. Because Af
                    ' starts empty, the first data row always gets 1.
                    Dim Ab As Integer
                    Ab = 0

                    Dim Af, Af1 As String
                    Af = ""
                    ' Each row gets its position within its run of equal GSTINs. For example, X,
                    ' X, Y gets 1, 2, 1. Blank GSTINs are always numbered 1.
                    For rowIndex As Integer = 2 To usr1
                        Af1 = Globals.ThisAddIn.Application.Range("" & a12 & "" & rowIndex & "").Value

                        If Af = Af1 AndAlso Af1 <> "" Then
                            Ab = Ab + 1

                        Else
                            Ab = 1

                        End If

                        ' A run of three equal GSTINs writes 1, 2 and 3, so two rows of that run
                        ' survive the filter below.
                        Globals.ThisAddIn.Application.Range("" & a2 & "" & rowIndex & "").Value = Ab

                        Af = Af1
                    Next

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & usr1 & "").Select()
                        ' Field 2 of A to C is the sequence column, so the filter shows only rows
                        ' numbered 1 or less. Deleting the selected rows 2 to usr1 while the
                        ' filter is on removes only those visible rows, leaving the rows numbered
                        ' 2 or more.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$C$" & usr1 & "").AutoFilter(Field:=2, Criteria1:="<=1", _
                                Operator:=XlAutoFilterOperator.xlAnd)

                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                        ' ShowAllData clears the filter so the remaining rows are visible again
                        ' before column B is dropped. Dropping it restores the two-column layout
                        ' of name and GSTIN.
                        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                        ' Column B, the sequence column, is removed from the sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    EndProgressBar()
                End With
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            ' This runs after the stages above finish or throw, but not after any of the Exit Sub
            ' returns.
            Call CheckRecordsAvailableOrNot()

        Catch ex As Exception

        End Try
    End Sub
End Class
