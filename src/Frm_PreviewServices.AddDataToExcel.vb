' Copies the visible contents of the preview grid into a new worksheet appended to the active
' Excel workbook, through the add-in's Application object. The grid is first copied into a
' DataTable of its visible columns. That table is then written cell by cell, with captions in row
' 1 and data from row 2; date columns are stored as serial numbers with a date format. Sheet name,
' header width, the optional "IS Optional" column and the amount format depend on form state that
' is set outside this method: TypeOfData, RctPymt_ShtName, the three availability flags,
' IsOptionalValue and RoundOff_Decimal. Nearly every later step acts on the active sheet or the
' current selection, so the new sheet must stay active and the steps must run in this order. Most
' steps swallow their own errors, so only failures outside those inner blocks reach the outer
' handler.
Imports System.Runtime.InteropServices
Imports Application = Microsoft.Office.Interop.Excel.Application
Imports Microsoft.Office.Interop

Partial Public Class Frm_PreviewServices
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#End Region

    Protected Sub AddDataToExcel()
        Try
            WINCER_PF.processThread.Show("Exporting to excel...Please wait")

            ' Turning off screen updating and alerts keeps the many single-cell writes below from
            ' redrawing the sheet and stops Excel from showing prompts during the saves.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' The new sheet is placed after the last sheet and becomes the active sheet, which
            ' every later ActiveSheet call relies on.
            Globals.ThisAddIn.Application.Worksheets.Add(Type:=Microsoft.Office.Interop.Excel.XlSheetType.xlWorksheet, After:=Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count))

            Try
                ' If RctPymt_ShtName matches none of the three keys, sheetnameSaved keeps whatever
                ' value it already held. A missing key or a rejected name is swallowed, so the
                ' sheet keeps Excel's default name and finalsheetname may not be updated.
                If TypeOfData = "ReceiptPayment" Then
                    If RctPymt_ShtName = "ReceiptVch" Then
                        sheetnameSaved = ListOfSheetNames("ReceiptVch")
                    ElseIf RctPymt_ShtName = "PaymentVch" Then
                        sheetnameSaved = ListOfSheetNames("PaymentVch")
                    ElseIf RctPymt_ShtName = "RctPymtVch" Then
                        sheetnameSaved = ListOfSheetNames("RctPymtVch")
                    End If
                Else
                    sheetnameSaved = ListOfSheetNames("ServicesVch")
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnameSaved
                finalsheetname = sheetnameSaved
            Catch ex As Exception

            End Try


            'change  dataGrid to datatable
            Dim dt As New DataTable
            ' Hidden grid columns are left out. Each DataTable column takes the grid column's
            ' name, which the row copy uses as a lookup key, and keeps the header text as its
            ' caption.
            For Each col As DataGridViewColumn In dgv_PreviewData.Columns
                If col.Visible = True Then
                    dt.Columns.Add(col.Name)
                    dt.Columns(col.Name).Caption = col.HeaderText
                End If
            Next

            For Each dr As DataGridViewRow In dgv_PreviewData.Rows
                Dim drow As DataRow = dt.NewRow()
                For Each coll As DataColumn In dt.Columns
                    drow(coll.ColumnName) = dr.Cells(coll.ColumnName).Value
                Next
                dt.Rows.Add(drow)
            Next

            ' dtnew refers to the same table as dt; no copy is made.
            Dim dtnew As DataTable = dt
            Dim col1, row1, val1 As Integer
            With dtnew
                Dim dTN As DataColumn
                Dim dRN As DataRow
                Dim curr As String
                Dim dateval As DateTime
                col1 = 0 : row1 = 0 : dateval = Nothing : curr = Nothing
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
                ' Each of the eight flag combinations selects a different header width, so exactly
                ' one branch runs. For example, with no flag set A1:H1 (eight columns) is
                ' selected, and with all three set A1:V1 (22 columns) is selected.
                If CCAvailable = False And BWAvailable = False And InventoriesAvailable = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H1").Select()
                ElseIf CCAvailable = True And BWAvailable = False And InventoriesAvailable = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
                ElseIf CCAvailable = False And BWAvailable = True And InventoriesAvailable = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:M1").Select()
                ElseIf CCAvailable = True And BWAvailable = True And InventoriesAvailable = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Q1").Select()
                ElseIf CCAvailable = True And BWAvailable = True And InventoriesAvailable = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:V1").Select()
                ElseIf CCAvailable = False And BWAvailable = True And InventoriesAvailable = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:R1").Select()
                ElseIf CCAvailable = True And BWAvailable = False And InventoriesAvailable = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Q1").Select()
                ElseIf CCAvailable = False And BWAvailable = False And InventoriesAvailable = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
                End If
                With Globals.ThisAddIn.Application.Selection.Font
                    .Color = -16776961
                    .TintAndShade = 0
                End With
                ' Captions go to row 1 in DataTable column order, starting at column A.
                For Each dTN In .Columns
                    col1 += 1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col1) = dTN.Caption
                Next
                ' The first caption is overwritten, so column A is always headed "Trans Id"
                ' whatever the first visible grid column is.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1) = "Trans Id"
                ' row1 starts at 0 and each write uses row1 + 1, so the first DataRow lands in row
                ' 2 beneath the header.
                For Each dRN In .Rows
                    row1 += 1
                    col1 = 0
                    For Each dTN In .Columns
                        dateval = Nothing : curr = ""
                        col1 += 1
                        If dTN.ColumnName = "TrDate" Or dTN.ColumnName = "ValueDate" Or dTN.ColumnName = "InstrumentDate" Or dTN.ColumnName = "SupplierDate" Or dTN.ColumnName = "BillDueDate" Then
                            ' The cell receives the date's OLE Automation serial number as text
                            ' and is then given a day-month-year format. If the value is null or
                            ' cannot be converted, curr stays empty and an empty string is written
                            ' instead.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(row1 + 1, col1).NumberFormat = "General"
                            Try
                                dateval = CDate(dRN.Item(dTN.ColumnName))
                                curr = dateval.ToOADate().ToString()
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(row1 + 1, col1) = curr
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(row1 + 1, col1).NumberFormat = "dd-MM-yyyy"
                        ElseIf dTN.ColumnName = "VchNumber" Then
                            Try
                                ' The raw object is assigned here, not its ToString, so a numeric
                                ' voucher number stays numeric. Any write error leaves the cell
                                ' empty.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(row1 + 1, col1).Value = dRN.Item(dTN.ColumnName)
                            Catch ex As Exception

                            End Try
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(row1 + 1, col1) = dRN.Item(dTN.ColumnName).ToString
                        End If
                    Next
                Next

                Try
                    If IsOptionalValue = True Then
                        ' The workbook is saved before UsedRange is read. MaxColumn + 1 is the
                        ' first empty column to the right of the data, and that column receives
                        ' the "IS Optional" header.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        Dim MaxColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Dim MaxRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, MaxColumn + 1).Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "IS Optional"
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            ' The header just written is found again to get its address. After
                            ' REMOVEALPHA, the result is joined with row numbers to build ranges.
                            Globals.ThisAddIn.Application.Selection.Find(What:="IS Optional", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Dim ColumnToprocess As String = Globals.ThisAddIn.Application.Selection.Address
                            ColumnToprocess = REMOVEALPHA(ColumnToprocess)
                            Globals.ThisAddIn.Application.ActiveSheet.Range(ColumnToprocess & "2").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnToprocess & ":" & ColumnToprocess).EntireColumn.AutoFit()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(ColumnToprocess & "2").Select()
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Yes"
                            Globals.ThisAddIn.Application.ActiveSheet.Range(ColumnToprocess & "2").Select()
                            ' "Yes" is filled from row 2 down to MaxRow. Because row 1 is used,
                            ' MaxRow equals the last data row; a header plus 50 data rows gives
                            ' rows 2 to 51.
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(ColumnToprocess & "2:" & ColumnToprocess & CStr(MaxRow)))
                            Globals.ThisAddIn.Application.ActiveSheet.Range(ColumnToprocess & "2:" & ColumnToprocess & CStr(MaxRow)).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    End If
                    ' The flag is cleared on both paths, so the optional column is added for one
                    ' export only.
                    IsOptionalValue = False
                Catch ex As Exception
                    IsOptionalValue = False
                End Try

            End With

            Try
                Globals.ThisAddIn.Application.Rows("1:1").Select()

                ' The match must be the whole cell, so only a header that is exactly this text is
                ' renamed.
                Globals.ThisAddIn.Application.Selection.Replace(What:="LedgerWiseNarration", Replacement:="Ledger Wise Narration", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                                        SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            ' Columns F and G get a two-decimal format whatever data lands in them. The format
            ' becomes whole numbers when RoundOff_Decimal is "0".
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").NumberFormat = "0.00"
            Try
                If RoundOff_Decimal = "0" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()

            ' Statistics run only when the XML option is not checked, and they run before the
            ' final save.
            If RB_XML.Checked = False Then
                AddDataToExcel_Statistics()
            End If

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            ' This is reached only when nothing above throws. Any exception in the outer block
            ' skips the final save, and the handler below ends the wait dialog instead.
            GlobalVariable1.EndPrb()
        Catch ex As Exception
            ' Only errors outside the inner Try blocks arrive here. This path restores screen
            ' updating and alerts, ends the wait dialog and shows the message, and it skips the
            ' final save.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
