' Checks the options on this form and copies the reporting period and the four GST ledger match
' texts into shared variables. It then runs Import_Sales or Import_Purchase, depending on whether
' GSTR1 or GSTR2 is chosen. The shared variables are assigned before the import call, so anything
' that reads them during that call sees this click's choices. After the import, it formats
' whichever worksheet is active, writes a labelled summary block on the MasterDetailsName sheet
' from shared totals, and closes the form. Every Excel step goes through
' Globals.ThisAddIn.Application and acts on the current selection, so each Select call must come
' before the formatting that follows it.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Newtonsoft
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.Constants
Imports System.Xml
Imports T_CAAT.GlobalVariable1

Partial Public Class Frm_Tally2Excel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validation failures and a missing GSTR choice return with the form still open, so the user
    ''' can correct the input. Every other path ends by closing the form, even when writing the
    ''' summary fails.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Any exception raised while reading controls or assigning the shared options is
        ' swallowed. Execution then carries on into the import step with whatever option values
        ' were set before the failure.
        Try
            ' The period radio buttons are checked first: either Rb_Active or Rb_Custom must be on
            ' before any other control is read.
            If Rb_Active.Checked = False And Rb_Custom.Checked = False Then
                MessageBox.Show("Please select at least one option", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        ' In Visual Basic a string compared with Nothing is treated as an empty string, so this
        ' fires when the box is ticked and its text is empty or only spaces. The same rule repeats
        ' for IGST, CGST and Cess, and because each check exits, only the first failing box is
        ' reported.
        If Chk_SGST_Check.Checked = True And Trim(Txt_SGST.Text) = Nothing Then
            MessageBox.Show("Please enter SGST equal text", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Chk_IGST_Check.Checked = True And Trim(Txt_IGST.Text) = Nothing Then
            MessageBox.Show("Please enter IGST equal text", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Chk_CGST_Check.Checked = True And Trim(Txt_CGST.Text) = Nothing Then
            MessageBox.Show("Please enter CGST equal text", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Chk_Cess_Check.Checked = True And Trim(Txt_Cess.Text) = Nothing Then
            MessageBox.Show("Please enter Cess equal text", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Purchase_Active records the chosen period as text. The custom From and To values are set
        ' only in the Custom branch, so after an Active Period run they keep whatever values they
        ' held before.
        If Rb_Active.Checked = True Then
            Purchase_Active = "Active Period"
        ElseIf Rb_Custom.Checked = True Then
            Purchase_Active = "Custom Period"
            ' Dates are built day first from numeric parts with no zero padding. Day 5 of month 3
            ' gives "5/3/" followed by the four-digit year, so code reading these strings must not
            ' expect a fixed width.
            Purc_Custom_From = Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year
            Purc_Custom_To = Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year
        End If

        ' The three ledger modes differ only in LedgerNameSelection, which is stored as the text
        ' "False" for Rb_Auto and "True" for the other two. The four match texts are filled the
        ' same way in every branch. If none of the three radios is checked, LedgerNameSelection
        ' and the match texts keep their previous values.
        If Rb_Auto.Checked = True Then
            LedgerNameSelection = "False"
            If Chk_SGST_Check.Checked = True Then
                ' A ticked box supplies the trimmed user text, so "  SGST Input " becomes "SGST
                ' Input". An unticked box falls back to the fixed name SGST, IGST, CGST or CESS.
                SGSTEqual = Trim(Txt_SGST.Text)
            ElseIf Chk_SGST_Check.Checked = False Then
                SGSTEqual = "SGST"
            End If

            If Chk_IGST_Check.Checked = True Then
                IGSTEqual = Trim(Txt_IGST.Text)
            ElseIf Chk_IGST_Check.Checked = False Then
                IGSTEqual = "IGST"
            End If

            If Chk_CGST_Check.Checked = True Then
                CGSTEqual = Trim(Txt_CGST.Text)
            ElseIf Chk_CGST_Check.Checked = False Then
                CGSTEqual = "CGST"
            End If

            If Chk_Cess_Check.Checked = True Then
                CessEqual = Trim(Txt_Cess.Text)
            ElseIf Chk_Cess_Check.Checked = False Then
                CessEqual = "CESS"
            End If

        ElseIf Rb_Select.Checked = True Then
            ' Same match-text rules as the Rb_Auto branch; only the LedgerNameSelection value
            ' differs.
            LedgerNameSelection = "True"
            If Chk_SGST_Check.Checked = True Then
                SGSTEqual = Trim(Txt_SGST.Text)
            ElseIf Chk_SGST_Check.Checked = False Then
                SGSTEqual = "SGST"
            End If

            If Chk_IGST_Check.Checked = True Then
                IGSTEqual = Trim(Txt_IGST.Text)
            ElseIf Chk_IGST_Check.Checked = False Then
                IGSTEqual = "IGST"
            End If

            If Chk_CGST_Check.Checked = True Then
                CGSTEqual = Trim(Txt_CGST.Text)
            ElseIf Chk_CGST_Check.Checked = False Then
                CGSTEqual = "CGST"
            End If

            If Chk_Cess_Check.Checked = True Then
                CessEqual = Trim(Txt_Cess.Text)
            ElseIf Chk_Cess_Check.Checked = False Then
                CessEqual = "CESS"
            End If

        ElseIf Rb_AutoLedContainsGST.Checked = True Then
            ' This branch shares LedgerNameSelection "True" with Rb_Select, so that flag alone
            ' does not tell these two modes apart.
            LedgerNameSelection = "True"
            If Chk_SGST_Check.Checked = True Then
                SGSTEqual = Trim(Txt_SGST.Text)
            ElseIf Chk_SGST_Check.Checked = False Then
                SGSTEqual = "SGST"
            End If

            If Chk_IGST_Check.Checked = True Then
                IGSTEqual = Trim(Txt_IGST.Text)
            ElseIf Chk_IGST_Check.Checked = False Then
                IGSTEqual = "IGST"
            End If

            If Chk_CGST_Check.Checked = True Then
                CGSTEqual = Trim(Txt_CGST.Text)
            ElseIf Chk_CGST_Check.Checked = False Then
                CGSTEqual = "CGST"
            End If

            If Chk_Cess_Check.Checked = True Then
                CessEqual = Trim(Txt_Cess.Text)
            ElseIf Chk_Cess_Check.Checked = False Then
                CessEqual = "CESS"
            End If

        End If

        Catch ex As Exception

        End Try

        ' The GSTR choice is read only here, after the options above are stored. A click with
        ' neither GSTR radio checked therefore still updates the shared period and ledger values
        ' before showing its message.
        If Rb_GSTR2.Checked = True Then

            ' Formatting below applies to the active sheet of the Excel application, which is
            ' whichever sheet the import leaves active when it returns.
            Import_Purchase()

            'Formatting main sheet
            Try
                With Globals.ThisAddIn.Application
                    ' Each pair of With blocks on one selection sets the alignment twice, and the
                    ' second block runs last. Columns A, B and M to O therefore end up left
                    ' aligned, while C to L plus P end up right aligned.
                    .Range("A:A,B:B,M:M,N:N,O:O").Select()
                    With .Selection
                        .HorizontalAlignment = xlBoth
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With

                    With .Selection
                        .HorizontalAlignment = xlLeft
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With

                    .Range("C:C,D:D,E:E,F:F,G:G,H:H,I:I,J:J,K:K,L:L,P:P").Select()
                    With .Selection
                        .HorizontalAlignment = xlBoth
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With

                    With .Selection
                        .HorizontalAlignment = xlRight
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With

                    .Range("A1").Select()
                End With
            Catch ex As Exception

            End Try

            ' Each formatting step has its own empty Catch. A failure in one leaves the sheet
            ' partly formatted but does not stop the next step or the summary.
            Try
                With Globals.ThisAddIn.Application
                    .Range("A1").Select()
                    ' End(xlToRight) extends the selection across the unbroken run of filled cells
                    ' starting at A1. A blank cell among the row 1 headings changes where the
                    ' centred header range ends.
                    .Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select()
                    With .Selection
                        .HorizontalAlignment = xlCenter
                        .VerticalAlignment = xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With
                    .Range("A1").Select()
                End With
            Catch ex As Exception

            End Try

            Try
                ' The built-in Comma style gives column D and columns H to L a thousands-separated
                ' number format. A2 is selected afterwards so the formatted columns are not left
                ' highlighted.
                Globals.ThisAddIn.Application.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.Columns("H:L").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.Range("A2").Select()
            Catch ex As Exception

            End Try

        ElseIf Rb_GSTR1.Checked = True Then

            ' The formatting that follows in the sales path matches the purchase path step for
            ' step. A layout change must be made in both branches to keep the two outputs alike.
            Import_Sales()

            'Formatting main sheet
            Try
                With Globals.ThisAddIn.Application
                    .Range("A:A,B:B,M:M,N:N,O:O").Select()
                    With .Selection
                        .HorizontalAlignment = xlBoth
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With

                    With .Selection
                        .HorizontalAlignment = xlLeft
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With

                    .Range("C:C,D:D,E:E,F:F,G:G,H:H,I:I,J:J,K:K,L:L,P:P").Select()
                    With .Selection
                        .HorizontalAlignment = xlBoth
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With

                    With .Selection
                        .HorizontalAlignment = xlRight
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With

                    .Range("A1").Select()
                End With
            Catch ex As Exception

            End Try

            Try
                With Globals.ThisAddIn.Application
                    .Range("A1").Select()
                    .Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select()
                    With .Selection
                        .HorizontalAlignment = xlCenter
                        .VerticalAlignment = xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With
                    .Range("A1").Select()
                End With
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.Columns("H:L").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.Range("A2").Select()
            Catch ex As Exception

            End Try
        Else
            ' The form stays open here, and the period and ledger values stored above remain in
            ' the shared variables.
            MessageBox.Show("Please select GSTR1 or GSTR2", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Formatting summary sheet
        Try
            ' Everything below runs whichever return type was picked. If the
            ' MasterDetailsName sheet is missing, this call throws and the catch skips the whole
            ' summary.
            Globals.ThisAddIn.Application.Sheets(MasterDetailsName).Select()
            ' A18:D18 is centred and merged, and the title goes into the active cell, which is
            ' A18. Only GSTR1 or GSTR2 can reach this block, so any run not marked GSTR1 is titled
            ' GSTR2.
            Globals.ThisAddIn.Application.Range("A18:D18").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = xlCenter
                .VerticalAlignment = xlBottom
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.Selection.Merge()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = If(Rb_GSTR1.Checked, "Summary - GSTR1 All Trans", "Summary - GSTR2 All Trans")
            Globals.ThisAddIn.Application.Range("A19").Select()
            ' Row labels fill A19 to A28 in a fixed order that matches the value rows written from
            ' SumCol below. Inserting a label means shifting both lists together.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Particulars"
            Globals.ThisAddIn.Application.Range("A20").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No of Lines"
            Globals.ThisAddIn.Application.Range("A21").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No of Suppliers"
            Globals.ThisAddIn.Application.Range("A22").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No of Invoices"
            Globals.ThisAddIn.Application.Range("A23").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Invoice Value"
            Globals.ThisAddIn.Application.Range("A24").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Taxable Value"
            Globals.ThisAddIn.Application.Range("A25").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "IGST"
            Globals.ThisAddIn.Application.Range("A26").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CGST"
            Globals.ThisAddIn.Application.Range("A27").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "SGST"
            Globals.ThisAddIn.Application.Range("A28").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Cess"
            Globals.ThisAddIn.Application.Range("B19").Select()
            ' Only column B (GSTR1) or column C (GSTR2) receives values below. The GSTR 3 column is
            ' written as a heading only.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "GSTR 1"
            Globals.ThisAddIn.Application.Range("C19").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "GSTR 2"
            Globals.ThisAddIn.Application.Range("D19").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "GSTR 3"
            Globals.ThisAddIn.Application.Range("A19:D19").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = xlCenter
                .VerticalAlignment = xlBottom
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = xlContext
                .MergeCells = False
            End With
            ' Bold is applied three times: to the heading row A19:D19, to the merged title, and to
            ' column A from A19 down to the last contiguous label, which is A28 as written here.
            ' AutoFit on column A runs after all the labels exist, so it sizes the column to the
            ' longest one.
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.Range("A18:D18").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.Range("A19").Select()
            Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            ' Since only GSTR1 or GSTR2 reaches this point, column B receives the sales figures
            ' and column C the purchase figures. For example, a GSTR2 run writes its row count to
            ' C20.
            Dim SumCol As String = If(Rb_GSTR1.Checked, "B", "C")
            Globals.ThisAddIn.Application.Range(SumCol & "20").Select()
            ' The nine totals are read after the import call, so they show whatever values they
            ' hold once that call has returned.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = RowCnt1
            Globals.ThisAddIn.Application.Range(SumCol & "21").Select()
            ' Supplier1 fills the "No of Suppliers" row in both GSTR1 and GSTR2 runs.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Supplier1
            Globals.ThisAddIn.Application.Range(SumCol & "22").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = NoInvoices1
            Globals.ThisAddIn.Application.Range(SumCol & "23").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = TransVal1
            Globals.ThisAddIn.Application.Range(SumCol & "24").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = TaxVal1
            Globals.ThisAddIn.Application.Range(SumCol & "25").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = IGST1
            Globals.ThisAddIn.Application.Range(SumCol & "26").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CGST1
            Globals.ThisAddIn.Application.Range(SumCol & "27").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = SGST1
            Globals.ThisAddIn.Application.Range(SumCol & "28").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Cess1
            ' The handler ends with A1 selected on the summary sheet, so that sheet is the active
            ' one when the form closes.
            Globals.ThisAddIn.Application.Cells(1, 1).Select()
        Catch ex As Exception
            ' Unlike the formatting steps, a summary failure is reported to the user, and the form
            ' still closes afterwards.
            MessageBox.Show("Summary could not be written: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        ' Reached after either import path.
        Me.Close()

    End Sub

End Class
