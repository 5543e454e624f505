' Reads a ledger's opening balance over ODBC and records in OBCB_Status whether it is empty,
' formats date columns of DataGridView1, and writes an opening row and a running closing balance
' into the active Excel sheet. Verify_OpBalClsBal reads the form's Ledger, Txt_StartingPeriod and
' the shared OBCB_Status field. OBCB_Empty expects a header in row 1, data from row 2, and amounts
' in columns F and G.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.OleDb

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    'OBCB

    Private Sub DateSettings(DateFormat As String)
        ' Only columns whose Tag is "D" get the format; all other columns keep their existing
        ' format.
        For Each column As DataGridViewColumn In DataGridView1.Columns
            If column.Tag = "D" Then
                DataGridView1.Columns(column.Index).DefaultCellStyle.Format = DateFormat
            End If
        Next
    End Sub
    Private Sub Verify_OpBalClsBal()
        Try
            Dim ODBC_Conn As New OdbcConnection
            Dim OBCB_DT As New DataTable
            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN name
                ' chosen matches the process bitness, both on port 9000.
                If IntPtr.Size = 4 Then
                    ODBC_Conn = New OdbcConnection("DSN=TallyODBC_9000;" _
                                         & "PORT=9000;" _
                                         & "DRIVER=Tally ODBC Driver;" _
                                         & "SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ODBC_Conn = New OdbcConnection("DSN=TallyODBC64_9000;" _
                                         & "PORT=9000;" _
                                         & "DRIVER=Tally ODBC Driver;" _
                                         & "SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' The ledger name goes through REMOVEALPHA before it is placed inside the
            ' single-quoted literal of the query.
            Dim ldgname As String = GlobalVariable1.REMOVEALPHA(Ledger)
            ' The selected columns are Date, Ledger Name, VrcType, VrcNo and $OpeningBalance, so
            ' index 4 of each result row is the opening balance.
            Dim Cls_String As String = "Select '" & Txt_StartingPeriod.Text & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit From Ledger Where $Name = '" & ldgname & "'"
            Try
                ODBC_Conn.Open()
                Dim OBCB_DTADP As New OdbcDataAdapter(Cls_String, ODBC_Conn)
                OBCB_DTADP.Fill(OBCB_DT)
            Finally
                ODBC_Conn.Close()
            End Try

            ' When no ledger matches the name, the opening balance is reported as empty ("True").
            If OBCB_DT.Rows.Count = 0 Then
                OBCB_Status = "True"

            Else
                ' Each row overwrites OBCB_Status, so with several matching rows the last row
                ' decides.
                For Each row1 As DataRow In OBCB_DT.Rows
                    ' A DBNull or empty-string balance gives "True"; any other value gives
                    ' "False".
                    If IsDBNull(row1.Item(4)) OrElse row1.Item(4) = "" Then
                        OBCB_Status = "True"
                    Else
                        OBCB_Status = "False"
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Inserts an opening row at row 2 and builds a cumulative balance in column H, then highlights
    ''' column G using a temporary filter.
    ''' </summary>
    Private Sub OBCB_Empty()
        'opening balance
        Dim i As Integer
        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' Month, day and year are joined with "/" and have no leading zeros.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Dtp_StartDate_Inv.Value.Month & "/" & Dtp_StartDate_Inv.Value.Day & "/" & Dtp_StartDate_Inv.Value.Year & ""
        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OP"
        Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OP"

        'Opening + closing balance added.
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Closing_Balance"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "0"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H3").Select()
        ' Relative formula H3 = H2 + F3 + G3. For example, with H2 = 0, F3 = 500 and G3 = -200, H3
        ' becomes 300.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+RC[-2]+RC[-1]"

        'Row count
        i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        Globals.ThisAddIn.Application.ActiveSheet.Range("H3").Select()
        Try
            ' Fills the formula from H3 down to the last used row i, so each row adds its F and G
            ' to the row above. Any error from AutoFill is ignored.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("H3:H" & i & ""))
        Catch ex As Exception

        End Try


        Globals.ThisAddIn.Application.ActiveSheet.Range("H2:H" & i & "").Select()
        ' Copying and pasting values turns the running totals into fixed numbers, so later edits
        ' to F or G no longer change column H.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
            .MergeCells = False
        End With
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
            .MergeCells = False
        End With

        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        'Autofilter
        Dim vM As Object
        ' The used-range address is captured before filtering, so the filter covers every data
        ' column.
        vM = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            ' Field 7 is column G counted from the start of the used range, and the filter keeps
            ' rows whose G value is below zero.
            Globals.ThisAddIn.Application.ActiveSheet.Range("" & "" & vM & "").AutoFilter(Field:=7, Criteria1:= _
            "<0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
            ' Extends the selection from G1 down to the end of the contiguous block.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

            With Globals.ThisAddIn.Application.Selection.Font
                .Color = -16776961
                .TintAndShade = 0
            End With
            ' Restores the header cell G1 to the automatic font color after the block was
            ' recolored.
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            With Globals.ThisAddIn.Application.Selection.Font
                .ColorIndex = Excel.Constants.xlAutomatic
                .TintAndShade = 0
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ' A second AutoFilter call on the sheet toggles the filter off again.
            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception

        End Try

    End Sub
End Class
