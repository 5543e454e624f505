' Lets the user mark where the transaction table starts and ends on the active Excel sheet.
' Entering txt_CellAddress prompts for the header row, calls LoadExcelColumnData, and then scans
' down the chosen date column to propose a last row. The user can accept that row or pick a
' different one in a second prompt. Chosen addresses go into txt_CellAddress and txt_EndRow, and
' Excel's alert and screen-update flags are switched around each prompt. Errors in these steps are
' caught and ignored.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    Private Sub cb_BankName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_BankName.SelectedIndexChanged
        Dim bankName As String = Nothing

        Try
            ' If nothing is selected, SelectedItem is Nothing and ToString throws, so the empty
            ' Catch leaves txt_BankName unchanged.
            bankName = cb_BankName.SelectedItem.ToString()
            txt_BankName.Text = bankName
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txt_CellAddress_Enter(sender As Object, e As EventArgs) Handles txt_CellAddress.Enter
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        ' This must run before SelectLastRowBasedOnDate, which reads the header address from
        ' txt_CellAddress.
        StartingRangeData()
        Try
            LoadExcelColumnData()
        Catch ex As Exception

        End Try
        SelectLastRowBasedOnDate()

        Try
            RB_Date_ColumnName.Checked = True
            RB_VoucherType_Column.Checked = True

        Catch ex As Exception

        End Try

        Me.BringToFront()

        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Public Sub StartingRangeData()
        Dim rg As Excel.Range = Nothing
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try

            ' Type 8 asks Excel for a range. On cancel the returned value cannot be assigned to a
            ' Range, so rg stays Nothing and the previous address is kept.
            rg = Globals.ThisAddIn.Application.InputBox("Please select the row address of headers of the transaction.", "SPECIFY RANGE",,,,,, 8)

        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Globals.ThisAddIn.Application.ScreenUpdating = False

        If rg Is Nothing Then
            Exit Sub
        End If
        ' Address(0, 0) gives a relative address, such as "B5" for one cell or "B5:F5" for a
        ' picked row.
        txt_CellAddress.Text = rg.Address(0, 0).Replace("$", "")
    End Sub

    Protected Sub SelectLastRowBasedOnDate()
        Try

            Dim startCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_CellAddress.Text).Column
            Dim startRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_CellAddress.Text).Row
            ' The last used column is the first used column plus the column count minus one. For
            ' example, a UsedRange starting at column 2 with 5 columns ends at column 6.
            Dim EndCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.USedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.USedRange.Columns.Count - 1
            Dim EndRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1
            Dim lastrow As Integer = 0
            Dim getStartCol As Integer = 0
            Try
                ' If several headers match cb_SelectDate, the last one wins. If none match,
                ' getStartCol stays 0.
                For col As Integer = startCol To EndCol
                    Dim cellValue As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(startRow, col).Value

                    If cellValue = cb_SelectDate.SelectedItem.ToString() Then
                        getStartCol = col
                    End If

                Next

                ' The scan stops at the first cell that cannot convert to a date, and the row
                ' above it becomes the last row. For example, with headers in row 5, dates in rows
                ' 6–20 and text in row 21, lastrow is 20. Blank cells convert without error, so
                ' they do not stop the scan.
                For row As Integer = startRow + 1 To EndRow

                    Dim dateval As Date
                    Try
                        dateval = Convert.ToDateTime(Globals.ThisAddIn.Application.ActiveSheet.Cells(row, getStartCol).Value)
                    Catch ex As Exception
                        lastrow = row - 1

                        Exit For
                    End Try
                    lastrow = EndRow
                Next
                ' Only the row number matters here; column A is used as a prefix, giving "A20".
                txt_EndRow.Text = "A" & lastrow

                ' Yes keeps the proposed row. No falls through to EndingRangeData, so the user can
                ' pick the row by hand.
                If MessageBox.Show("The last row of the transaction is selected based on the valid Date given in the selected Date column." & vbCrLf & vbCrLf & "Click ""Yes"" to confirm if this is correct" & vbCrLf & "Click ""No"" to select the last transaction row from the bank statement.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Exit Sub
                End If

                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True


                EndingRangeData()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = False
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    Public Sub EndingRangeData()
        Dim rg As Excel.Range = Nothing
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try

            rg = Globals.ThisAddIn.Application.InputBox("Please select the row address of last transaction.", "SPECIFY RANGE",,,,,, 8)

        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ScreenUpdating = False

        If rg Is Nothing Then
            Exit Sub
        End If
        ' Overwrites the proposed last row with the row the user picked.
        txt_EndRow.Text = rg.Address(0, 0).Replace("$", "")
    End Sub

    Private Sub txt_CellAddress_TextChanged(sender As Object, e As EventArgs) Handles txt_CellAddress.TextChanged
        ' Clears any error shown for the address as soon as the text is edited.
        ErrorProvider1.Clear()
    End Sub
End Class
