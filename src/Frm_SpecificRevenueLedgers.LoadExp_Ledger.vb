' Loads ledger names from an ODBC accounting data source into the form's ledger pickers by routing
' the query result through a temporary Excel worksheet, and handles two form controls.
' LoadExp_Ledger opens a connection matched to the process bitness and runs a query filtered by
' primary group. It writes the recordset to a staging sheet through a QueryTable, copies the name
' column to the clipboard, and splits it into unique entries for Cbo_LedgerName, Chk_SelectLedger
' and the lst1/MySource1 autocomplete list. Excel screen updating and alerts are switched off
' while this runs, and the staging sheet is then deleted. EmpRow removes fully empty rows from the
' active sheet.
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports WINCER_GRD.CommonFunction
Imports WINCER_TAB

Imports System.Drawing.Printing
Imports System.IO.File
Imports System.IO.Path

Imports System.Data.Linq.SqlClient


Imports System.ComponentModel.ProgressChangedEventArgs
Imports System.Windows.Forms.VisualStyles.VisualStyleElement


Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Core


Partial Public Class Frm_SpecificRevenueLedgers
    Inherits System.Windows.Forms.Form

    Private Sub LoadExp_Ledger()
        ' Turning off redraw and prompts lets the sheet add, select and delete steps run without
        ' flicker and without a delete confirmation dialog.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        STartProgressBar()

        ' Every target list is reset so a reload does not pile names onto the previous load. The
        ' placeholder added next sits at index 0, which the later SelectedIndex = 0 chooses.
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst1.Clear()
        MySource1.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        Dim oCon As Object = Nothing
        Try

            Dim cmd As String = Nothing
            Dim cmd1 As String = Nothing
            Dim cmd2 As String = Nothing
            Dim qry As Excel.QueryTable
            Dim oRs As Object = Nothing
            Dim flg As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN opened
                ' must match that bitness. If neither branch runs, oCon stays Nothing, so the
                ' recordset Open below fails and lands in the catch after it.
                If IntPtr.Size = 4 Then
                    oCon = CreateObject("ADODB.Connection")
                    oCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oCon = CreateObject("ADODB.Connection")
                    oCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' This exit skips the restore at the end of the method, so Excel's settings are
                ' put back here first.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            flg = 1
            Try

                oRs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, which gives the recordset a client-side cursor.
                oRs.CursorLocation = 3

                ' "All" and an unchecked filter both query the same six income, expense, purchase
                ' and sales groups. If no group item is selected, SelectedItem.ToString throws,
                ' and the catch below shows the not-opened message.
                If Chk_PrimaryGroup.Checked = True Then
                    Dim myArr As String = Nothing
                    myArr = Cb_PrimaryGroupList.SelectedItem.ToString

                    If myArr = "All" Then
                        oRs.Open("Select $Name as [Name] From ListofAllLedgers Where $_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts'", oCon, 1, 3)
                    Else
                        ' Single quotes are doubled so a group name that contains an apostrophe
                        ' stays a valid string literal.
                        oRs.Open("Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = '" & myArr.Replace("'", "''") & "'", oCon, 1, 3)
                    End If
                Else
                    oRs.Open("Select $Name as [Name] From ListofAllLedgers Where $_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts'", oCon, 1, 3)
                End If

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                If oCon IsNot Nothing Then oCon.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' Sheets.Add makes the new sheet active, so every ActiveSheet reference below points
            ' at this staging sheet. If a sheet named "Groups" already exists, the rename fails
            ' silently and the default name is kept.
            Dim stgSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch

            End Try
            ' The QueryTable writes the field header to row 1 and one ledger name per row from A2
            ' down.
            qry = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qry.Refresh()


            ' The connection is closed once the data is on the sheet, because every later step
            ' reads from the worksheet.
            oCon.Close()
            oCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The header row is selected to its last filled cell and "$" is stripped from the
                ' field names. A1 is then set to "Name" in any case.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    .Select()
                End With
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:= _
                        Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                cmd = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"


                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                ' The selection runs from A2 to the last contiguous filled cell below it. Copying
                ' it puts one cell per line on the clipboard. For example, A2="Rent" and
                ' A3="Wages" give "Rent", CRLF, "Wages", CRLF; after Trim this splits into two
                ' names with no empty tail entry.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                    .Select()
                End With

                Globals.ThisAddIn.Application.Selection.Copy()

                Dim pm As String = Clipboard.GetText()
                Try
                    ' Quote characters are removed from the copied text, and Trim drops the
                    ' trailing line break.
                    pm = pm.Replace("""", "").Trim()
                    HttpReplace()
                Catch ex As Exception

                End Try

                Try
                    ' In VB an empty string equals Nothing, so an empty clipboard leaves only the
                    ' placeholder in the combo.
                    If pm = Nothing Then

                    Else
                        Dim values As String() = pm.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        For Each line As String In values

                            ' Each collection is checked for duplicates on its own, so a name
                            ' repeated on the sheet appears once in each list.
                            If Chk_SelectLedger.Items.Contains(CStr(line) & "") = True Then

                            Else
                                Chk_SelectLedger.Items.Add(line)
                            End If
                            If Cbo_LedgerName.Items.Contains(CStr(line) & "") = True Then

                            Else
                                Cbo_LedgerName.Items.Add(line)
                            End If

                            If lst1.Contains(line) = True Then

                            Else
                                lst1.Add(line)
                            End If


                        Next line

                        Try
                            ' Only the de-duplicated lst1 feeds MySource1. With SuggestAppend and
                            ' CustomSource, typing in the combo suggests and completes from these
                            ' names.
                            MySource1.AddRange(lst1.ToArray)
                            Cbo_LedgerName.AutoCompleteCustomSource = MySource1
                            Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                        Catch ex As Exception

                        End Try

                    End If
                    Cbo_LedgerName.SelectedIndex = 0

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The staging sheet is selected and deleted through the active window.
                ' DisplayAlerts is off, so no confirmation prompt appears.
                stgSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                EndProgressBar()
            Catch ex As Exception
                ' On a failure in the worksheet steps, the staging sheet is deleted directly and
                ' the error is shown. Execution then continues to the final restore.
                EndProgressBar()
                stgSheet.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            EndProgressBar()
        Catch ex As Exception
            ' The connection may still be open if the failure happened before the Close above.
            If oCon IsNot Nothing Then oCon.Close()
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

        ' Every path except the two early Exit Subs reaches this point, and those two restore the
        ' settings themselves.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.CheckedChanged
        ' Shows only the "containing" group box, clears earlier text and matches, and then removes
        ' blank rows from the active sheet.
        If Rb_Containing.Checked = True Then
            Grp_Containing.Visible = True
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()

            Grp_Grouped.Visible = False
            Grp_Equal.Visible = False

            EmpRow()

        End If
    End Sub

    Private Sub EmpRow()

        Try
            ' The last used row is the used range's first row plus its row count minus 1. For
            ' example, a used range of B3:D10 gives 3 + 8 - 1 = 10.
            Dim number As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            Dim emptyrow As Long
            ' The loop walks upward so that deleting a row does not shift rows it has not yet
            ' checked. CountA of 0 means the entire row is empty.
            For emptyrow = number To 1 Step -1
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(emptyrow))) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(emptyrow).entirerow.delete()
                End If
            Next

            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.DisplayAlerts = True

            ' EndPrb runs on both success and failure, so the progress display is closed either
            ' way.
            EndPrb()

        Catch ex As Exception
            EndPrb()

        End Try
    End Sub

    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        ' Checks or unchecks every item in Chk_Grpledger to follow the select-all box.
        If Chk_GrpSelectAll.Checked = True Then
            SelectAll(Chk_Grpledger)
        ElseIf Chk_GrpSelectAll.Checked = False Then
            UnSelectAll(Chk_Grpledger)
        End If
    End Sub

End Class
