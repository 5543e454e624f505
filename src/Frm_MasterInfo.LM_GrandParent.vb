' Builds a worksheet that lists each row of the Groups table with its name and parent, read over
' ODBC through ADO. LM_GrandParent opens a connection whose data source name depends on process
' bitness, runs one SELECT into a client-side recordset, and hands that recordset to a new sheet's
' QueryTable. After the refresh copies the rows in, it closes the recordset and the connection,
' then renames and formats the sheet with a frozen, bold, filtered header row. A failure to
' connect or query shows a message box and exits, while later formatting failures are swallowed by
' nested Try blocks.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Excel = Microsoft.Office.Interop.Excel
Imports ListBox = System.Windows.Forms.ListBox
Imports ListView = System.Windows.Forms.ListView
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports TaskScheduler
Imports WINCER_Tab

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "LM Grand Parent"

    Sub LM_GrandParent()
        ' Screen updating and alerts stay off for the whole build. Only the connection and query
        ' failure paths below turn screen updating back on before exiting.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Try
                Dim SQLFind As String = Nothing
                Dim SQLCond As String = Nothing
                Dim SQLFrom As String = Nothing


                SQLFind = "$Name As [Parent], $Parent As [GrandParent]"
                SQLFrom = "Groups"

                Dim LMParentQt As Excel.QueryTable
                Dim Connection As Object = Nothing
                Dim cmd As Object = Nothing
                Dim field As Integer

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the host's bitness. Any failure to open is reported as the
                    ' data source not being available.
                    If IntPtr.Size = 4 Then
                        Connection = CreateObject("ADODB.Connection")
                        Connection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        Connection = CreateObject("ADODB.Connection")
                        Connection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                field = 1

                Try
                    cmd = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic. This client-side recordset is what the
                    ' QueryTable below takes as its connection.
                    cmd.CursorLocation = 3
                    cmd.Open("Select " & SQLFind & " From " & SQLFrom & "" & SQLCond & "", Connection, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The connection is already open at this point, so it is closed before
                    ' leaving. The recordset failed to open and has nothing to close.
                    If Connection IsNot Nothing Then Connection.Close()
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                GFName = "LM - Groups"

                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming fails if a sheet with that name already exists. The fallback
                    ' appends the current second, so a run at 10:15:37 names the sheet
                    ' "Mst_LM_GrandParent_37". If that name is also taken, the exception reaches
                    ' the outer Catch, which only ends the progress bar.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_GrandParent"
                Catch a As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_GrandParent_" & Now.Second
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The QueryTable is bound to the open recordset. It writes the field names in row
                ' 1 and the data rows below them, starting at A1 of the newly added active sheet.
                LMParentQt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                LMParentQt.Refresh()
                ' Closing must come after Refresh, because the rows are read from the recordset
                ' during the refresh. Once copied, the data lives in the sheet.
                cmd.Close()
                Connection.Close()
                Connection = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    With Globals.ThisAddIn.Application.ActiveSheet
                        ' Selects from A1 rightwards to the last filled header cell. With the two
                        ' queried fields this is A1:B1, so the "$" strip touches only the header
                        ' row.
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select() ' Using the macro to select the data.
                    End With
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
        , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
        , ReplaceFormat:=False)
                    ' The headers are then set outright, so the result is the same whatever field
                    ' names came back from the source.
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "GrandParent"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes everything above it,
                    ' which keeps the header row in view while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select
                        ' Expands A2:B2 to the whole of columns A and B, header cells included.
                        ' The left alignment here therefore overrides the centering just applied
                        ' to A1 and B1.
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter on A1 adds filter drop-downs across the contiguous header
                            ' row.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try
                ' Reached after formatting succeeds or after its failure is caught above. In the
                ' second case the progress bar is ended twice.
                EndProgressBar()

            Catch ex As Exception
                EndProgressBar()
            End Try
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
