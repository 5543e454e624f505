' Reshapes a voucher export in the Excel workbook that hosts the add-in so each voucher takes as
' many rows as its count in a grouped query, with inventory columns beside them.
' Classify_LedgerName runs its steps in a fixed order, each in its own Try whose catch swallows
' errors, so a failed step lets the next one run on whatever the sheet now holds. In order, it
' counts rows per voucher number on the starting sheet, reads those counts back from the exported
' result sheet, and inserts blank rows under each voucher on the First_ShtName sheet. It then
' fills blanks in five key columns from above, pastes six columns from the Inv_DeletedShtName
' sheet, formats them, and may drop the Narration column. Steps hand data on through shared fields
' such as Ary_VchNo and Ary_CntVchNo, and through the sheet and cell each step leaves selected.
#Region "Imports"
Imports System.Data.SqlClient
Imports System.Text
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports System.Drawing.Printing
Imports System
Imports System.Linq
Imports System.Data.OleDb
Imports WINCER_GRD.GridViewExt
Imports WINCER_GRD.CnctonsExt
Imports System.Drawing
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Drawing.Text
Imports System.Reflection.Emit
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls
Imports System.Security.Policy
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports T_CAAT.GlobalVariable1
Imports T_CAAT.GlobalVariable
Imports System.Web.UI
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.Serialization.Formatters
Imports System.Globalization.CultureInfo
#End Region
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Tools.Ribbon
Imports System.Net.WebRequestMethods
Imports System.Windows.Forms.Design.AxImporter
Imports WINCER_Tab.CustomTabControl
Imports System.Web.UI.WebControls.Expressions
Imports System.Web.UI.WebControls.DataBoundLiteralControl
Imports WINCER_GRD
Imports WINCER_PF.PpMsg
Imports System.Web
Imports Microsoft.Win32.TaskScheduler
Imports WINCER_PF
Imports Mixpanel
Imports System.Threading.Thread
Imports System.Windows.Forms.LinkLabel
Imports System.Runtime.CompilerServices
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.FileIO
Imports System.Security
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub Classify_LedgerName()
        Dim Sl_Sht As String
        Dim Exported As Boolean = False
        Try
            ' With alerts off, the sheet deletions later in this method go ahead without a
            ' confirmation prompt, and the many Select calls below do not redraw the window.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim sltShtName, InnerColumnName, LedgerVoucher_Query_Str1, LedgerVoucher_Query As String
            ' The query reads the sheet that is active when the method starts, so the caller must
            ' have the voucher data sheet active.
            sltShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

            GFName = "LedgerVoucher_Classify"
            InnerColumnName = "VchNo"
            ' For a sheet named Data this gives one row per distinct VchNo from [Data$], in
            ' ascending order, with its row count. IsNull yields a non-null True or False, so
            ' COUNT counts every row in the group, and blank voucher numbers form a group of their
            ' own.
            LedgerVoucher_Query_Str1 = "Select [" & InnerColumnName & "] As ClassifyOn_VchNo,COUNT(IsNull([" & InnerColumnName & "])) As CountOf" & InnerColumnName & " FROM [" & sltShtName & "$] Group By [" & InnerColumnName & "] Order By [" & InnerColumnName & "] Asc"
            gREQryStr = LedgerVoucher_Query_Str1

            LedgerVoucher_Query = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            Dim FrmNav As FrmNavigate = New FrmNavigate()
            With FrmNav
                ' When the result step succeeds and its first table has rows, the navigator form
                ' writes the result to the workbook and Exported is set. An empty result leaves
                ' the whole method here, so no later step runs.
                If FrmResultsEarlyBinding() = True Then
                    Dim RecCnt As Integer = cDs.Tables(0).Rows.Count
                    If RecCnt = 0 Then
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    .LoadClassify()
                    .ExportToExcel()
                    Exported = True
                End If
            End With

        Catch ex As Exception

        End Try

        ' This block reads the active sheet and then deletes it, only once the export above has
        ' run.
        Try
            Dim lastrow, h As Integer
            Dim VoucherNumber As String
            Dim TallyVoucherNumberCount As String
            ' The name is taken and the arrays are emptied before the Exported check, so a failed
            ' export leaves the row-insertion loop below with nothing to loop over.
            Org_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Ary_VchNo.Clear()
            Ary_CntVchNo.Clear()
            If Not Exported Then Exit Try

            ' The used row count is taken as the last row, which holds only while the used range
            ' starts at row 1. Row 1 is the header, and columns A and B are read as the voucher
            ' number and its count.
            lastrow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            For h = 2 To lastrow 'Loop row start
                VoucherNumber = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & h & "").Value
                Ary_VchNo.Add(VoucherNumber)

                TallyVoucherNumberCount = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & h & "").Value
                Ary_CntVchNo.Add(TallyVoucherNumberCount)

            Next 'Loop row end
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Org_ShtName).Delete()
        Catch ex As Exception

        End Try

        Try
            Dim Jh, h, L As Integer
            ' If First_ShtName cannot be selected, the outer catch skips every row insertion.
            Globals.ThisAddIn.Application.Sheets(First_ShtName).Select()
            For Jh = 0 To Ary_VchNo.Count - 1

                ' Each search starts after the cell the previous match left selected, so vouchers
                ' listed in the same order as column E are found by moving down the sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Exact, case-insensitive match in column E, searching on from the active cell and
                ' wrapping. If the number is not found, Find returns Nothing and this voucher is
                ' skipped.
                Dim FoundVch As Excel.Range = Globals.ThisAddIn.Application.Selection.Find(What:=Ary_VchNo.Item(Jh).ToString() & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False)
                If FoundVch Is Nothing Then Continue For
                FoundVch.Select()
                Dim Addr_Jh As String
                Dim Chkh_BreakInst As Integer
                Addr_Jh = Globals.ThisAddIn.Application.Selection.Address()

                ' The result of REMOVENUMERIC goes through CInt and is used as the row of the
                ' match. For a match at $E$10, Chkh_BreakInst is 11, the row just below it.
                Addr_Jh = REMOVENUMERIC(Addr_Jh)
                Chkh_BreakInst = CInt(Addr_Jh) + 1
                Try
                    Dim KjCnt As String
                    KjCnt = Ary_CntVchNo.Item(Jh).ToString()
                    ' For a count of 3 at row 10, two rows are inserted at row 11, each one
                    ' pushing the earlier one down. Rows 11 and 12 end up blank, and the voucher's
                    ' block covers rows 10 to 12. A count of 1 or less inserts nothing. A count
                    ' that is not numeric throws into the inner catch, which skips only that
                    ' voucher.
                    h = KjCnt
                    If h = 1 Then
                    Else
                        For L = 1 To h - 1
                            Globals.ThisAddIn.Application.Rows(Chkh_BreakInst & ":" & Chkh_BreakInst & "").Select()
                            Globals.ThisAddIn.Application.Selection.Insert(Excel.XlDirection.xlDown, Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Next L
                    End If

                Catch ex As Exception

                End Try
            Next Jh
        Catch ex As Exception

        End Try

        Try
            Dim Col_Count As Integer
            Dim tAryClName, rAryClName As String
            Dim rColumnTypeCol, TtlRowAryShtColSelectNxtLetrCharTotal As Integer
            Dim Ary_ColumsName As ArrayList
            Dim ary As String
            Dim q As Integer

            ' These five columns get the blank rows inserted above filled downwards from the row
            ' before.
            Ary_ColumsName = New ArrayList
            Ary_ColumsName.Add("Date")
            Ary_ColumsName.Add("LedgerName")
            Ary_ColumsName.Add("CorrLedgerName")
            Ary_ColumsName.Add("VchType")
            Ary_ColumsName.Add("VchNumber")

            ' Sl_Sht is the sheet left active by the row insertion, which is First_ShtName when
            ' that step worked. The fill below is built on First_ShtName, so the blanks found here
            ' line up with it only when both are the same sheet.
            Sl_Sht = Globals.ThisAddIn.Application.ActiveSheet.Name

            tAryClName = Nothing
            rAryClName = Nothing
            rColumnTypeCol = 0
            ' Col_Count holds a row count. It is read after the rows were inserted, so it includes
            ' them, and it bounds every range below.
            Col_Count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            TtlRowAryShtColSelectNxtLetrCharTotal = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count


            For q = 0 To Ary_ColumsName.Count - 1
                tAryClName = Ary_ColumsName(q).ToString
                rAryClName = System.Text.RegularExpressions.Regex.Replace(tAryClName, "[^A-Za-z0-9_]", "")

                Try
                    Dim i As Integer
                    Dim tRowAryShtColSelectValueHideCell, rRowAryShtColSelectValueHideCell As String

                    ' Headers are scanned from left to right and the first match wins, so when two
                    ' stripped names are equal only the leftmost column is used.
                    For i = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        tRowAryShtColSelectValueHideCell = Nothing
                        tRowAryShtColSelectValueHideCell = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value()

                        ' An empty header cell gives Nothing here, read as an empty string so the
                        ' search goes on. If no header matches, rColumnTypeCol keeps the previous
                        ' column, or 0 on the first pass. Spaces and punctuation are stripped from
                        ' both sides, so "Vch Number" matches "VchNumber".
                        rRowAryShtColSelectValueHideCell = System.Text.RegularExpressions.Regex.Replace(tRowAryShtColSelectValueHideCell & "", "[^A-Za-z0-9_]", "")
                        If rRowAryShtColSelectValueHideCell = rAryClName Then
                            rColumnTypeCol = i
                            Exit For
                        Else

                        End If
                    Next i

                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.Worksheets(Sl_Sht).Select()

                Dim ranges As Excel.Range
                ' Data is taken from row 3 down. If no header matched on the first pass, the
                ' column is 0, building the range throws, and the outer catch ends this whole
                ' block.
                ranges = Globals.ThisAddIn.Application.Worksheets(Sl_Sht).Range(Globals.ThisAddIn.Application.Cells(3, rColumnTypeCol), Globals.ThisAddIn.Application.Cells(Col_Count, rColumnTypeCol))
                Globals.ThisAddIn.Application.Worksheets(Sl_Sht).Select()
                ary = ""
                ary = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                Dim cell As Excel.Range
                Dim AryForColumnRange As String = Nothing
                Try
                    ' A cell that reads as empty is cleared outright, formats included, so
                    ' SpecialCells below sees it as a true blank. An empty cell gives Nothing,
                    ' which VB treats as equal to an empty string. A number is read as its text,
                    ' so 0 is kept.
                    For Each cell In ranges

                        AryForColumnRange = cell.Value()
                        If AryForColumnRange = "" Then
                            cell.Clear()
                        Else

                        End If
                    Next
                    ranges.Select()
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.Worksheets(Sl_Sht).Select()

                Dim NoRh As Integer
                NoRh = 1
                ranges.Select()
                Try
                    For Each cell In ranges

                        AryForColumnRange = cell.Value()
                        If AryForColumnRange = "" Then
                            ' An address such as $E$5 splits on "$" into an empty string, E and 5,
                            ' so item 2 is the row, 5. If no cell is empty, NoRh stays 1 and the
                            ' range below starts at the header row.
                            NoRh = Split(cell.Address, "$")(2)
                            Exit For
                        Else

                        End If
                    Next
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.Worksheets(First_ShtName).Select()
                Dim ranges1 As Excel.Range
                ' The fill range runs from that first empty row down to the last used row, in the
                ' same column of First_ShtName.
                ranges1 = Globals.ThisAddIn.Application.Worksheets(First_ShtName).Range(Globals.ThisAddIn.Application.Cells(NoRh, rColumnTypeCol), Globals.ThisAddIn.Application.Cells(Col_Count, rColumnTypeCol))

                ranges1.Select()

                Try
                    ' Only the blank cells stay selected, and each gets a formula pointing one row
                    ' up. In a run of blanks each one refers to the blank above it, so the whole
                    ' run takes the last value above the run: Cash, blank, blank, Bank, blank
                    ' becomes Cash, Cash, Cash, Bank, Bank. With no blanks in the range,
                    ' SpecialCells throws and the fill is skipped for this column only.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    With ranges1
                        ' Writing the values back onto the range swaps the formulas for the values
                        ' they show, so the cells no longer depend on the row above.
                        ranges1.Value = ranges1.Value
                    End With

                    ' The selection still holds only the cells just filled, so only they get the
                    ' saved format.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = ary
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception
                End Try
            Next q

        Catch ex As Exception

        End Try

        Try
            Dim TtlRowAryShtColSelectNxtLetrCharTotal As Integer
            TtlRowAryShtColSelectNxtLetrCharTotal = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' The six headers go just past the last used column of the active sheet, which the
            ' previous block leaves as First_ShtName. With columns A to J in use, they land in K
            ' to P.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, TtlRowAryShtColSelectNxtLetrCharTotal + 1).Value = "Items"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, TtlRowAryShtColSelectNxtLetrCharTotal + 2).Value = "Quantity"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, TtlRowAryShtColSelectNxtLetrCharTotal + 3).Value = "UOM"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, TtlRowAryShtColSelectNxtLetrCharTotal + 4).Value = "Rate"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, TtlRowAryShtColSelectNxtLetrCharTotal + 5).Value = "DebitValue"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, TtlRowAryShtColSelectNxtLetrCharTotal + 6).Value = "CreditValue"

            GlobalVariable1.STATUSCODE = 0

            Dim Col_Count As Integer

            Globals.ThisAddIn.Application.Sheets(Inv_DeletedShtName).Select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select()
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
            Catch ex As Exception
            End Try
            ' This is the last used row of Inv_DeletedShtName. Rows are pasted by position, so row
            ' n there lands beside row n of First_ShtName.
            Col_Count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:H" & Col_Count & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.Sheets(First_ShtName).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, TtlRowAryShtColSelectNxtLetrCharTotal + 1).Select()
            ' Only values are pasted, starting at row 2 under the first new header, so the six
            ' copied columns sit under the six headers written above.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone,
            SkipBlanks:=False, Transpose:=False)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ' Clearing the copy mode ends the pending copy before its source sheet is deleted.
            Globals.ThisAddIn.Application.CutCopyMode = CType(0, XlCutCopyMode)

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Inv_DeletedShtName).Delete()

            Globals.ThisAddIn.Application.Sheets(First_ShtName).Select()


            Globals.ThisAddIn.Application.ActiveSheet.Columns().AutoFit()
        Catch ex As Exception

        End Try

        Try

            'Items Start
            Globals.ThisAddIn.Application.Rows("1:1").Select()
            ' Each header is found by an exact match in row 1. If a header is missing, Find
            ' returns Nothing, the chained Select throws, and the rest of this formatting block is
            ' skipped.
            Globals.ThisAddIn.Application.Selection.Find(What:="Items", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()


            Dim ItmsID As String
            ItmsID = Globals.ThisAddIn.Application.Selection.Address()
            ' The header's address, such as $K$1, is passed to REMOVEALPHA, and the result is used
            ' as the column letter in Columns below.
            ItmsID = REMOVEALPHA(ItmsID)

            Globals.ThisAddIn.Application.ActiveSheet.Columns(ItmsID & ":" & ItmsID & "").Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            'Items End
            'Qty Start
            Globals.ThisAddIn.Application.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="Quantity", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim QtyID As String
            QtyID = Globals.ThisAddIn.Application.Selection.Address()
            QtyID = REMOVEALPHA(QtyID)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(QtyID & ":" & QtyID & "").Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            'Qty End
            'UOM Start
            Globals.ThisAddIn.Application.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="UOM", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim UOMID As String
            UOMID = Globals.ThisAddIn.Application.Selection.Address()
            UOMID = REMOVEALPHA(UOMID)

            Globals.ThisAddIn.Application.ActiveSheet.Columns(UOMID & ":" & UOMID & "").Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            'UOM End
            'Rate Start
            Globals.ThisAddIn.Application.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="Rate", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim RateID As String
            RateID = Globals.ThisAddIn.Application.Selection.Address()
            RateID = REMOVEALPHA(RateID)

            Globals.ThisAddIn.Application.ActiveSheet.Columns(RateID & ":" & RateID & "").Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            'Rate End
            'DebitVlue Start
            Globals.ThisAddIn.Application.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="DebitValue", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim DbtID As String
            DbtID = Globals.ThisAddIn.Application.Selection.Address()
            DbtID = REMOVEALPHA(DbtID)

            Globals.ThisAddIn.Application.ActiveSheet.Columns(DbtID & ":" & DbtID & "").Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Columns(DbtID & ":" & DbtID & "").Select()
            ' The Comma style goes only on the debit and credit columns, on top of right
            ' alignment.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            'DebitVlue End
            'CreditVlue Start
            Globals.ThisAddIn.Application.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="CreditValue", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim CrdtID As String
            CrdtID = Globals.ThisAddIn.Application.Selection.Address()
            CrdtID = REMOVEALPHA(CrdtID)

            Globals.ThisAddIn.Application.ActiveSheet.Columns(CrdtID & ":" & CrdtID & "").Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Columns(CrdtID & ":" & CrdtID & "").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            'CreditVlue End
            Globals.ThisAddIn.Application.ActiveSheet.Range(ItmsID & "1:" & CrdtID & "1").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlBoth
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        Try
            ' The Narration column is kept only when Chk_Narration1 is ticked. Otherwise its
            ' header is found in row 1 and the whole column is deleted, which shifts later columns
            ' left. A missing header throws and is swallowed, so nothing is deleted.
            If Chk_Narration1.Checked = True Then
            Else
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                Dim NrtnID As String
                NrtnID = Globals.ThisAddIn.Application.Selection.Address()
                NrtnID = REMOVEALPHA(NrtnID)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(NrtnID & ":" & NrtnID & "").EntireColumn.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End If

        Catch ex As Exception

        End Try

        ' This runs outside any Try, so the sheet left active is recorded even when every step
        ' above failed. It does not run when the empty result made the method return early.
        Sl_Sht = Globals.ThisAddIn.Application.ActiveSheet.Name
        Ary_AppendFileNames.Add(Sl_Sht)

    End Sub

End Class
