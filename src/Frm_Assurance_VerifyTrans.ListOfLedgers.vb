' Builds a worksheet listing every ledger's name, parent and primary group, read from an ODBC data
' source through late-bound ADO objects. The sequence is strict: open the connection, open a
' client-side recordset, add and name a new sheet, bind a QueryTable to the recordset, and refresh
' it to copy the rows. The recordset and connection are then closed, and the sheet is formatted.
' If the connection or query fails, the progress bar is ended, a message is shown, screen updating
' is restored and the method returns early.
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every step after the data load sits inside swallowed Try blocks, so a formatting error
    ''' leaves a partly formatted sheet rather than stopping the user.
    ''' </summary>
    Private Sub ListOfLedgers()
        Try
            Dim qt As Excel.QueryTable
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each bitness
                ' uses its own DSN.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim U As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor, and the arguments 1 and 3 request
                ' a keyset cursor with optimistic locking.
                rs.CursorLocation = 3
                rs.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers", cn, 1, 3)
            Catch ex As Exception
                ' The connection opened above must be closed here because the early exit skips the
                ' cleanup in the Finally block further down.
                cn.Close()
                cn = Nothing
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later call works through
            ' ActiveSheet.
            GFName = "List of Ledgers"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers"
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming throws when "ListofLedgers" already exists in the workbook, so the
                ' current millisecond is appended instead, giving a name such as
                ' "ListofLedgers_347".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers_" & Now.Millisecond
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Try
                ' The QueryTable is anchored at A1, so Refresh writes the field captions in row 1
                ' and the ledger rows from row 2 down.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                qt.Refresh()
            Finally
                ' Refresh has already copied the rows into the sheet, so the recordset and
                ' connection are no longer needed.
                rs.Close()
                rs = Nothing
                cn.Close()
                cn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' This selects the contiguous filled header cells from A1 to the right, so the "$"
                ' removal affects only row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' The headers are written explicitly, so row 1 is correct whatever captions the
                ' query produced.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' FreezePanes freezes the rows above the selection, so selecting row 2 keeps the
                ' header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' When row 2 has nothing in columns 1 to 5, the query returned no rows, so the
                    ' whole sheet is cleared and replaced by a single message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found" 'Sets the value of the cell as "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                ' UsedRange includes the header row, so 50 ledgers give a count of 51, and the
                ' no-records message gives 1.
                LedgersCnt = (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub
End Class
