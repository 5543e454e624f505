' Loads the ledgers filed under Sundry Debtors or Sundry Creditors, with each one's party GSTIN,
' from an ODBC data source into a new Excel worksheet, then formats that sheet as a filterable
' table. GST4Duplicates opens an ADO connection whose DSN matches the process bitness and runs the
' query into a client-side recordset. It hands the recordset to an Excel QueryTable anchored at A1
' of a newly added sheet. The sheet's final name is kept in the shared field ActShtName4GSTIN. If
' the connection or the query fails, screen updating is restored, a message is shown and the
' method leaves early.
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

#Region "Tally View"

#Region "Ledger"


#Region "GST4Dup"

    ''' <summary>
    ''' The outer Try discards every exception so none reaches the Excel host. The inner Try stops
    ''' the progress bar and shows the message of any error the nested handlers do not catch.
    ''' </summary>
    Sub GST4Duplicates()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Try
                STartProgressBar()

                Dim cnSteel As Object = Nothing
                Dim rsSteel As Object = Nothing
                Dim i1 As Integer
                Dim qt As QueryTable
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and an ODBC
                    ' driver must match the process architecture, so a different DSN is opened for
                    ' each case.
                    If IntPtr.Size = 4 Then
                        cnSteel = CreateObject("ADODB.Connection")
                        cnSteel.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cnSteel = CreateObject("ADODB.Connection")
                        cnSteel.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                i1 = 1
                Try
                    rsSteel = CreateObject("ADODB.Recordset")
                    ' The Open arguments 1 and 3 are the ADO values for a keyset cursor and
                    ' optimistic locking.
                    rsSteel.CursorLocation = 3 'adUseClient
                    ' Only ledgers whose Parent equals one of these two group names exactly are
                    ' returned. The field names keep their $ prefix in the query.
                    rsSteel.Open("Select $Name As [LedgerName],$Parent As [Parent],$PartyGSTIN As [PartyGSTIN] From Ledger Where $Parent = 'Sundry Debtors' Or $Parent = 'Sundry Creditors'", cnSteel, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The connection opened successfully before the query failed, so it is closed
                    ' here before leaving.
                    If cnSteel IsNot Nothing Then cnSteel.Close()
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference
                ' points to it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "GSTIN_Org"
                Catch ex As Exception
                    ' If a sheet named GSTIN_Org already exists, the current second is appended,
                    ' for example GSTIN_Org_37; when that is taken too, ListOfSheetNames counts on.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("GSTIN_Org_" & Now.Second)
                End Try
                ' The name is read back after the Try so it holds whichever name was actually
                ' applied.
                ActShtName4GSTIN = Globals.ThisAddIn.Application.ActiveSheet.Name

                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' A QueryTable built on a recordset writes the field names as a header row at A1
                ' and the records below it.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsSteel, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")) 'inserting all ledger.. 
                cDs = New DataSet

                ' Finally closes the connection whether Refresh succeeds or throws. A thrown error
                ' then reaches the outer handler, which shows its message.
                Try
                    qt.Refresh()
                Finally
                    cnSteel.Close()
                    cnSteel = Nothing
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' Selection.End(xlToRight) extends the selection from A1 to the last filled
                    ' cell of the header row, so the $ removal that follows touches only the
                    ' headers.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' The three headers are overwritten with fixed names regardless of what the
                    ' replace left in them.
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "PartyGSTIN"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes the rows above it, so the
                    ' header stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                        ' Widening A2:C2 to whole columns left-aligns all three data columns.
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Try 'Here to apply Filter Row.
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter from A1 puts filter drop-downs on the header row of the
                            ' contiguous block.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try

                        Try
                            ' Failures in either call are ignored, so the sheet is kept even if
                            ' they fail.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' If formatting fails, alerts are turned back on. The progress bar is ended
                    ' here, and again on the next line in every case.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
        End Try

    End Sub


#End Region


#End Region
#End Region
End Class
