' Looks up the opening quantity, rate and value of the stock item named in Selected_StockItem
' through a local ODBC source, and stores them in the shared OB_Qty, OB_Rate and OB_Value fields.
' It also turns the text in column 1 of the active Excel sheet into real date values. The two
' routines do not call each other, and either can be used alone.
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports T_CAAT.Module_Assurance_Auditing_30

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "GettingOpbalance()"

    ''' <summary>
    ''' Turns off Excel screen updating and alerts and does not turn them back on. Any error is
    ''' swallowed, so the OB fields keep their earlier values.
    ''' </summary>
    Private Sub GettingOpbalance()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim ODBCcn_STKitems As New Odbc.OdbcConnection
            Dim DT_STKitems As New DataTable
            Dim ST_STKitems As String
            Dim DA_STKitems As Odbc.OdbcDataAdapter
            Try
                ' IntPtr.Size tells the process bitness: 4 picks the 32-bit DSN and 8 picks the
                ' 64-bit one. In any other case the connection has no connection string, so Open
                ' throws and the outer Catch ends the routine silently.
                If IntPtr.Size = 4 Then
                    ODBCcn_STKitems = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ODBCcn_STKitems = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ST_STKitems = ""
            ' Each single quote is doubled, so a name like O'Ring is sent as 'O''Ring' and the
            ' string literal is not cut short.
            ST_STKitems = "Select $Name,$OpeningBalance,$OpeningRate,$OpeningValue From StockItem Where $Name = '" & Replace(Selected_StockItem, "'", "''") & "'"
            ODBCcn_STKitems.Open()
            DA_STKitems = New Odbc.OdbcDataAdapter(ST_STKitems, ODBCcn_STKitems)
            DA_STKitems.Fill(DT_STKitems)
            ODBCcn_STKitems.Close()
            ' Columns 1 to 3 follow $Name in the SELECT. If several rows match, the last one wins,
            ' and if none match, the fields stay unchanged.
            For Each STKrow As DataRow In DT_STKitems.Rows
                OB_Qty = STKrow.Item(1)
                OB_Rate = STKrow.Item(2)
                OB_Value = STKrow.Item(3)
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region 'GettingOpbalance()
    Private Sub Fix_Dates()
        Dim Cur_dateFormat As String = ""
        Cur_dateFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.ToString()
        ' rw is the row count of UsedRange. The loop below starts at row 2, which treats row 1 as
        ' a header.
        Dim rw As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim str As String = "Date"
        Dim c As Integer = 1
        Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns(c).Select()
                ' Dots become slashes, so dotted dates such as 5.3.20 read as 5/3/20 before
                ' parsing.
                Globals.ThisAddIn.Application.Selection.Replace(What:=".", Replacement:="/", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.Columns(c, Missing.Value).entirecolumn.select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            For r As Integer = 2 To rw
                Try
                    If Not (Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value.ToString Is Nothing Or Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value.ToString Is DBNull.Value) Then
                        ' DATEVALUE parses the cell text, and the copy and paste-values step then
                        ' swaps the formula for its serial number. The "m/d/yyyy" format set above
                        ' makes that number show as a date.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).FormulaR1C1 = "=DATEVALUE(""" & Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value & """)"
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.CutCopyMode = False
                    End If
                Catch ex As Exception
                    ' A blank cell fails on .ToString and lands here. Writing the value back to
                    ' itself makes Excel re-read text that can be parsed. Failures are ignored.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).value = Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value
                    Catch
                    End Try
                End Try
            Next
            Try
                Globals.ThisAddIn.Application.Columns(c, Missing.Value).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Screen updating and alerts come back on only on this outer error path.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
