' Reads one starting-period value from an ODBC data source and shows it in the form's
' Txt_StartingPeriod box, using a temporary Excel worksheet to land and reshape the query result.
' TallyCrush connects through ADO, binds the recordset to a QueryTable, and transposes the header
' and value into row 1. It then reads B1 and deletes the sheet. Excel alerts and screen updating
' stay off for the run, and the Finally block turns them back on. A help button opens the payroll
' topic page.
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports T_CAAT.GlobalVariable1



Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

#Region "TALLY DATA IMPORT"

    Private Sub TallyCrush()

        ' Alerts are off so that adding and deleting sheets raises no prompts. Screen updating is
        ' off for speed. Both are restored in the Finally block whichever path exits.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' These are late-bound ADO objects, declared outside the Try so the Finally block can
        ' close whatever was opened.
        Dim Qs As Object = Nothing
        Dim rs As Object = Nothing

        Try

            Dim selectFields As String = Nothing
            Dim tableName As String = Nothing
            ' Together with tableName, this builds the query "Select $StartingFrom as [Starting
            ' From] from StatCompanyOperations".
            selectFields = "$StartingFrom as [Starting From]"
            tableName = "StatCompanyOperations"

            STartProgressBar()
            Dim QT As Excel.QueryTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN picked
                ' matches the driver bitness the process can load.
                If IntPtr.Size = 4 Then
                    Qs = CreateObject("ADODB.Connection")
                    Qs.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    Qs = CreateObject("ADODB.Connection")
                    Qs.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends the run silently, with no message to the user.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Dim i As Integer

            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                rs.CursorLocation = 3
                rs.Open("Select " & selectFields & " from  " & tableName & " ", Qs, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failed query sets CrushTally to "Yes" and tells the user the source
                ' application must be open with a company selected.
                GlobalVariable1.HttpReplace()
                EndProgressBar()
                CrushTally = "Yes"
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet active, and every later ActiveSheet call relies on
            ' that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' The rename fails if a "StartYear" sheet already exists, so the current
                ' millisecond (0 to 999) is appended, for example "StartYear_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond

            End Try
            ' The sheet object is kept so it can still be deleted at the end, even if its name
            ' changes meanwhile.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound to the open recordset at A1 of the active sheet. Refresh
            ' copies the rows in, and only after that is the connection closed.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet
            QT.Refresh()
            Qs.Close()
            Qs = Nothing

            Try


                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' This strips "$" from the header cells, and the next line then sets the A1 header
                ' explicitly.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim row As Integer
                ' row is the first empty row below the data. With a header and one value,
                ' UsedRange has 2 rows, so row = 3.
                row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & row & "").Select
                ' The block starting at A1 is pasted transposed at A{row}, so the column "Starting
                ' From" plus its value becomes a row, for example A3 and B3.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Rows are deleted bottom-up, from row-1 to 1, so the indices don't shift. With
                ' row = 3, rows 2 and then 1 go, leaving the transposed row in row 1.
                For i = row - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column A and freezing keeps the label column visible.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()

                Catch ex As Exception


                End Try
                Try
                    ' After the transpose and the deletions, B1 holds the starting-period value.
                    ' Its displayed text is read into the text box.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                Catch ex As Exception

                End Try

                Try


                    ' Text returns the cell's displayed, formatted string rather than its raw
                    ' value. Any failure leaves the text box unchanged.
                    Dim largestWord As String = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Text)
                    Txt_StartingPeriod.Text = largestWord

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted by name first, falling back to the saved object if that
                    ' name lookup fails, so the sheet exists only until the value is read.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            EndProgressBar()
        Finally
            Try
                If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
                If Qs IsNot Nothing AndAlso Qs.State <> 0 Then Qs.Close()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

#End Region

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' This opens the PayrollTransactions.html topic of the help file named by
            ' TCAAT_gReHelpFile, and any error is ignored.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "PayrollTransactions.html")
        Catch ex As Exception
        End Try
    End Sub
End Class
