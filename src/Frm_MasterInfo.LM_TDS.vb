' Pulls the TDS and TCS fields of each ledger from Tally through its ODBC data source into a new
' Excel worksheet, then tidies and formats that sheet. LM_TDS opens an ADODB connection, queries
' the Ledger table, binds the recordset to a QueryTable anchored at A1, and closes the connection
' after the refresh. It then rewrites the header row, formats the sheet, freezes the header and
' adds an AutoFilter, and helper routines harmonise column and sheet names. Shared fields such as
' GFName and the activity log values are set along the way for TCAAT_AddTo_Table.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class Frm_MasterInfo
    Inherits Form


    Public Sub LM_TDS()
        ' Screen updating and alerts are turned off before any sheet work so Excel neither redraws
        ' nor prompts; only the two connection-failure branches set ScreenUpdating back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        Try
            ' objeconn is late-bound, so the ADODB calls resolve at run time; it is declared
            ' outside the inner Try so the ex16 handler can still close it.
            Dim objeconn = Nothing
            Try
                Dim condition As String = Nothing
                Dim lsfinalfield As String = Nothing
                Dim sourcetable As String = Nothing

                'Field needs to be pull from Database
                condition = "$Name As [LedgerName], $IsTDSApplicable As [TDSApplicable], $DeducteeType As [DeducteeType], $TDSDeducteeTypeMST As [TDSDeducteeTypeMST], $TDSRateName As [TDSRateName], $DeducteeReference As [DeducteeRef], $TDSDeducteeType As [TDSDeducteeType], $IsTCSApplicable As [TCSApplicable]"

                ' The select list and table are joined into "Select <condition> From Ledger" with
                ' no filter, so every row of the table is fetched; the bracketed aliases become
                ' the first header text.
                sourcetable = "Ledger"

                ' The wait message appears before the slow ODBC work, and the normal and error
                ' paths call EndProgressBar afterwards.
                WINCER_PF.processThread.Show("Extracting Ledger Masters - TSD/TCS details...Please Wait")
                Dim BaseRecordset = Nothing

                Try
                    'Opening Tally ODBC Connnection
                    If IntPtr.Size = 4 Then
                        ' IntPtr.Size gives the process bitness, so a value of 4 means a 32-bit
                        ' host that uses TallyODBC_9000, and 8 means a 64-bit host that uses
                        ' TallyODBC64_9000. For any other size objeconn stays Nothing and the
                        ' query below fails into the ex2 branch.
                        objeconn = CreateObject("ADODB.Connection") : objeconn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        objeconn = CreateObject("ADODB.Connection") : objeconn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex1 As Exception
                    ' Any failure to open the DSN is reported as Tally not being open, and the
                    ' method returns before a sheet is added.
                    Call HttpReplace() : Call EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                'creating access on data recieved by TALLY ODBC
                Dim k As Integer = 1
                Try
                    ' In ADO, CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic, so the rows are held in a client-side
                    ' cursor that the QueryTable can read.
                    BaseRecordset = CreateObject("ADODB.Recordset") : BaseRecordset.CursorLocation = 3
                    'Gettiing the data of relevant fields
                    BaseRecordset.Open("Select " & condition & " From " & sourcetable & "", objeconn, 1, 3)
                    Try
                        Call HttpReplace()
                    Catch ex3 As Exception
                    End Try
                Catch ex2 As Exception
                    ' A failed query is also reported as Tally not being open; the connection
                    ' opened above is closed before leaving.
                    Call HttpReplace() : Call EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If objeconn IsNot Nothing Then objeconn.Close() : objeconn = Nothing
                    Exit Sub
                End Try

                Try
                    Call HttpReplace()
                Catch ex10 As Exception
                End Try

                GFName = "LM - TDS"

                Try
                    ' A rerun skips all of the activity-log capture. Otherwise the company name,
                    ' function name, key fields and active workbook, sheet and path are stored
                    ' before TCAAT_AddTo_Table(1). Each capture has its own empty Catch, so one
                    ' missing value, such as no active workbook, does not stop the others.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            Call GetCompanyName()
                        Catch ex11 As Exception
                        End Try
                        ALgReActualFuncName = "LM - TDS"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex12 As Exception
                        End Try
                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex13 As Exception
                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex14 As Exception
                        End Try
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex15 As Exception
                End Try

                ' Sheets.Add makes the new sheet active, and every later ActiveSheet call depends
                ' on that.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_TDS"
                Catch ex As Exception
                    ' If a sheet named "Mst_LM_TDS" already exists, the rename throws and the
                    ' fallback adds the current second, for example "Mst_LM_TDS_37". That name is
                    ' then passed through ListOfSheetNames.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_TDS" & "_" & Now.Second)
                End Try

                'Deleting the existing rows and columns
                Try
                    Call Delimiters()

                Catch ex As Exception

                End Try

                'writing the fields fetched from Tally ODBC to the new Excel Worksheet
                With CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=BaseRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Excel.QueryTable)
                    ' Refresh writes the recordset into the sheet from A1, with the field names in
                    ' row 1; the recordset and connection are closed only afterwards because the
                    ' QueryTable reads from them.
                    cDs = New DataSet() : .Refresh()
                End With
                BaseRecordset.Close()
                objeconn.Close() : objeconn = Nothing 'Closing of ODBC connection

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    'Cleaning up of unwanted symbol, text, or special character and renaming the table fields.

                    'Clean Data
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' The selection runs from A1 to the last filled cell on its right, so the "$"
                    ' removal touches only the header row and leaves data values that contain "$"
                    ' unchanged.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    'rename the column names
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    ' These eight names follow the field order in condition, so adding or
                    ' reordering a field needs the same change here and in the A2:H2 range below.
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "TDSApplicable"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "DeducteeType"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "TDSDeducteeTypeMST"
                    Globals.ThisAddIn.Application.Cells(1, 5).Value = "TDSRateName"
                    Globals.ThisAddIn.Application.Cells(1, 6).Value = "DeducteeRef"
                    Globals.ThisAddIn.Application.Cells(1, 7).Value = "TDSDeducteeType"
                    Globals.ThisAddIn.Application.Cells(1, 8).Value = "TCSApplicable"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    'Formatting - Horizonal and Vertical Alignment and bolding the column
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Freezing panes with row 2 selected keeps the header row visible while
                    ' scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    'Activating Auto filter
                    Try
                        ' Selecting A2:H2 and widening it to whole columns left-aligns all eight
                        ' data columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:H2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                        'Error in Another Instance of Excel in used folder
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter from A1 applies to the surrounding region, which covers
                            ' the header and every fetched row.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try




                        Try
                            ' Both harmonising calls share one Try, so if HormoniseColName throws,
                            ' HormoniseWorksheetName is skipped.
                            Call HormoniseColName()
                            Call HormoniseWorksheetName() 'HORMONISING WORKSHEET NAME
                        Catch ex As Exception

                        End Try


                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' When formatting fails, the progress bar ends and alerts come back on; the
                    ' EndProgressBar call below then runs a second time.
                    Call EndProgressBar() : Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try
                Call EndProgressBar()
            Catch ex16 As Exception
                Call EndProgressBar()
                ' Any other failure shows the exception text and closes a connection that is still
                ' open. Returning here skips the Yes/No conversion below.
                MessageBox.Show("Ledger Masters - TDS/TCS details could not be extracted. " & ex16.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If objeconn IsNot Nothing Then objeconn.Close() : objeconn = Nothing
                Exit Sub
            End Try
        Catch ex17 As Exception
        End Try
        Try
            ' Alerts are switched off again because the formatting error handler may have turned
            ' them back on. This block works on whatever sheet is active, which on the normal path
            ' is the newly added sheet.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Only cells that are exactly "0" or "1" change, because LookAt is xlWhole, so a value
            ' such as "10" stays as it is. Columns B and H hold TDSApplicable and TCSApplicable,
            ' the 2nd and 8th fields of the query. This block is outside the outer Try, so it
            ' still runs when an earlier step threw. The Exit Sub paths for a failed connection
            ' or extraction skip it.
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The H column pass repeats the B column pass, so the two applicability flags read the
            ' same way.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try

    End Sub

End Class
