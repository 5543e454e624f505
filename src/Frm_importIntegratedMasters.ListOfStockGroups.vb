' Pulls the names of all stock groups from Tally through an ODBC data source into a new worksheet
' of the active workbook, then formats and saves it. The single routine opens an ADO connection,
' runs the query into a client-side recordset, and binds that recordset to a QueryTable anchored
' at A1. The sheet is filled by refreshing that QueryTable, and formatting follows. A progress bar
' started at the top is ended on every exit path.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    Private Sub ListOfStockGroups()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim TallyVersion As String = Nothing

        Try
            STartProgressBar()
            Dim objQueryTalleyData As QueryTable
            Dim db As Object = Nothing
            Dim r As Object = Nothing


            Try

                ' A 32-bit process sees a pointer size of 4 and a 64-bit one sees 8, so the DSN
                ' matching the process bitness is chosen.
                If IntPtr.Size = 4 Then
                    db = CreateObject("ADODB.Connection")
                    db.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    db = CreateObject("ADODB.Connection")
                    db.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Dim VersionCheckCmp As Integer = 1
            Try
                r = CreateObject("ADODB.Recordset")
                ' The arguments 1 and 3 below are the ADO keyset cursor and optimistic lock, with
                ' the client-side cursor set here.
                r.CursorLocation = 3 'adUseClient

                r.Open("Select $Name As [Name] From StockGroup Order By $Name", db, 1, 3)

            Catch ex As Exception

                ' The query failing after a successful connect is treated as Tally having no open
                ' company, and the user is told so.
                Try
                    HttpReplace()
                Catch ex2 As Exception

                End Try
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try
            Try
                HttpReplace()

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try

                ' Sheet names must be unique within a workbook, so a failed rename retries with
                ' the current millisecond appended, e.g. StockGroupList_347.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StockGroupList"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StockGroupList" & "_" & Now.Millisecond
            End Try


            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The recordset serves as the QueryTable's source, so rows reach the sheet only on
            ' Refresh, and the connection is closed only after that.
            objQueryTalleyData = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(r, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            cDs = New DataSet()


            objQueryTalleyData.Refresh()
            db.Close()

            db = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' This selects row 1 from A1 rightward to the last contiguous filled cell, so the
                ' replace below strips any '$' from the header cells only.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(what:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before freezing so that the panes freeze above it, keeping
                ' header row 1 visible.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ex As Exception
                ' A formatting failure skips the remaining steps, including the save, and the
                ' progress bar is ended again below.
                EndProgressBar()

            End Try
            EndProgressBar()


        Catch ex As Exception
            EndProgressBar()

        End Try

    End Sub


End Class
