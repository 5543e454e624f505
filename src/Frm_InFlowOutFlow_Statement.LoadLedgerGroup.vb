' Fills the Chk_Grpledger checklist with the ledgers under the group chosen in Cbo_LoadGroup,
' keeping only ledgers with a positive current-year or opening balance. It queries Tally's
' ListofAllLedgers table over ODBC and loads the recordset into a temporary Excel sheet through a
' QueryTable. It then copies the Name column to the clipboard and splits that text into list
' items. Excel screen updating and alerts stay off while it runs and are switched back on at each
' exit from the Try blocks.
Imports System.EventArgs
Imports WP = Microsoft.Office.Interop.Word
Imports pdf = iTextSharp.text
Imports pdfWrite = iTextSharp.text.pdf
Imports System.Math
Imports System.Object
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop.Word
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel


Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedgerGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Chk_Grpledger.Items.Clear()
        Chk_GrpSelectAll.CheckState = False
        Try


            Dim cen As String = Nothing
            Dim Condi As String = Nothing
            Dim Rev_Element As String = Nothing


            cen = "$Name as [Name],$Parent as [Parent]"

            ' Embedded quotes are doubled, so a group Cash gives $Parent ="Cash" And (...); a
            ' missing selection throws here and lands in the outer Catch.
            Condi = "$Parent =""" + Cbo_LoadGroup.SelectedItem.ToString + """ And ($_ThisYearBalance > 0 Or $OpeningBalance > 0)"

            Rev_Element = "ListofAllLedgers"

            Dim DSN As Object = Nothing
            Dim rs As Object = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the matching DSN
                ' is chosen for each.
                If IntPtr.Size = 4 Then
                    '32-bit
                    DSN = CreateObject("ADODB.Connection")
                    DSN.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    '64-bit
                    DSN = CreateObject("ADODB.Connection")
                    DSN.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Dim Invxtr As Integer = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient; in Open, 1 is adOpenKeyset and 3 is adLockOptimistic.
                rs.CursorLocation = 3
                rs.Open("Select " + cen + " from  " + Rev_Element + " where " + Condi + "", DSN, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failed query is reported the same way as a failed connection, after the open
                ' connection is closed.
                DSN.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try


            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Dim myCustomQueryTable As QueryTable
            ' Sheets.Add makes the new sheet active, so the later ActiveSheet references all
            ' target it.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet named Ledger already exists; the error is ignored and
                ' the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"

            Catch ex As Exception

            End Try

            myCustomQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(rs, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet
            ' Refresh must run while the recordset is still open, so it comes before rs.Close.
            ' The connection is closed with it, also when Refresh fails.
            Try
                myCustomQueryTable.Refresh()
                rs.Close()
            Finally
                DSN.Close()
            End Try
            rs = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the header row up to its last filled cell and strips "$" from the column
                ' names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.selection, Globals.ThisAddIn.Application.selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)



                cen = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                ' End(xlDown) extends the selection from A2 to the last contiguous filled cell of
                ' the Name column.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim LedgerName As String = Clipboard.GetText()

                Try
                    ' Removes double quotes from the copied text, and Trim drops the trailing line
                    ' break so the split yields no empty last item.
                    LedgerName = LedgerName.Replace("""", "").Trim
                Catch ex As Exception

                End Try
                ' For example, "Cash" CRLF "Bank" splits into two items, Cash and Bank.
                Dim Listt As String() = LedgerName.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' In VB an empty string equals Nothing, so this branch runs when no ledger text
                ' was copied.
                If LedgerName = Nothing Then
                    ' The placeholder entry means no group was chosen, so no message is shown.
                    If Cbo_LoadGroup.SelectedItem.ToString = "--Please Select Parent Name--" Then
                    Else
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                Else
                    For Each Item As String In Listt
                        Chk_Grpledger.Items.Add(Item)
                    Next
                End If

                ' The temporary sheet is reselected and deleted; DisplayAlerts is False, so Excel
                ' shows no delete confirmation.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' The progress bar is ended on the normal path as well as in each Catch.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
