' Exports the visible rows of the preview grid into a new worksheet appended to the Excel workbook
' that hosts the add-in. The worksheet either stays in the current workbook, goes into a newly
' saved workbook, or is written and then posted as accounting vouchers. btn_Edit_Click_1 picks the
' target from the radio buttons and calls AddDataToExcel. AddDataToExcel copies the grid into a
' DataTable, writes headers and rows cell by cell, formats dates and amounts, can add an "IS
' Optional" column, and saves. Shared form fields (salariesOrJvs, CCAvailable, BWAvailable,
' IsOptionalValue, RoundOff_Decimal) steer the layout, and every exception is swallowed, so
' failures end without a message.
Imports System.IO
Imports System.Runtime.InteropServices.ComTypes
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Win32.TaskScheduler
Imports PRISAREX_PF

Partial Public Class Frm_PreviewSalary
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Chooses the export target. ScreenUpdating and DisplayAlerts are switched back on here only
    ''' when the user answers Yes to opening the file.
    ''' </summary>
    Private Sub btn_Edit_Click_1(sender As Object, e As EventArgs) Handles btn_Edit.Click
        Try
            If RB_Excelsheet.Checked = True Then
                If rb_CurrentWorkbook.Checked = True Then
                    AddDataToExcel()
                    EndPrb()
                    Dim res = MessageBox.Show("Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If res = DialogResult.Yes Then
                        ' closeform is set before Me.Close, so the flag is already true while the
                        ' form is closing.
                        closeform = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                    End If
                Else
                    If txt_FolderPath.Text = "" Then
                        MessageBox.Show("Please select the folder path to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    If txt_FileName.Text = "" Then
                        MessageBox.Show("Please enter the file name to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim filename As String = txt_FileName.Text
                    ' Every character outside A-Z, a-z and 0-9 is stripped, so "Pay Roll-1.xlsx"
                    ' becomes "PayRoll1xlsx" and the extension is appended afterwards. A name made
                    ' only of symbols becomes empty, giving a file named just ".xlsx".
                    newFileName = Regex.Replace(filename, "[^A-Za-z0-9]", "")
                    Dim filePath As String = txt_FolderPath.Text & "\" & newFileName & ".xlsx"

                    ' An existing file is never overwritten. On this exit ScreenUpdating and
                    ' DisplayAlerts stay off because they were disabled just above.
                    If IO.File.Exists(filePath) = True Then
                        MessageBox.Show("The file name already exists in the selected path. Please select a different file name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        ' The new workbook becomes the active workbook. SaveAs gives it its path
                        ' first, so the final Save inside AddDataToExcel writes into that file.
                        Globals.ThisAddIn.Application.Workbooks.Add()
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(filePath)
                        AddDataToExcel()
                        EndPrb()

                        Dim res = MessageBox.Show("Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If res = DialogResult.Yes Then
                            closeform = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Me.Close()
                        End If


                    End If
                End If
            Else
                ' Any other output choice still writes the sheet first, because
                ' ImportAccVouchers_NEw posts whatever sheet is active afterwards.
                AddDataToExcel()
                ImportAccVouchers_NEw()
                EndPrb()
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works entirely on whichever workbook is active when called, adding one sheet and saving the
    ''' workbook at the end.
    ''' </summary>
    Protected Sub AddDataToExcel()

        Try
            processThread.Show("Exporting to excel...Please wait")
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' The After argument is the last sheet, so the new sheet goes at the end and becomes
            ' the active sheet that every later ActiveSheet call writes to.
            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), , Excel.XlSheetType.xlWorksheet)
            Try
                ' The sheet name comes from ListOfSheetNames keyed by voucher type. The inner Try
                ' lets a failed rename keep Excel's default name while the export continues.
                If (salariesOrJvs = "Salaries") Then
                    sheetnameSaved = ListOfSheetNames("SalariesVch")
                Else
                    sheetnameSaved = ListOfSheetNames("JvsVch")
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnameSaved
                finalsheetname = sheetnameSaved
            Catch ex As Exception

            End Try

            Dim datareader As New DataTable

            ' Hidden grid columns are skipped. The column Name becomes the DataColumn name used
            ' for lookups, and HeaderText becomes the caption written as the Excel header.
            For Each column As DataGridViewColumn In dgv_PreviewData.Columns
                If column.Visible Then ' Only export visible columns
                    datareader.Columns.Add(column.Name)
                    datareader.Columns(column.Name).Caption = column.HeaderText
                End If
            Next
            For Each row As DataGridViewRow In dgv_PreviewData.Rows
                Dim dataRow As DataRow = datareader.NewRow()
                For Each column As DataColumn In datareader.Columns
                    ' Cells are read by column name, so the DataTable's column order follows the
                    ' grid's visible order.
                    dataRow(column.ColumnName) = row.Cells(column.ColumnName).Value ' Fill data based on column name
                Next
                datareader.Rows.Add(dataRow)

            Next


            Dim datatbl As DataTable = datareader

            Dim iTotalColumns As Integer = 0
            Dim iTotalRows As Integer = 0
            Dim Datein1 As Date = Nothing
            Dim Datename As String = Nothing

            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True

            ' The header range that gets the font colour below widens with the flags: 8 columns
            ' (A-H) with neither, 12 (A-L) with CC only, 13 (A-M) with BW only, 17 (A-Q) with
            ' both.
            If (CCAvailable = False And BWAvailable = False) Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H1").Select()
            ElseIf (CCAvailable = True And BWAvailable = False) Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
            ElseIf (CCAvailable = False And BWAvailable = True) Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:M1").Select()
            ElseIf (CCAvailable = True And BWAvailable = True) Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Q1").Select()

            End If

            With Globals.ThisAddIn.Application.Selection.Font
                .Color = -16776961
                .TintAndShade = 0
            End With
            ' For journal vouchers these four columns are dropped before writing. If any of them
            ' was hidden in the grid it is not in the table, Remove throws, and the outer Catch
            ' abandons the rest of the export.
            If salariesOrJvs = "Jvs" Then
                datatbl.Columns.Remove("CostCategory")
                datatbl.Columns.Remove("CostCentre")
                datatbl.Columns.Remove("CC_Debit")
                datatbl.Columns.Remove("CC_Credit")
            End If
            ' Headers go in row 1, and Excel column indexes start at 1, matching the counter
            ' incremented before use.
            For Each objDataColumn As DataColumn In datatbl.Columns
                iTotalColumns += 1

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iTotalColumns) = objDataColumn.Caption  ' Header Text
            Next
            ' The first header is replaced by "Trans Id" whatever its caption was.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1) = "Trans Id"
            Try

                ' Table row n is written to sheet row n + 1, below the header. The column counter
                ' restarts for each row.
                For Each objDataRow As DataRow In datatbl.Rows
                    iTotalRows += 1
                    iTotalColumns = 0
                    For Each objDataColumn As DataColumn In datatbl.Columns
                        Datein1 = Nothing
                        Datename = ""
                        iTotalColumns += 1
                        ' Date columns are converted to an OLE Automation serial number and
                        ' formatted dd-MM-yyyy, so Excel shows a real date. If the value cannot be
                        ' parsed, Datename stays empty and the cell is left blank.
                        If (objDataColumn.ColumnName = "TrDate") Or (objDataColumn.ColumnName = "ValueDate") Or (objDataColumn.ColumnName = "SupplierDate") Or (objDataColumn.ColumnName = "BillDueDate") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(iTotalRows + 1, iTotalColumns).NumberFormat = "General"
                            Try
                                Datein1 = Convert.ToDateTime(objDataRow(objDataColumn.ColumnName).ToString)
                                Datename = Datein1.ToOADate.ToString
                            Catch ex As Exception
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(iTotalRows + 1, iTotalColumns) = Datename
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(iTotalRows + 1, iTotalColumns).NumberFormat = "dd-MM-yyyy"
                        Else
                            ' All other values are written as their string form.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(iTotalRows + 1, iTotalColumns) = objDataRow(objDataColumn.ColumnName).ToString()
                        End If
                    Next
                Next

            Catch ex As Exception
            End Try

            Try
                ' When requested, an "IS Optional" column is added after the last used column and
                ' filled with "Yes". The flag is reset in both paths, so it applies to a single
                ' export.
                If (IsOptionalValue) Then
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Dim iTotal_Columns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim iTotal_Rows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iTotal_Columns + 1).Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "IS Optional"
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        ' Find locates the header just written so that its address can be read.
                        ' The address is then used as a column reference joined with row numbers
                        ' below.
                        Globals.ThisAddIn.Application.Selection.Find(What:="IS Optional", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                                                                     LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext,
                                                                     MatchCase:=False, SearchFormat:=False).Select
                        Dim newOptionalCell As String
                        newOptionalCell = Globals.ThisAddIn.Application.Selection.Address ''Assign Address to variable
                        newOptionalCell = REMOVEALPHA(newOptionalCell) 'function used for remove $$ sign 

                        Globals.ThisAddIn.Application.ActiveSheet.Range(newOptionalCell & "2").Select
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(newOptionalCell & ":" & newOptionalCell & "").EntireColumn.AutoFit
                        Globals.ThisAddIn.Application.ActiveSheet.Range(newOptionalCell & "2").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Yes"
                        Globals.ThisAddIn.Application.ActiveSheet.Range(newOptionalCell & "2").Select
                        ' The fill runs from row 2 to the used-range row count, which includes the
                        ' header. For example, 50 data rows give 51 used rows, so rows 2 to 51
                        ' receive "Yes".
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat(newOptionalCell & "2:" & newOptionalCell, iTotal_Rows)))

                        Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat(newOptionalCell & "2:" & newOptionalCell, iTotal_Rows)).Select

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                End If
                IsOptionalValue = False
            Catch ex As Exception
                IsOptionalValue = False
            End Try
            ' Columns F and G are fixed by letter and shown with two decimals, or with none when
            ' RoundOff_Decimal is "0".
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").NumberFormat = "0.00"
            Try
                If RoundOff_Decimal = "0" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()

            ' The statistics step runs for every target except XML.
            If RB_XML.Checked = False Then
                AddDataToExcel_Statistics()
            End If

            ' This save writes the finished sheet into the active workbook, including a workbook
            ' created by SaveAs in the click handler.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            EndPrb()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Imports the voucher sheet just written (the active sheet) into the accounting program.</summary>
    Private Sub ImportAccVouchers_NEw()
        ' Called straight after AddDataToExcel, so the active sheet is the one just added and
        ' renamed.
        AccountingVoucherSheets.PostAccountingVoucherSheet(Globals.ThisAddIn.Application.ActiveSheet.Name)
    End Sub

End Class
