' Event handlers and helpers for the expense-ledger form handle select-all toggles, help, cancel,
' and filling the primary-group combo box. LoadPrimaryGroup opens an ODBC data source through
' ADODB and pulls the primary-group column into a temporary worksheet with a QueryTable. It copies
' the values back through the clipboard into the combo box and its autocomplete list, then deletes
' the sheet. Excel's ScreenUpdating and DisplayAlerts flags are switched off during the work and
' restored on exit or cancel. GetNewXMLFile and EmpRow are standalone helpers that clean an XML
' string to disk and strip blank worksheet rows.
Imports System.IO
Imports System.Xml
Imports System.Net.Mail
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core
Imports System.Xml.XPath
Imports System.Security.Cryptography
Imports System.Data.Odbc
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb

Partial Public Class Frm_Specific_Expense_Ledgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each of the three select-all boxes passes its own list to SelectAll when checked and
    ''' UnSelectAll when cleared, so the list follows the box in both directions.
    ''' </summary>
    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_GrpSelectAll.CheckedChanged

        If Chk_GrpSelectAll.Checked = True Then
            SelectAll(Chk_Grpledger)
        ElseIf Chk_GrpSelectAll.Checked = False Then
            UnSelectAll(Chk_Grpledger)
        End If
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        ElseIf Chk_SelectAll.Checked = False Then
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub

    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        ElseIf Chk_Con_SelectAll.Checked = False Then
            UnSelectAll(Chk_Containing)
        End If
    End Sub

    ''' <summary>
    ''' Closing the form alone leaves Excel's alert and redraw flags as the loaders set them, so
    ''' both are turned back on here.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Btn_Help_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Help.Click
        ' Any failure to open the help file is swallowed, so a missing help file shows nothing to
        ' the user.
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "SpecificExpenseLedgers.html")

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes every completely empty row of the active sheet's used range and then ends the
    ''' progress bar, which happens even if Excel raises an error.
    ''' </summary>
    Private Sub EmpRow()

        Try


            Dim i As Long

            ' The loop runs bottom-up from the last used row. A deletion shifts only rows already
            ' visited. For example, a used range starting at row 3 with 10 rows starts i at 12.
            For i = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1

                ' CountA of zero means no cell in the row holds any value, formulas returning text
                ' included.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then

                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete

                End If
            Next

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndPrb()
        Catch ex As Exception
            EndPrb()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Writes the XML text to test_Db.XML under pfFolderPath\WINCER\T_CAAT with every line holding
    ''' a UDF open or close tag removed. Any failure is silently ignored, so the file may end up
    ''' missing.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)

        Try
            ' The old file is deleted first in its own Try, so a locked or undeletable file does
            ' not stop the write attempt.
            Try

                If (File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")) = True Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' CRLF is listed first so a Windows line break splits once rather than leaving an
            ' empty line between LF and CR.
            Dim lines1 As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim AllLines As List(Of String) = New List(Of String)(lines1)
            ' Removal walks backwards so RemoveAt does not shift indexes still to be checked.
            For i As Integer = AllLines.Count - 1 To 0 Step -1
                If AllLines(i).Contains("<UDF:") = True Or AllLines(i).Contains("</UDF:") Then
                    AllLines.RemoveAt(i)

                End If

            Next

            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML", AllLines)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Choosing the primary-group filter reloads the group list and clears the three radio-button
    ''' filters. DB_PriGrp_Status records the choice as the strings "True" or "False", not a
    ''' Boolean.
    ''' </summary>
    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try

            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Enabled = True
                LoadPrimaryGroup()
                Rb_Parent.Checked = False
                Rb_Ledger.Checked = False
                Rb_Containing.Checked = False
                DB_PriGrp_Status = "True"

            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Enabled = False
                DB_PriGrp_Status = "False"
            End If


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the primary-group combo box from the data source. The two fixed entries stay at
    ''' indexes 0 and 1 ahead of the fetched group names.
    ''' </summary>
    Private Sub LoadPrimaryGroup()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Call STartProgressBar()
        ' The combo items, lst1 and MySource1 are all cleared together so repeated loads do not
        ' accumulate stale or duplicate entries.
        Cb_PrimaryGroupList.Items.Clear()
        lst1.Clear()
        MySource1.Clear()
        Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList.Items.Add("All")

        Dim ActConnection As Object
        Dim Rs1 As Object
        Try

            Dim StrCom1 As String = Nothing
            Dim StrCom2 As String = Nothing
            Dim StrCom As String = Nothing


            StrCom1 = "$Name as [Name]"

            StrCom = "Groups"
            Dim qt As Excel.QueryTable
            ActConnection = Nothing
            Rs1 = Nothing
            'Create the connection for open the query table
            Try
                ' The DSN name depends on process bitness, because a 32-bit or 64-bit Excel needs
                ' a driver of matching width.
                If IntPtr.Size = 4 Then '32 bit
                    ActConnection = CreateObject("ADODB.Connection")
                    ActConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then '64 bit
                    ActConnection = CreateObject("ADODB.Connection")
                    ActConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch exo As Exception
                EndProgressBar()

                ' Exit Sub here still runs the Finally block, which restores Excel's flags and
                ' closes whatever was opened.
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim icol = 1
            Try
                ' Create Recordset Object
                Rs1 = CreateObject("ADODB.Recordset")
                ' Set Recordset Cursor location to Client Side
                Rs1.CursorLocation = 3
                '                                                                        ActiveConnection, CursorType, LockType

                Rs1.Open("Select $_PrimaryGroup From LedgerUnderExpensesGroup", ActConnection, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False 'added for error notification while saving the worksheet

            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' A new sheet is added to receive the query results. Renaming it can fail if a sheet
            ' of that name already exists, and that failure is ignored.
            Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "PrimaryGroup"
            Catch ex As Exception
            End Try
            ' The QueryTable uses the open recordset as its connection and writes the header in A1
            ' with the data below it.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New System.Data.DataSet()

            qt.Refresh()
            ' The connection is closed and cleared right after the refresh, so the Finally check
            ' finds it Nothing and only the recordset may still need closing.
            ActConnection.Close()
            ActConnection = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Field names come back prefixed with "$", and the prefix is stripped from the
                ' header row before A1 is overwritten anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                                  :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                    ReplaceFormat:=False)
                StrCom1 = "$_PrimaryGroup as [PrimaryGroup]"

                Globals.ThisAddIn.Application.Cells(1, 1).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' The column is selected from A2 down to the last contiguous value, so a blank
                ' cell in the data cuts the list short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' The values are read back as clipboard text, one line per cell, and a previous
                ' clipboard content is overwritten by the Copy.
                Dim MyText As String = Windows.Forms.Clipboard.GetText
                Try
                    ' Quotes are removed because Excel wraps cells containing line breaks or
                    ' quotes in double quotes when copying as text.
                    MyText = MyText.Replace("""", "").Trim
                    Call HttpReplace()
                Catch ex As Exception

                End Try

                Try
                    If MyText = vbNullString Then
                    Else
                        Dim lines2 As String() = MyText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                        ' Only new, non-empty names are added. Clipboard lines "Direct Expenses",
                        ' "Indirect Expenses", "Direct Expenses" add two entries. A group
                        ' literally named "All" would be skipped because that item already exists.
                        For Each item In lines2
                            If Cb_PrimaryGroupList.Items.Contains(item) Then
                            Else
                                If item = vbNullString Then

                                Else
                                    Cb_PrimaryGroupList.Items.Add(item)
                                    lst1.Add(item)
                                End If

                            End If

                        Next

                        Try
                            MySource1.AddRange(lst1.ToArray())
                            ' Autocomplete draws on lst1, which holds only fetched names, so the
                            ' placeholder and "All" are never suggested.
                            Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                            Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource

                        Catch ex As Exception
                        End Try



                    End If
                    ' Index 0 is the placeholder, so after each load no group counts as chosen.
                    Cb_PrimaryGroupList.SelectedIndex = 0

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The temporary sheet is selected so it is the one deleted. Alerts are still off,
                ' so Excel does not ask for confirmation.
                TmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try


            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()

        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' A State of 0 means the ADO object is closed, so only objects still open are closed
            ' here.
            If Rs1 IsNot Nothing AndAlso Rs1.State <> 0 Then Rs1.Close()
            If ActConnection IsNot Nothing AndAlso ActConnection.State <> 0 Then ActConnection.Close()
        End Try


    End Sub


    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click

        Dim Obj As Frm_TCAAT_TipOftheDay
        Obj = New Frm_TCAAT_TipOftheDay
        ' The tip form is shown modally, blocking this form until it closes.
        Obj.ShowDialog()
    End Sub

    ''' <summary>
    ''' Any key press in the ledger combo box closes its dropdown list, so typing works against the
    ''' autocomplete rather than an open list.
    ''' </summary>
    Private Sub Cbo_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        Cbo_LedgerName.DroppedDown = False
    End Sub
End Class
