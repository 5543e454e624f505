' Loads the list of group names from an ODBC data source into a new sheet of the active Excel
' workbook, then formats that sheet and saves the workbook. The data flows from an ADO connection,
' through a client-side recordset, into an Excel QueryTable that writes the rows onto the sheet. A
' progress bar is started at entry and closed on each exit path. Failures are reported to the user
' in message boxes rather than raised.
Imports System.ComponentModel.Design
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports AutoUpdaterDotNET
Imports WINCER_GRD
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Screen updating and alerts are turned off first. Only the recordset-failure branch turns
    ''' screen updating back on.
    ''' </summary>
    Private Sub ListOfParents()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim rec As String = Nothing
        Try
            STartProgressBar()
            Dim Qts1 As Microsoft.Office.Interop.Excel.QueryTable
            Dim CONN1 = Nothing
            Dim rs = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN that
                ' matches the host's bitness is opened. Any other size leaves CONN1 as Nothing.
                If IntPtr.Size = 4 Then

                    CONN1 = CreateObject("ADODB.Connection")


                    CONN1.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then


                    CONN1 = CreateObject("ADODB.Connection")

                    CONN1.Open("DSN=TallyODBC64_9000;")

                End If


            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim iMatch = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' In ADO, 3 means a client-side cursor. In the Open call, 1 opens a keyset cursor
                ' and 3 uses optimistic locking.
                rs.CursorLocation = 3


                ' The column is aliased as [Name] and sorted by name, so the sheet receives one
                ' alphabetical column with a header.
                rs.Open("Select $Name As [Name] From Groups Order By $Name", CONN1, 1, 3)

                Try
                    HttpReplace()

                Catch ex As Exception

                End Try
            Catch ex As Exception
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                CONN1.Close()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try

                ' Renaming fails if a sheet with this name already exists. The fallback appends
                ' the current millisecond (0 to 999), for example "ParentsList_437".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ParentsList"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ParentsList_" & Now.Millisecond
            End Try

            Try

                Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound to the open recordset with A1 as its top-left cell. No rows
            ' appear until Refresh runs, and the connection is closed only after that.
            Qts1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            cDs = New DataSet


            Qts1.Refresh()
            CONN1.Close()
            CONN1 = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False


                Globals.ThisAddIn.Application.Cells(1, 1).select


                ' This selects from A1 rightward to the last filled cell of the header row. The
                ' Replace call then strips every "$" from those captions.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes everything above row 2, so
                ' the header stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select


                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True


                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select


                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            Catch ex As Exception
                ' After this message, execution continues to the EndProgressBar call that follows
                ' the Try block, so that method runs twice on this path.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
