' Cleans a sales sheet in the active Excel workbook below a given header row, then saves the
' workbook. A first pass finds the date column chosen in cb_SelectDate and deletes data rows whose
' date cell is blank, made of one repeated character, or contains "Total". A second pass deletes
' fully empty rows, then removetranswithoutDebitCreditDate_Mulitple gets the same header row
' number.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports System.Threading.Thread
Imports Microsoft.Office.Interop.Excel
Imports System.Xml.Serialization
Imports System.Net.Http
Imports System.Data.Odbc
Imports System.Data.OleDb

Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Cryptography
Imports System.Drawing.Imaging


Imports System.Text.RegularExpressions.Regex

Imports System.Management

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form


    Private Sub Remove_Empty_Rows_Mulitple(ByVal StartRowNo As Integer)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim EndRow As Integer = 0
        ' Read before any deletion, so the second pass starts from the sheet's original row count.
        EndRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim StartRow As Integer = 0

        StartRow = StartRowNo
        Dim CellRowNo As Integer = 0
        Try

            Dim ucount As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count

            Dim search_str_Clmn As String = ""

            search_str_Clmn = cb_SelectDate.SelectedItem.ToString()

            Dim Getcolno As Integer = 0
            Dim c As Integer = 0

            Try
                ' Match type 0 requires an exact match; its 1-based position within the whole row
                ' is the column number, e.g. a header in column D gives 4.
                CellRowNo = Globals.ThisAddIn.Application.WorksheetFunction.Match(cb_SelectDate.SelectedItem.ToString(), Globals.ThisAddIn.Application.ActiveSheet.Rows(StartRow), 0)
            Catch exe As Exception
                ' CellRowNo then stays 0, so the Cells call below throws and the first pass ends
                ' in its catch without deleting anything.
                System.Windows.Forms.MessageBox.Show("The selected date column was not found in the header row.", "T-CAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

            End Try
            Getcolno = CellRowNo

            c = StartRowNo
            c = c + 1
            Dim rowdata As String

            Dim endrows As Integer = 0
            endrows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Try
                ' Walks upward so a deleted row never shifts rows still to be checked; the header
                ' row is excluded.
                For icls = endrows To c Step -1
                    rowdata = ""
                    rowdata = Globals.ThisAddIn.Application.ActiveSheet.Cells(icls, Getcolno).Value

                    If rowdata = "" Or rowdata = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.rows(icls).entirerow.delete
                    Else
                        ' Distinct works on characters, so a separator like "-----" yields one
                        ' distinct character and is deleted, as is any one-character value.
                        If rowdata.Distinct.Count = 1 Or rowdata.Contains("Total") Then
                            Globals.ThisAddIn.Application.ActiveSheet.rows(icls).entirerow.delete
                        Else

                        End If
                    End If
                Next
            Catch exc As Exception
                Globals.ThisAddIn.Application.ScreenUpdating = False
            End Try

        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = False
        End Try


        Try
            Dim EndRows As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count

            StartRow = StartRow + 1

            ' CountA of 0 means no cell in the row holds a value.
            For i As Long = EndRow To StartRow Step -1

                Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i))
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0.0) Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                End If
            Next
            ' Runs only after both passes, on the already cleaned rows.
            removetranswithoutDebitCreditDate_Mulitple(StartRowNo)
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Alerts are off so the save raises no Excel prompts; errors here are shown to the
            ' user.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.DisplayAlerts = False
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "T-CAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = False

    End Sub

End Class
