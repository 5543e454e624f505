' Cleans a bank-statement range on the active Excel sheet and draws percentage text on two
' progress bars. MakeColumnsVisibleBasedOnCountOfValues shows only the grid columns that hold
' data. Remove_Empty_Rows takes the header row from txt_CellAddress, the end row from txt_EndRow,
' and the column whose header matches the cb_SelectDate choice. It deletes unwanted rows and then
' fully blank rows, calls removetranswithoutDebitCreditDate, and saves the workbook. Unless
' chk_MergeCells is checked or the sheet is "Bnk_stmt", it first works on a copy of the active
' sheet.
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The percentage is Value divided by Maximum times 100, rounded by CInt, so Maximum must be
    ''' nonzero. For example, Value 37 and Maximum 120 give 30.83, shown as "31%". The text is drawn
    ''' through CreateGraphics rather than a Paint handler, so the bar's next repaint can cover it.
    ''' </summary>
    Private Sub UpdatePBar()

        Dim txt As String

        Dim XPos As Single
        Dim YPos As Single

        txt = CInt((ProgressBar1.Value / ProgressBar1.Maximum) * 100).ToString & "%"
        Dim grap As Graphics = ProgressBar1.CreateGraphics
        Dim sizetext As SizeF = grap.MeasureString(txt, ProgressBar1.Font, ProgressBar1.Width)

        ' Centres the text by taking half the bar size minus half the measured text size on each
        ' axis.
        XPos = ProgressBar1.Width / 2 - (sizetext.Width / 2)
        YPos = ProgressBar1.Height / 2 - (sizetext.Height / 2)
        grap.DrawString(txt, ProgressBar1.Font, Brushes.Black, XPos, YPos)
        grap.Dispose()
    End Sub

    ''' <summary>
    ''' Does the same as UpdatePBar, but for ProgressBar2.
    ''' </summary>
    Private Sub UpdatePBar2()

        Dim txt As String

        Dim XPos As Single
        Dim YPos As Single

        txt = CInt((ProgressBar2.Value / ProgressBar2.Maximum) * 100).ToString & "%"
        Dim grap As Graphics = ProgressBar2.CreateGraphics
        Dim sizetext As SizeF = grap.MeasureString(txt, ProgressBar2.Font, ProgressBar2.Width)

        XPos = ProgressBar2.Width / 2 - (sizetext.Width / 2)
        YPos = ProgressBar2.Height / 2 - (sizetext.Height / 2)
        grap.DrawString(txt, ProgressBar2.Font, Brushes.Black, XPos, YPos)
        grap.Dispose()
    End Sub

    ''' <summary>
    ''' A column counts as filled when at least one row has a non-null cell whose trimmed text still
    ''' has a character.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Try


            For i As Integer = 0 To dgv_BankStatementTemplateStructure.Columns.Count - 1

                Dim count As Integer = 0

                ' If the query throws for a column, count stays 0 and that column is hidden.
                Try
                    count = (From row As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows
                                    Where row.Cells(i).Value IsNot Nothing AndAlso row.Cells(i).Value.ToString.Trim.Any()).Count()

                Catch ex As Exception

                End Try


                If count > 0 Then
                    dgv_BankStatementTemplateStructure.Columns(i).Visible = True
                Else
                    dgv_BankStatementTemplateStructure.Columns(i).Visible = False
                    ' Empty cost-centre columns stay visible while the cost-centre option is
                    ' checked, so the user can fill them.
                    If ch_SelectCostCentre.Checked Then
                        If dgv_BankStatementTemplateStructure.Columns(i).Name = "CostCentre" Or
                                 dgv_BankStatementTemplateStructure.Columns(i).Name = "CostCentre" Or dgv_BankStatementTemplateStructure.Columns(i).Name = "CCDebit" Or
                               dgv_BankStatementTemplateStructure.Columns(i).Name = "CCCredit" Then
                            dgv_BankStatementTemplateStructure.Columns(i).Visible = True
                        End If
                    End If
                    ' Empty bill-wise columns stay visible while the bill-wise option is checked.
                    If chk_BillWise.Checked Then
                        If dgv_BankStatementTemplateStructure.Columns(i).Name = "BillType" Or
                                 dgv_BankStatementTemplateStructure.Columns(i).Name = "BillRefName" Or dgv_BankStatementTemplateStructure.Columns(i).Name = "BWDebit" Or
                               dgv_BankStatementTemplateStructure.Columns(i).Name = "BWCredit" Or
                                 dgv_BankStatementTemplateStructure.Columns(i).Name = "BillCreditPeriod" Then
                            dgv_BankStatementTemplateStructure.Columns(i).Visible = True
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Remove_Empty_Rows()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim dt As Integer
        Dim uprow As Integer
        Dim Rowcount As Integer

        Dim sh As String
        Dim cl As String
        If chk_MergeCells.Checked Then

        Else
            sh = ""
            cl = ""

            cl = Globals.ThisAddIn.Application.ActiveSheet.Name
            If Not cl = "Bnk_stmt" Then
                ' Worksheet.Copy with After places the copy next to the original and makes it
                ' active, so the rename below applies to the copy. If the lookup or rename fails,
                ' the copy keeps Excel's default name.
                Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.Name).Copy(After:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Try
                    sh = GlobalVariable1.ListOfSheetNames("Service_DRCR_SingleRow")
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sh
                Catch ex As Exception

                End Try
            Else

            End If
        End If


        dt = 0

        dt = Globals.ThisAddIn.Application.ActiveSheet.Range(Me.txt_EndRow.Text).Row
        uprow = 0

        uprow = Globals.ThisAddIn.Application.ActiveSheet.Range(Me.txt_CellAddress.Text).Row

        Rowcount = 0

        Try
            Dim UsedRowCount As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
            Dim LLCC As String = ""
            LLCC = Me.cb_SelectDate.SelectedItem.ToString
            Dim LastColumnNo As Integer = 0
            Dim top As Integer = 0
            Try
                ' An exact Match (type 0) over the whole header row returns a 1-based position,
                ' which equals the column number. If there is no match, the error is swallowed and
                ' the column stays 0.
                Rowcount = Globals.ThisAddIn.Application.WorksheetFunction.Match(Me.cb_SelectDate.SelectedItem.ToString, Globals.ThisAddIn.Application.ActiveSheet.Rows(uprow), 0)
            Catch ex As Exception

            End Try

            LastColumnNo = Rowcount
            top = Globals.ThisAddIn.Application.ActiveSheet.Range(Me.txt_CellAddress.Text).Row
            top = top + 1
            Dim TopCellValue As String = ""
            Try
                ' Scans down from the row below the header for the first non-blank cell that is
                ' not a "----" or "****" rule line, and records that cell's number format.
                For i As Integer = top To dt
                    Dim tval As String = ""
                    tval = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, LastColumnNo).Value

                    If tval = "" Or tval = Nothing Then
                    Else
                        If tval.Contains("----") Or tval.Contains("****") Then

                        Else
                            TopCellValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, LastColumnNo).NumberFormat
                            Exit For

                        End If
                    End If
                Next

            Catch ex As Exception

            End Try

            Dim BottomRowIndex As Integer = 0
            ' Gives the last used row. For example, a UsedRange starting at row 3 with 50 rows
            ' gives row 52.
            BottomRowIndex = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1
            Try
                ' Works bottom-up so that deleting a row never shifts rows still to be visited.
                For i As Integer = BottomRowIndex To top Step -1
                    Dim bval As String = ""
                    bval = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, LastColumnNo).Value
                    If bval = "" Or bval = Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                    Else

                        ' Distinct works over the string's characters, so a value such as "====="
                        ' (one distinct character) is deleted as a separator. Any row whose value
                        ' contains "Total" is deleted too.
                        If bval.Distinct.Count = 1 Or bval.Contains("Total") Then
                            Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                        End If

                    End If
                Next
            Catch ex As Exception
                Globals.ThisAddIn.Application.ScreenUpdating = False
            End Try



        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = False
        End Try


        Try
            Dim lastrow As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count

            ' Second pass from the end row up to the header row. It deletes any row where CountA
            ' finds no filled cell at all.
            For i As Long = dt To uprow Step -1

                Dim Count As Double

                Count = Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i))

                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then

                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete

                Else

                End If


            Next

            ' Runs after both cleanup passes and before the save, so its changes are saved too.
            removetranswithoutDebitCreditDate()

            ' Alerts are turned off so that Save raises no prompts, and turned back on straight
            ' after.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = False

    End Sub

End Class
