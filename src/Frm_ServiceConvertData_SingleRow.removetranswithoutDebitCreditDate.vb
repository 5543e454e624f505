' Cleans a table of debit and credit rows on the active Excel sheet. The header row comes from the
' cell address typed on the form, and the debit, credit and date column names chosen in the three
' combo boxes are located in that row with Excel's MATCH. Rows below the header are then walked
' from the bottom up. A row is deleted when its date is missing or unparsable, when both amounts
' are blank or zero, or when an amount is non-numeric, and a lone "-" amount is turned into 0. The
' workbook is saved only when the row loop ends without an error.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Microsoft.Office.Core
Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form


    Public Sub removetranswithoutDebitCreditDate()
        Try
            Dim tran_Cre_Amt As String
            Dim tran_Deb_Amt As String
            Dim Select_Date As String
            Dim Trans_Amt As String
            Dim TransDate As String
            Dim tran_vad_date As Date


            Dim ValDatColIndex As Integer
            Dim DebAmtColIndex As Integer
            Dim CreAmtColIndex As Integer

            Dim TransAmttxtstr As String
            Dim DebAmttxtstr As String
            Dim CreAmttxtstr As String
            Dim ValDatetxtstr As String

            Dim headerrow As Integer


            headerrow = 0


            ' Only the row of the typed address is used as the header row; its column is ignored.
            ' An invalid address throws here, and the outer Catch ends the method without a
            ' message.
            headerrow = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_CellAddress.Text).Row

            tran_Deb_Amt = cb_DebAmt.SelectedItem.ToString
            tran_Cre_Amt = cb_CreAmt.SelectedItem.ToString
            Select_Date = cb_SelectDate.SelectedItem.ToString

            ValDatColIndex = 0
            DebAmtColIndex = 0
            CreAmtColIndex = 0


            Try
                Dim ws1 As Excel.WorksheetFunction = Globals.ThisAddIn.Application.WorksheetFunction


                Dim ColIndex1 As Integer
                Dim itemIndex1 As String

                itemIndex1 = tran_Deb_Amt.ToString

                ColIndex1 = 0

                ' MATCH with 0 needs an exact match of the header text in the header row and
                ' returns a 1-based column number, e.g. a header found in column D gives 4. If
                ' MATCH raises an error, the index stays 0.
                ColIndex1 = ws1.Match(itemIndex1, Globals.ThisAddIn.Application.ActiveSheet.Rows(headerrow), 0)


                DebAmtColIndex = ColIndex1

            Catch ex As Exception

            End Try

            Try
                Dim ws2 As Excel.WorksheetFunction = Globals.ThisAddIn.Application.WorksheetFunction


                Dim ColIndex2 As Integer

                Dim itemIndex2 As String

                itemIndex2 = tran_Cre_Amt.ToString

                ColIndex2 = 0

                ColIndex2 = ws2.Match(itemIndex2, Globals.ThisAddIn.Application.ActiveSheet.Rows(headerrow), 0)


                CreAmtColIndex = ColIndex2


            Catch ex As Exception

            End Try


            Try
                Dim ws3 As Excel.WorksheetFunction = Globals.ThisAddIn.Application.WorksheetFunction


                Dim ColIndex3 As Integer

                Dim itemIndex3 As String

                itemIndex3 = Select_Date.ToString

                ColIndex3 = 0

                ColIndex3 = ws3.Match(itemIndex3, Globals.ThisAddIn.Application.ActiveSheet.Rows(headerrow), 0)


                ValDatColIndex = ColIndex3


            Catch ex As Exception

            End Try

            Dim RowIndex As Integer
            Dim RowIndex2 As Integer
            RowIndex = 0
            ' Last used row is the first used row plus the used row count minus 1, e.g. a used
            ' range starting at row 3 with 10 rows gives 12.
            RowIndex = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1

            ' Starts two rows past the last used row, so the last used rows are included.
            RowIndex = RowIndex + 2

            RowIndex2 = 1

            RowIndex2 = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_CellAddress.Text).Row

            RowIndex2 = RowIndex2 + 1


            Try

                ' Walking bottom-up keeps deletions from shifting rows not yet visited; the loop
                ' stops at the row just below the header.
                For i = RowIndex To RowIndex2 Step -1

                    TransAmttxtstr = ""
                    DebAmttxtstr = ""
                    CreAmttxtstr = ""
                    ValDatetxtstr = ""
                    TransDate = ""

                    ' Despite the variable names, this reads the debit column and the next line
                    ' reads the credit column. A column index left at 0 makes Cells fail, which
                    ' sends control to the Catch below.
                    TransAmttxtstr = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, DebAmtColIndex).Value)

                    DebAmttxtstr = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, CreAmtColIndex).Value)

                    ValDatetxtstr = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, ValDatColIndex).Value)

                    Trans_Amt = TransAmttxtstr.Trim()
                    TransDate = DebAmttxtstr.Trim()

                    ' Both comparisons treat Nothing as an empty string, so this branch runs only
                    ' for a non-empty date cell; empty ones fall to the Else and the row is
                    ' deleted.
                    If ValDatetxtstr <> Nothing Or ValDatetxtstr <> "" Then
                        ' Reset so that a date CDate rejects leaves the default Date value, which
                        ' the next test treats as not a date.
                        tran_vad_date = Nothing
                        Try
                            tran_vad_date = CDate(ValDatetxtstr)
                        Catch ex As Exception

                        End Try


                        If tran_vad_date = CDate("#12:00:00 AM#") Then ' such as not a date
                            Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete


                        ElseIf (TransAmttxtstr = "" Or TransAmttxtstr = Nothing Or TransAmttxtstr = "0") And (DebAmttxtstr = "" Or DebAmttxtstr = Nothing Or DebAmttxtstr = "0") Then
                            ' Both debit and credit are blank or exactly "0", e.g. debit "0" with
                            ' credit "" deletes the row.
                            Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete

                        ElseIf Trans_Amt = "-" Then
                            ' A lone "-" in the debit cell is written back as 0 and the row is
                            ' kept; the credit cell is not checked in that case.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(i, DebAmtColIndex).Value = 0
                        ElseIf TransDate = "-" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(i, CreAmtColIndex).Value = 0
                        ElseIf TransAmttxtstr <> "" Or TransAmttxtstr <> Nothing Then


                            ' Reached whenever debit holds other non-empty text, so e.g. debit
                            ' "12.5" with credit "abc" keeps the row because the credit branch is
                            ' skipped.
                            If Not IsNumeric(TransAmttxtstr) Then
                                Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                            End If

                        ElseIf DebAmttxtstr <> "" Or DebAmttxtstr <> Nothing Then


                            ' Credit is checked only when debit is empty, e.g. debit "" with
                            ' credit "n/a" deletes the row.
                            If Not IsNumeric(DebAmttxtstr) Then

                                Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                            End If

                        End If

                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                    End If
                Next


            Catch ex As Exception
                ' An error in the loop, such as a column index of 0, shows the message and leaves
                ' without saving; rows already deleted stay deleted in the open workbook.
                System.Windows.Forms.MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            ' Reached only when the loop finished without an error.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()


        Catch ex As Exception

        End Try


    End Sub


End Class
