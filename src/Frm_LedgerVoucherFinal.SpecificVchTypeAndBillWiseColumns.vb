' Strips bill-wise helper columns from the active Excel sheet, moves and labels a closing-balance
' cell, and fills three voucher-type check lists from a local Tally ODBC data source. All Excel
' work runs through the add-in's active sheet and current Selection, so each step first selects a
' range and then acts on Selection, and the order of those calls matters. Each column removal
' finds a header in row 1 and deletes the column built from that cell's address. The three list
' loaders share one query and one filter and differ only in the list they fill. Every error is
' swallowed, so a failed step leaves the sheet or list as it was.
Imports Microsoft.Office.Interop
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Data.OleDb
Imports System.Math
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read in Delete_BillWiseDetailsColumns: if this, Chk_DisplayNarration1 or Chk_Narration1 is
    ''' checked, the Narration column is kept.
    ''' </summary>
    Friend WithEvents Chk_DisplayNarration As CheckBox
    Friend WithEvents Chk_DisplayNarration1 As CheckBox

    ''' <summary>
    ''' Each header is handled in its own Try, so a header that is not present only skips that
    ''' column. Find returns Nothing when nothing matches, calling Select on it throws, and the
    ''' empty Catch moves on to the next header.
    ''' </summary>
    Private Sub Delete_BillWiseDetailsColumns()
        Dim ColumnName As String
        Try
            ' Row 1 is selected before every search so Find looks only in the header row, starting
            ' after the active cell. The selection must be reset each time because the previous
            ' delete changes it.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            ' xlWhole with MatchCase False matches only a cell whose whole content is this header,
            ' in any letter case.
            Globals.ThisAddIn.Application.Selection.Find(What:="Credit_Period", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            ' The found cell's address is passed through REMOVEALPHA, and its result is used on
            ' both sides of ":" for Columns, so that result must be a column reference Columns
            ' accepts.
            ColumnName = Globals.ThisAddIn.Application.Selection.Address
            ColumnName = REMOVEALPHA(ColumnName)
            ' Deleting a column shifts everything to its right one column left. For this reason
            ' each later header is searched for again rather than reusing an earlier address.
            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName & ":" & ColumnName & "").Delete()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="BW_Credit", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim ColumnName2 As String = Globals.ThisAddIn.Application.Selection.Address
            ColumnName2 = REMOVEALPHA(ColumnName2)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName2 & ":" & ColumnName2 & "").Delete()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="BW_Debit", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim ColumnName2 As String = Globals.ThisAddIn.Application.Selection.Address
            ColumnName2 = REMOVEALPHA(ColumnName2)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName2 & ":" & ColumnName2 & "").Delete()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="Ref_Name", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim ColumnName2 As String = Globals.ThisAddIn.Application.Selection.Address
            ColumnName2 = REMOVEALPHA(ColumnName2)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName2 & ":" & ColumnName2 & "").Delete()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="Bill_Type", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim ColumnName2 As String = Globals.ThisAddIn.Application.Selection.Address
            ColumnName2 = REMOVEALPHA(ColumnName2)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName2 & ":" & ColumnName2 & "").Delete()
        Catch ex As Exception
        End Try

        Try
            ' The Narration column is removed only when all three narration checkboxes are
            ' unchecked.
            If Chk_Narration1.Checked = False And Chk_DisplayNarration.Checked = False And Chk_DisplayNarration1.Checked = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' Unlike the searches above, this uses xlPart, so any header that merely contains
                ' "Narration" matches. Only the first such cell after the active cell is deleted.
                Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim ColumnName3 As String = Globals.ThisAddIn.Application.Selection.Address
                ColumnName3 = REMOVEALPHA(ColumnName3)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName3 & ":" & ColumnName3 & "").Delete()

            End If
        Catch ex As Exception
        End Try
        ' Leaves A2 selected once the header cleanup is done, whether or not any column was
        ' deleted.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
    End Sub
    ''' <summary>
    ''' Works on the last row of the used range. It cuts the column E cell into column D, formats
    ''' column D, autofits all columns, then writes "CB" into that column D cell.
    ''' </summary>
    Private Sub UpdateOBAndCB()
        Try
            ' UsedRange.Rows.Count is treated as the last row number, which holds only when the
            ' used range starts at row 1. For example, a used range of A1:H40 gives 40, so E40 is
            ' cut and pasted to D40.
            Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("E" + CStr(RowCount) + "").Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Range("D" + CStr(RowCount) + "").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            ' Column D is set to left-aligned, unwrapped, unindented and unmerged, so the moved
            ' value and the label show on one line.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
            With Globals.ThisAddIn.Application.Selection

                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("D" + CStr(RowCount) + "").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CB"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try
    End Sub

#Region "Specific Voucher Type"
    ''' <summary>
    ''' Fills Chk_Ext_VchType1. The list is cleared first so repeated calls do not duplicate
    ''' entries. A failure at any point leaves the list empty or only partly filled.
    ''' </summary>
    Private Sub SpecificVchTypeIn_InputTab()
        Chk_Ext_VchType1.Items.Clear()

        Try
            Dim MyOdbcConn As Odbc.OdbcConnection = New Odbc.OdbcConnection
            Dim SQLString As String
            Dim Dt1 As New DataTable
            Try
                ' IntPtr.Size picks the DSN by process bitness: 4 selects the 32-bit DSN and 8 the
                ' 64-bit one. For any other size the connection keeps no connection string, so
                ' Open throws and the outer Catch ends the method.
                If IntPtr.Size = 4 Then
                    MyOdbcConn = New Odbc.OdbcConnection(
                                      "DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    MyOdbcConn = New Odbc.OdbcConnection(
                                      "DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch odbcEx As Exception

            End Try

            ' Returns one column per voucher type, keeping only types whose $_TotalVouchers is
            ' above 1. A type with 1 voucher is dropped and one with 2 is listed.
            SQLString = "Select $MailingName As [Name] From VoucherType Where $_TotalVouchers > 1"
            Dim My_Adapter As Odbc.OdbcDataAdapter
            ' Open sits outside the inner Try, so if it fails the Finally below does not run and
            ' control goes straight to the outer Catch.
            MyOdbcConn.Open()

            My_Adapter = New Data.Odbc.OdbcDataAdapter(SQLString, MyOdbcConn)

            Try
                My_Adapter.Fill(Dt1)
            Finally
                ' The connection is closed and disposed whether or not Fill succeeds.
                MyOdbcConn.Close()
                MyOdbcConn.Dispose()
            End Try

            For Each row As DataRow In Dt1.Rows
                ' Skips DBNull and empty names, since a late-bound comparison of an empty string
                ' with Nothing is True.
                If IsDBNull(row.Item(0)) OrElse row.Item(0) = Nothing Then
                    Continue For
                End If
                ' Any name containing this text is left out; the Contains check is case-sensitive.
                If row.Item(0).ToString.Contains("Profit & Loss A/c") Then
                    Continue For
                End If
                Chk_Ext_VchType1.Items.Add(row.Item(0))

            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same query, connection choice and filters as SpecificVchTypeIn_InputTab, but fills
    ''' Chk_Ext_VchType. Changes to one loader need to be mirrored in the other two to keep the
    ''' lists consistent.
    ''' </summary>
    Private Sub SpecificVchTypeIn_ExtractTab()
        Chk_Ext_VchType.Items.Clear()

        Try
            Dim MyOdbcConn As Odbc.OdbcConnection = New Odbc.OdbcConnection
            Dim SQLString As String
            Dim Dt1 As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    MyOdbcConn = New Odbc.OdbcConnection(
                                      "DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    MyOdbcConn = New Odbc.OdbcConnection(
                                      "DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch odbcEx As Exception

            End Try

            SQLString = "Select $MailingName As [Name] From VoucherType Where $_TotalVouchers > 1"
            Dim My_Adapter As Odbc.OdbcDataAdapter
            ' As in the other loaders, an Open failure bypasses the Finally and is swallowed by
            ' the outer Catch.
            MyOdbcConn.Open()

            My_Adapter = New Data.Odbc.OdbcDataAdapter(SQLString, MyOdbcConn)

            Try
                My_Adapter.Fill(Dt1)
            Finally
                MyOdbcConn.Close()
                MyOdbcConn.Dispose()
            End Try

            For Each row As DataRow In Dt1.Rows
                If IsDBNull(row.Item(0)) OrElse row.Item(0) = Nothing Then
                    Continue For
                End If
                If row.Item(0).ToString.Contains("Profit & Loss A/c") Then
                    Continue For
                End If
                Chk_Ext_VchType.Items.Add(row.Item(0))

            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same logic again, filling Chk_Ext_VchType2, the third list kept in step with the other two.
    ''' </summary>
    Private Sub SpecificVchTypeIn_MonthlyTab()
        Chk_Ext_VchType2.Items.Clear()

        Try
            Dim MyOdbcConn As Odbc.OdbcConnection = New Odbc.OdbcConnection
            Dim SQLString As String
            Dim Dt1 As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    MyOdbcConn = New Odbc.OdbcConnection(
                                      "DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    MyOdbcConn = New Odbc.OdbcConnection(
                                      "DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch odbcEx As Exception

            End Try

            SQLString = "Select $MailingName As [Name] From VoucherType Where $_TotalVouchers > 1"
            Dim My_Adapter As Odbc.OdbcDataAdapter
            MyOdbcConn.Open()

            My_Adapter = New Data.Odbc.OdbcDataAdapter(SQLString, MyOdbcConn)

            Try
                My_Adapter.Fill(Dt1)
            Finally
                MyOdbcConn.Close()
                MyOdbcConn.Dispose()
            End Try

            ' Rows are added in the order the ODBC source returns them; no sorting or duplicate
            ' check is applied.
            For Each row As DataRow In Dt1.Rows
                If IsDBNull(row.Item(0)) OrElse row.Item(0) = Nothing Then
                    Continue For
                End If
                If row.Item(0).ToString.Contains("Profit & Loss A/c") Then
                    Continue For
                End If
                Chk_Ext_VchType2.Items.Add(row.Item(0))

            Next
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
