' Runs a header-matched conversion over several selected worksheets or workbooks through the
' add-in's Excel Application object. It first reads the starting sheet's row 1 into the shared
' RowValues list. For each item it activates the target and finds the first header text in column
' A. It then checks that the rest of that row holds only known header texts, optionally removes
' empty rows, and calls ConvertData_Multiple with the header row and column. Every lookup goes
' through ActiveSheet, so each target must be activated before it is searched.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

#Region "Step1 - Convert the bank statement Debit / Credit column to Receipts / Payments"
    ''' <summary>
    ''' Finds the header row of every selected worksheet or workbook by matching it to the header
    ''' row of the sheet that is active at the start, then converts each match. Any exception
    ''' escaping the inner Try blocks ends the whole run at the outer Catch, which shows it.
    ''' </summary>
    Protected Sub CheckForMultipleBankStatements()

        ' Integers start at 0, so p12 stays 0 until a header cell is read, and p10 simply copies
        ' the starting column count as the loop bound.
        Dim p7, p8, p9, p10 As Integer
        Dim p11, p12, p21, p31 As Integer
        Try
            ' p7 and p8 describe the starting sheet only. p9 and p12 give its header row and the
            ' column of its first header text, used for it when no header search is done.
            p7 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            p8 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Row 1 is read as the header row of the starting sheet whatever row the used range
            ' begins on.
            p9 = 1
            p10 = p7
            For p11 = 1 To p10 Step 1
                Try
                    ' An empty cell has no value, so ToString throws and the empty Catch skips it.
                    ' Only filled cells are appended, in column order, and RowValues(0) later
                    ' serves as the search text.
                    RowValues.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(p9, p11).Value.ToString)
                    ' Set once, on the first cell that did not throw: with A1 and B1 empty and C1
                    ' filled, p12 becomes 3.
                    If p12 = 0 Then p12 = p11
                Catch ex As Exception
                End Try
            Next p11
            ' The bar restarts at 0 for each run; pintMultiple is overwritten after the first
            ' item.
            ProgressBar1.Value = 0
            pintMultiple = 1
            ' An exact string match. Any other MultipleType value leaves the method after the
            ' header read with nothing converted.
            If GlobalVariable1.MultipleType = "Worksheet" Then
                For p21 = 0 To GlobalVariable1.ListOfSelectedItems.Count - 1
                    ' When the selected sheet is already active, no header search is done and the
                    ' starting sheet's header row and first header column are used instead.
                    If Globals.ThisAddIn.Application.ActiveSheet.Name <> GlobalVariable1.ListOfSelectedItems(p21).ToString Then

                        ' Activation must come first because the Find, UsedRange and Cells calls
                        ' below all read ActiveSheet.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(GlobalVariable1.ListOfSelectedItems(p21).ToString).Activate
                        ' The search range runs from A1 to the last filled cell in column A, found
                        ' by moving up from row 65536. If that cell is A40, the range is A1:A40,
                        ' so only column A is searched.
                        Dim vRange1 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").End(Excel.XlDirection.xlUp))
                        ' Whole-cell match on the first header text. A sheet where nothing matches
                        ' is passed over.
                        Dim vRange2 As Excel.Range = vRange1.Find(RowValues(0).ToString, System.Reflection.Missing.Value, Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, System.Reflection.Missing.Value, Excel.XlSearchDirection.xlNext, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                        ' Skipping here also skips the table conversion and progress update below
                        ' for this item.
                        If vRange2 Is Nothing Then Continue For
                        ' The used column count serves as the last column to check in the header
                        ' row.
                        p31 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Dim p31found As Boolean
                        ' c and r are the column and row of the matched header text; p41 walks the
                        ' columns from c to p31.
                        Dim c, r, p41 As Integer
                        c = vRange2.Column
                        r = vRange2.Row
                        ' Starting at False means a row whose cells are all empty, or a match
                        ' where c exceeds p31, is rejected. Contains ignores order, so a row
                        ' holding only some of the starting headers still passes: Date, Narr and
                        ' Debit in A5:C5 with p31 = 3 give True, but a fourth cell "Total" in D5
                        ' with p31 = 4 gives False.
                        p31found = False
                        ' Empty cells throw before the assignment; the first filled cell from the
                        ' header column to the used column count that is not a header clears
                        ' p31found and ends the check.
                        For p41 = c To p31
                            Try
                                If RowValues.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, p41).Value.ToString) Then
                                    p31found = True
                                Else
                                    p31found = False
                                    Exit For
                                End If
                            Catch ex As Exception
                            End Try
                        Next p41
                        If p31found = True Then
                            If chk_RemoveUnwantedRows.Checked = True Then
                                ' Empty-row removal is given only the header row and runs before
                                ' the conversion that uses it.
                                Remove_Empty_Rows_Mulitple(r)
                            End If
                            ConvertData_Multiple(r, c)
                        End If
                    Else
                        If chk_RemoveUnwantedRows.Checked = True Then
                            Remove_Empty_Rows_Mulitple(p9)
                        End If
                        ' p12 is 0 if row 1 of the starting sheet had no readable cell.
                        ConvertData_Multiple(p9, p12)
                    End If
                    ' This runs after each item that reached here, including a sheet rejected by
                    ' the header check. With neither box checked, no table conversion happens.
                    If chk_Receipts.Checked = True And chk_Payments.Checked = False Then
                        ConvertExcelToDataTable_receipts(datatab)
                    ElseIf chk_Payments.Checked = True And chk_Receipts.Checked = False Then
                        ConvertExcelToDataTable_payments(datatab)
                    ElseIf chk_Payments.Checked = True And chk_Receipts.Checked = True Then
                        ConvertExcelToDataTable_ReceiptAndpayments(datatab)
                    End If

                    ' The bar advances in step with the share of items done.
                    pintMultiple = CInt((p21 + 1) * ProgressBar1.Maximum / GlobalVariable1.ListOfSelectedItems.Count)
                    ' With Maximum 100 and 3 items, CInt rounds 33.3 to 33, then 66.7 to 67, then
                    ' reaches exactly 100. The last item always fills the bar and never passes
                    ' Maximum.
                    ProgressBar1.Value = pintMultiple
                    UpdatePBar()
                Next p21
            ElseIf GlobalVariable1.MultipleType = "Workbook" Then
                ' Workbook mode processes every sheet of each workbook and does no table
                ' conversion.
                For p21 = 0 To GlobalVariable1.ListOfSelectedItems.Count - 1
                    If Globals.ThisAddIn.Application.ActiveWorkbook.Name <> GlobalVariable1.ListOfSelectedItems(p21).ToString Then
                        ' The workbook is looked up by the list item itself rather than its string
                        ' form.
                        Globals.ThisAddIn.Application.Workbooks(GlobalVariable1.ListOfSelectedItems(p21)).Activate


                        ' Names are collected before any activation. String.Contains is
                        ' case-sensitive, so only names holding "Bnk_stmt" in that exact case are
                        ' left out. An error partway through leaves a partial list.
                        Dim wsName As List(Of String) = New List(Of String)()
                        Try

                            For Each vsheet As Microsoft.Office.Interop.Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                                If Not vsheet.Name.Contains("Bnk_stmt") Then
                                    wsName.Add(vsheet.Name)

                                End If

                            Next vsheet
                        Catch ex As Exception
                        End Try
                        For p22 = 0 To wsName.Count - 1 Step 1
                            ' The sheet active on activation is taken at p22 = 0 when it is
                            ' first, like the others.
                            If p22 = 0 OrElse Globals.ThisAddIn.Application.ActiveSheet.Name <> wsName(p22).ToString Then
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(wsName(p22).ToString).Activate

                                Dim vRange3 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").End(Excel.XlDirection.xlUp))
                                Dim vRange4 As Excel.Range = vRange3.Find(RowValues(0).ToString, System.Reflection.Missing.Value, Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, System.Reflection.Missing.Value, Excel.XlSearchDirection.xlNext, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                                ' Here Continue For moves only to the next sheet of the same
                                ' workbook.
                                If vRange4 Is Nothing Then Continue For
                                p31 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                                Dim p31found As Boolean
                                Dim c, r, p41 As Integer
                                c = vRange4.Column
                                r = vRange4.Row
                                p31found = False
                                For p41 = c To p31
                                    Try
                                        If RowValues.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, p41).Value.ToString) Then
                                            p31found = True
                                        Else
                                            p31found = False
                                            Exit For
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Next p41
                                ' A sheet whose header row fails the check gets no conversion and
                                ' no message.
                                If p31found = True Then
                                    If chk_RemoveUnwantedRows.Checked = True Then
                                        Remove_Empty_Rows_Mulitple(r)
                                    End If
                                    ConvertData_Multiple(r, c)
                                End If
                            Else

                            End If
                        Next p22
                    Else
                        ' The selected workbook is already active, so its sheets are listed in the
                        ' same way.
                        Dim wsName2 As List(Of String) = New List(Of String)()
                        Try

                            For Each vsheet2 As Microsoft.Office.Interop.Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                                If Not vsheet2.Name.Contains("Bnk_stmt") Then
                                    wsName2.Add(vsheet2.Name)

                                End If
                            Next vsheet2
                        Catch ex As Exception
                        End Try
                        For p22 = 0 To wsName2.Count - 1 Step 1
                            ' Without the p22 = 0 case, the sheet active at the start falls to the
                            ' Else branch. That branch does no header search and no empty-row
                            ' removal.
                            If Globals.ThisAddIn.Application.ActiveSheet.Name <> wsName2(p22).ToString Then
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(wsName2(p22).ToString).Activate
                                Dim vRange3 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").End(Excel.XlDirection.xlUp))
                                Dim vRange4 As Excel.Range = vRange3.Find(RowValues(0).ToString, System.Reflection.Missing.Value, Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, System.Reflection.Missing.Value, Excel.XlSearchDirection.xlNext, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                                If vRange4 Is Nothing Then Continue For
                                p31 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                                Dim p31found As Boolean
                                Dim c, r, p41 As Integer
                                c = vRange4.Column
                                r = vRange4.Row
                                p31found = False
                                For p41 = c To p31
                                    Try
                                        If RowValues.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(r, p41).Value.ToString) Then
                                            p31found = True
                                        Else
                                            p31found = False
                                            Exit For
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Next p41
                                If p31found = True Then
                                    If chk_RemoveUnwantedRows.Checked = True Then
                                        Remove_Empty_Rows_Mulitple(r)
                                    End If
                                    ConvertData_Multiple(r, c)
                                End If
                            Else
                                ' These are the starting sheet's header row and first header column.
                                ConvertData_Multiple(p9, p12)
                            End If
                        Next p22
                    End If

                    ' The bar advances once per workbook, not once per sheet.
                    pintMultiple = CInt((p21 + 1) * ProgressBar1.Maximum / GlobalVariable1.ListOfSelectedItems.Count)
                    ProgressBar1.Value = pintMultiple
                    UpdatePBar()
                Next p21

            End If
        Catch ex As Exception
            ' The run stops at the first escaping error. Items already converted are not undone
            ' here.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
