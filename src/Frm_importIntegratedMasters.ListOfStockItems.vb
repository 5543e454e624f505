' Pulls the names of all stock items from the open Tally company over ODBC into a new Excel sheet,
' then formats the sheet and saves the workbook. ListOfStockItems opens an ADODB connection and
' reads the names into a recordset. It binds that recordset to an Excel QueryTable at A1 and
' refreshes it to copy the rows. It then tidies the header row and freezes it. The progress bar
' started at entry is ended on each exit path, including every error branch.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Data
Imports Microsoft.VisualBasic
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    Private Sub ListOfStockItems()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim query As Microsoft.Office.Interop.Excel.QueryTable
        Dim conn As Object
        Dim tdy As String
        tdy = Nothing
        Dim yr As Integer
        Dim rst As Object
        Dim Sh As Object
        Dim FN As Integer
        Dim chName As String
        Try
            GlobalVariable1.STartProgressBar()
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the host Excel process.
                If IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Opening fails when the ODBC server cannot be reached, so the progress bar is
                ' closed before leaving.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            FN = 1
            Try

                rst = CreateObject("ADODB.Recordset")

                ' In ADO, 3 is adUseClient; the Open call below uses 1 (adOpenKeyset) and 3
                ' (adLockOptimistic).
                rst.CursorLocation = 3
                ' Tally field names carry a "$" prefix. The alias gives the column the header
                ' "Name", and rows arrive sorted by name.
                rst.Open("Select $Name As [Name] From StockItem Order By $Name", conn, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' The query fails when no company is loaded in Tally, so the connection is closed
                ' and screen updating restored before the message.
                GlobalVariable1.HttpReplace()

                conn.Close()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub
            End Try

            Try

                GlobalVariable1.HttpReplace()

            Catch ex1 As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.name = "StockItemsList"

            Catch ex As Exception
                ' Sheet names must be unique in a workbook. If "StockItemsList" already exists,
                ' the rename throws and the current millisecond (0–999) is appended, e.g.
                ' "StockItemsList_457".
                Globals.ThisAddIn.Application.ActiveSheet.name = "StockItemsList" & "_" & Now.Millisecond
            End Try

            Try

                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable reads from the live recordset, so rst and conn stay open until
            ' Refresh has copied the rows.
            query = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(rst, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet


            query.Refresh()
            rst.Close()
            rst = Nothing
            conn.Close()
            conn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Removes any "$" left in the cells from A1 across to the last filled column of
                ' the header row.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                   :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                   ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes keeps everything above it, the header row, in
                ' view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' These row 1 settings come after the used range was aligned top-left, so they
                ' override it for the header only.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            Catch ex As Exception
                ' Formatting and saving errors are swallowed here; EndProgressBar is then called
                ' again below.
                GlobalVariable1.EndProgressBar()
            End Try

            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Shows the message of any error not handled by the inner blocks.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
