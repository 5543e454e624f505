' Pulls the PAN fields of every ledger master from the Tally company open over ODBC into a new
' worksheet and lays it out as a filterable table. LM_PAN opens an ADO connection whose DSN
' depends on process bitness, runs one Select on the Ledger table, and hands the recordset to an
' Excel query table on a freshly added sheet. It then closes the recordset and connection and
' rewrites and formats the header row. Screen updating and alerts are switched off first; the two
' connection failure paths turn screen updating back on, tell the user to open Tally, and leave.
' Unless TCAAT_Rerun_Status is "Yes", an activity log entry is recorded before the sheet is added.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The nested Try blocks mean that a failure after the data is fetched shows no message; the
    ''' progress bar is still ended.
    ''' </summary>
    Sub LM_PAN()

        GetLetCode()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Try

                Dim SQLstring As String
                Dim SqlQual As String
                Dim strSQLFrom As String
                'Used to set the initial SQL string to connect to the ODBC driver
                SQLstring = vbNullString
                SqlQual = vbNullString
                strSQLFrom = vbNullString

                ' Each Tally field is given a bracketed alias, and after the refresh these same
                ' five names are written into row 1 in this order, so a change here must be
                ' matched there.
                SQLstring = "$Name As [LedgerName],$IncomeTaxNumber As [PANNumber], $PANStatus As [PANStatus], $NameonPan As [NameonPAN], $PANApplicableFrom As [PANApplicableFrom]"
                strSQLFrom = "Ledger"

                WINCER_PF.processThread.Show("Extracting Ledger Masters - PAN details...Please Wait")

                'Extracts ledger master information from the current Tally company over ODBC and pastes the result into excel using a query table
                Dim QT As Excel.QueryTable
                Dim cnTBOX As Object = Nothing
                Dim rsTBOX As Object = Nothing
                Dim intIncr As Integer
                'Establish a connection to the Tally ODBC driver
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' follows the bitness of the host process; only these two sizes are handled.
                    If IntPtr.Size = 4 Then
                        cnTBOX = CreateObject("ADODB.Connection")
                        cnTBOX.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cnTBOX = CreateObject("ADODB.Connection")
                        cnTBOX.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch a As Exception
                    ' Any failure to create or open the connection is reported to the user as
                    ' Tally not being open.
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                intIncr = 1

                Try
                    'Set the SQL string, Then open the connection using the SQLstring
                    rsTBOX = CreateObject("ADODB.Recordset")
                    ' 3 is the ADO client-side cursor; in the Open call below, 1 and 3 are the
                    ' keyset cursor and optimistic lock types. SqlQual is empty, so the query
                    ' reads every ledger with no filter.
                    rsTBOX.CursorLocation = 3
                    'Select Ledger masters fields and Set rsTbox as records based on sql
                    'Open the connection And select All matching rows
                    rsTBOX.Open("Select " & SQLstring & " From " & strSQLFrom & SqlQual, cnTBOX, 1, 3)
                Catch a As Exception
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The connection opened above is closed here because the Finally further down
                    ' is not reached from this path.
                    cnTBOX.Close()
                    Exit Sub
                End Try
                Try

                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                GFName = "LM - PAN"
                Try


                    ' On a rerun no activity log entry is written; otherwise the function name,
                    ' the two fields and the active workbook details are stored and then added to
                    ' the log table.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else

                        Try
                            GlobalVariable1.GetCompanyName()

                        Catch d As Exception
                        End Try

                        ALgReActualFuncName = "LM - PAN"
                        ALgReFirstFld = GlobalVariable1.gReFirstFld
                        ALgReSecFld = GlobalVariable1.gReSecFld

                        ' Each of these reads has its own Try, so if one fails, its stored value
                        ' is not updated and the other reads still run.
                        Try
                            GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch d As Exception
                        End Try
                        Try
                            GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch d As Exception
                        End Try
                        Try
                            GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch d As Exception
                        End Try
                        GlobalVariable1.TCAAT_AddTo_Table(1)
                    End If
                Catch d As Exception
                End Try

                Try
                ' Sheets.Add makes the new sheet active, and everything after works through
                ' ActiveSheet, so nothing may activate another sheet in between.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_PAN"

                Catch ex As Exception
                    ' If the name is already taken, the current second is appended, for example
                    ' "Mst_LM_PAN_37", and counted on while that name is taken too.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSheetNames("Mst_LM_PAN_" & Now.Second)

                End Try

                Try

                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try

                'Set the recordset as the source of a query table on the active sheet
                QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsTBOX, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                GlobalVariable1.cDs = New DataSet()
                ' Refresh copies the recordset rows into the sheet from A1 downward. It must run
                ' before the Finally below closes the recordset and connection.
                QT.Refresh()
                Finally
                    ' The Finally runs whether or not the sheet steps succeeded, so the ODBC
                    ' connection is closed either way.
                    rsTBOX.Close()
                    If cnTBOX IsNot Nothing Then cnTBOX.Close()
                    cnTBOX = Nothing
                End Try
                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Dim EndCell As Object
                    ' From A1, End(xlToRight) stops at the last filled cell before a blank, so
                    ' with five columns the selection is A1:E1, the header row.
                    EndCell = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    EndCell.Select()


                    ' Removes any "$" left in the header cells; the five names are then written
                    ' out explicitly, in the same order as the Select list.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "PANNumber"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "PANStatus"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "NameonPAN"
                    Globals.ThisAddIn.Application.Cells(1, 5).Value = "PANApplicableFrom"


                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' With row 2 selected, FreezePanes freezes row 1, so the headers stay visible
                    ' while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try


                        ' Widening A2:E2 to whole columns left-aligns columns A to E including row
                        ' 1, so the centring set on the header row above stays only beyond column
                        ' E.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:E2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter from A1 adds filter dropdowns across the header row of
                            ' the data block.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()

                        Catch ex As Exception

                        End Try
                        Try
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()

                        Catch ex As Exception
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' The progress bar is ended here when formatting fails and again just below,
                    ' so it is ended on both paths.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception

                GlobalVariable1.EndProgressBar()

            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
