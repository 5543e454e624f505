' Exports the preview grid into a new worksheet added after the last sheet of the active workbook
' in the host Excel application. Visible grid columns are copied into a DataTable, seven known
' columns are moved to the front, and then a header row and one sheet row per grid row are
' written. Date columns are stored as OLE Automation serial numbers and shown with a
' day-month-year format. When IsOptionalValue is set, an "IS Optional" column filled with "Yes" is
' appended. The F and G columns then get a numeric format, the statistics export may run, and the
' workbook is saved, with EndPrb called on both success and failure.
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports Newtonsoft.Json
Partial Public Class Frm_BankStatementPreview
    Inherits System.Windows.Forms.Form

    Protected Sub AddDataToExcel()
        Try
            WINCER_PF.processThread.Show("Exporting to excel...Please wait")
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' Excel activates a newly added sheet, so every ActiveSheet reference below targets
            ' this sheet.
            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), , Excel.XlSheetType.xlWorksheet)
            Try
                ' If naming fails, the sheet keeps Excel's default name and finalsheetname keeps
                ' its previous value.
                sheetnameSaved = ListOfSheetNames("BankStatement")
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnameSaved
                finalsheetname = sheetnameSaved
            Catch ex As Exception

            End Try

            ' Only visible grid columns are copied, keyed by column Name, with HeaderText kept as
            ' the caption that later becomes the sheet header.
            Dim DTBankstatementData As DataTable = New DataTable()
            For Each col As DataGridViewColumn In dgv_PreviewData.Columns
                If col.Visible = True Then
                    DTBankstatementData.Columns.Add(col.Name)
                    DTBankstatementData.Columns(col.Name).Caption = col.HeaderText
                End If
            Next

            For Each item As DataGridViewRow In dgv_PreviewData.Rows
                Dim DRBankDTData As DataRow = DTBankstatementData.NewRow
                For Each dc As DataColumn In DTBankstatementData.Columns
                    ' Each cell is looked up by column name, so hidden grid columns never reach
                    ' the sheet.
                    DRBankDTData(dc.ColumnName) = item.Cells(dc.ColumnName).Value
                Next

                DTBankstatementData.Rows.Add(DRBankDTData)
            Next
            ' The columns are moved in order to positions 0 to 6, and the remaining columns keep
            ' their relative order after them. If a column is missing, the exception skips the
            ' later moves but keeps the earlier ones.
            Try
                DTBankstatementData.Columns("SlNo").SetOrdinal(0)
                DTBankstatementData.Columns("TrDate").SetOrdinal(1)
                DTBankstatementData.Columns("Led_Name").SetOrdinal(2)
                DTBankstatementData.Columns("VchType").SetOrdinal(3)
                DTBankstatementData.Columns("VchNumber").SetOrdinal(4)
                DTBankstatementData.Columns("Debit").SetOrdinal(5)
                DTBankstatementData.Columns("Credit").SetOrdinal(6)
            Catch ex As Exception

            End Try
            Dim dv As DataView = New DataView()
            dv = DTBankstatementData.DefaultView
            ' No sort or filter is set on the default view, so the copy has the same rows in the
            ' same order.
            Dim dt As DataTable = dv.ToTable()
            Dim RowPosXl, RowPosDt As Integer
            RowPosXl = 0
            RowPosDt = 0
            Dim DtTempVar As Date = Nothing
            Dim DtTempvarStr As String = Nothing
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True

            ' The highlighted header width depends on the flags: 8 columns (A–H) with neither
            ' flag, 12 with CC only, 13 with BW only, and 17 with both.
            If CCAvailable = False And BWAvailable = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H1").Select()
            ElseIf (CCAvailable = True) And BWAvailable = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
            ElseIf CCAvailable = False And BWAvailable = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:M1").Select()
            ElseIf (CCAvailable = True) And BWAvailable = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Q1").Select()
            End If

            With Globals.ThisAddIn.Application.Selection.Font
                .Color = -16776961
                .TintAndShade = 0
            End With

            For Each dc As DataColumn In dt.Columns
                RowPosXl += 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, RowPosXl) = dc.Caption
            Next
            ' The first header is always overwritten, whatever caption the first column had.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1) = "Trans Id"
            For Each dr As DataRow In dt.Rows
                ' Row 1 holds headers, so data row n goes to sheet row n + 1; for example, the
                ' third DataRow lands on row 4.
                RowPosDt += 1
                RowPosXl = 0
                For Each dc As DataColumn In dt.Columns
                    DtTempVar = Nothing
                    DtTempvarStr = ""
                    RowPosXl += 1

                    If dc.ColumnName = "TrDate" Or dc.ColumnName = "ValueDate" Or dc.ColumnName = "InstrumentDate" Or dc.ColumnName = "SupplierDate" Or dc.ColumnName = "BillDueDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RowPosDt + 1, RowPosXl).NumberFormat = "General"

                        ' A value that cannot convert, such as DBNull, leaves DtTempvarStr empty,
                        ' so the cell receives an empty string.
                        Try
                            DtTempVar = Convert.ToDateTime(dr(dc.ColumnName))
                            DtTempvarStr = DtTempVar.ToOADate.ToString
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RowPosDt + 1, RowPosXl) = DtTempvarStr
                        ' The format is applied after the serial number is written, so the cell
                        ' displays it as a date.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RowPosDt + 1, RowPosXl).NumberFormat = "dd-MM-yyyy"
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RowPosDt + 1, RowPosXl) = dr(dc.ColumnName).ToString
                    End If
                Next
            Next
            Try
                If IsOptionalValue Then
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    ' UsedRange gives the last used column and row, so "IS Optional" goes one
                    ' column past the data, and rowCount includes the header row.
                    Dim columnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim rowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columnCount + 1).Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "IS Optional"
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="IS Optional", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                              Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                            SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim strAddr As String = Globals.ThisAddIn.Application.Selection.Address
                        ' The result of REMOVEALPHA is used as the column part of the addresses
                        ' built below.
                        strAddr = REMOVEALPHA(strAddr)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(strAddr & "2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddr & ":" & strAddr & "").EntireColumn.AutoFit
                        Globals.ThisAddIn.Application.ActiveSheet.Range(strAddr & "2").Select()

                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Yes"

                        Globals.ThisAddIn.Application.ActiveSheet.Range(strAddr & "2").Select()
                        ' The "Yes" in row 2 is filled down to rowCount. For example, with 50 data
                        ' rows, rowCount is 51, so rows 2 to 51 of that column are filled.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(strAddr & "2:" & strAddr & "" & rowCount & ""))
                        Globals.ThisAddIn.Application.ActiveSheet.Range(strAddr & "2:" & strAddr & "" & rowCount & "").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                End If
                ' The flag is cleared on both paths, so a later export adds the column only if the
                ' flag is set again.
                IsOptionalValue = False
            Catch ex As Exception
                IsOptionalValue = False
            End Try

            ' After the reordering, ordinals 5 and 6 (Debit, Credit) sit in the sixth and seventh
            ' columns, F and G.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").NumberFormat = "0.00"
            Try
                ' A RoundOff_Decimal of "0" replaces the two-decimal format with whole numbers.
                If RoundOff_Decimal = "0" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()
            ' Statistics are added only when the XML option is not selected.
            If RB_XML.Checked = False Then
                AddDataToExcel_Statistics()
            End If
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            EndPrb()
        Catch ex As Exception
            ' The progress display is ended before the error is shown, so it does not stay open
            ' behind the message box.
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
