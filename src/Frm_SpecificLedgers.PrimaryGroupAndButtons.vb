' Wires the select-all boxes to SelectAll and UnSelectAll on their check lists, handles cancel,
' help and the tip dialog, and fills the primary-group combo box from an ODBC data source.
' LoadPrimaryGroup opens an ADODB connection, places the recordset on a temporary worksheet
' through a QueryTable, copies the data column through the clipboard, and adds each distinct
' non-empty line to the combo box and its autocomplete source before deleting the sheet. Choosing
' a group clears the radio buttons and ledger lists. Excel's ScreenUpdating and DisplayAlerts are
' switched off during sheet work and switched back on afterwards. Helpers also delete blank rows
' from the active sheet and rewrite an XML file without its UDF lines.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.File
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlBordersIndex
Imports Microsoft.Office.Interop.Excel.XlLineStyle
Imports Microsoft.Office.Interop.Excel.XlBorderWeight
Imports Microsoft.Office.Interop.Excel.XlPattern
Imports Microsoft.Office.Interop.Excel.XlDirection
Imports Microsoft.Office.Interop.Excel.XlLookAt
Imports Microsoft.Office.Interop.Excel.XlSearchOrder
Imports System.Data.SqlClient

Partial Public Class Frm_SpecificLedgers
    Inherits System.Windows.Forms.Form

#Region " Check Box"
    ''' <summary>
    ''' Checking selects every item in Chk_Grpledger and unchecking clears them; the two other
    ''' select-all handlers below follow the same pattern for their own lists.
    ''' </summary>
    Private Sub Chk_GrpSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        If Chk_GrpSelectAll.Checked = True Then
            SelectAll(Chk_Grpledger)
        ElseIf Chk_GrpSelectAll.Checked = False Then
            UnSelectAll(Chk_Grpledger)
        End If
    End Sub
    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged

        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        ElseIf Chk_SelectAll.Checked = False Then
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub
    Private Sub Chk_Con_SelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_Con_SelectAll.CheckedChanged

        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        ElseIf Chk_Con_SelectAll.Checked = False Then
            UnSelectAll(Chk_Containing)
        End If
    End Sub

#End Region

#Region "Close & Back & Next"


    ''' <summary>
    ''' Alerts and screen updating are turned back on here because the loading routines may have
    ''' left them off.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Opens the SpecificLedgers.html topic in the help file named by TCAAT_gReHelpFile; any
    ''' failure, such as a missing file, is ignored so the form stays usable.
    ''' </summary>
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            Dim helpFile As String = TCAAT_gReHelpFile
            Dim keyword As String = "SpecificLedgers.html"
            Help.ShowHelp(Me, helpFile, HelpNavigator.Topic, keyword)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Empty Rows Deletion"

    ''' <summary>
    ''' The last used row is the first row of UsedRange plus its row count minus one, so a range
    ''' starting at row 3 with 10 rows gives 12. The loop runs bottom up so that deleting a row
    ''' never shifts a row that is still unchecked. CountA of zero means the row has no non-empty
    ''' cell.
    ''' </summary>
    Private Sub EmpRow()
        Try
            Dim rCount As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            Dim i As Long
            For i = rCount To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete()
                End If
            Next i
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' EndPrb runs on both the success and error paths, so the progress indicator always
            ' ends.
            EndPrb()
        Catch ex As Exception
            EndPrb()
        End Try
    End Sub
#End Region

#Region " GetNewXMLFile"
    ''' <summary>
    ''' The old file is deleted first, and a failed delete is ignored because WriteAllLines
    ''' overwrites the file anyway.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                Else

                End If
            Catch ex As Exception
            End Try
            ' CRLF is listed before LF and CR, so a Windows line ending splits once instead of
            ' leaving an empty entry between CR and LF.
            Dim xmlstrResponse() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim newxml As New List(Of String)(xmlstrResponse)
            Dim i As Integer
            ' The loop runs backwards so RemoveAt does not skip the line that follows a removed
            ' one. The whole line is dropped when it holds an opening or closing UDF tag,
            ' including any other text on that line.
            For i = newxml.Count - 1 To 0 Step -1
                If newxml(i).Contains("<UDF:") Or newxml(i).Contains("</UDF:") Then
                    newxml.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", newxml)

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Custom PrimaryGroupList"

    ''' <summary>
    ''' Turning the option on reloads the group list and clears the three radio buttons.
    ''' DB_PriGrp_Status is kept as the string "True" or "False", not as a Boolean.
    ''' </summary>
    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Enabled = True
                Call LoadPrimaryGroup()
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


    Private Sub LoadPrimaryGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cb_PrimaryGroupList.Items.Clear()
        lst1.Clear()
        MySource1.Clear()

        ' The placeholder and "All" always sit at indices 0 and 1, so real groups start at index
        ' 2. Setting SelectedIndex to 0 at the end shows the placeholder.
        Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList.Items.Add("All")
        Dim objConn1 As Object = Nothing
        Try
            Dim Xmlcontent As String = Nothing
            Dim sqlstr As String = Nothing
            Dim MasterType As String = Nothing
            Xmlcontent = "$Name as [Name]"
            MasterType = "Groups"
            Dim QT As Excel.QueryTable
            Dim adoRs1 As Object = Nothing
            Dim RecordsAffected As Integer = 1
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each bitness
                ' uses its own DSN. If the open fails, the progress bar stops and the method exits
                ' with a message.
                If (IntPtr.Size = 4) Then
                    objConn1 = CreateObject("ADODB.Connection")
                    objConn1.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    objConn1 = CreateObject("ADODB.Connection")
                    objConn1.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                adoRs1 = CreateObject("ADODB.Recordset")

                ' In ADO, a CursorLocation of 3 is a client-side cursor, and the arguments 1 and 3
                ' open a keyset cursor with optimistic locking. The query keeps only groups with a
                ' nonzero opening balance, year balance, cash inflow or cash outflow.
                adoRs1.CursorLocation = 3
                adoRs1.Open("Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", objConn1, 1, 3)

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
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' The new sheet becomes the active sheet. Renaming it fails if a sheet called
            ' PrimaryGroup already exists, and that failure is ignored.
            Dim PrimarySheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "PrimaryGroup"
            Catch ex As Exception
            End Try
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(adoRs1, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet

            ' With BackgroundQuery set to False, Refresh waits until the rows are written. This is
            ' needed before the cells are read and before the connection is closed.
            QT.Refresh(BackgroundQuery:=False)
            objConn1.Close()
            objConn1 = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight)).Select()
                ' The header cells are cleaned of "$" characters, then A1 is overwritten with a
                ' plain header.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=xlPart,
                     SearchOrder:=xlByRows, MatchCase:=False, SearchFormat:=False,
                    ReplaceFormat:=False)
                Xmlcontent = "$_PrimaryGroup as [PrimaryGroup]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' End(xlDown) stops at the first blank cell, so only the unbroken block of values
                ' under the header is copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim strData As String
                strData = Clipboard.GetText()
                Try
                    ' Quotes are removed, and Trim drops the trailing newline so the split does
                    ' not end with an empty entry.
                    strData = strData.Replace("""", "").Trim

                    HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    If strData = Nothing Then
                    Else
                        Dim LineDelimiter() As String = {Environment.NewLine}

                        ' Items.Contains skips repeats, so lines A, B and A add only A and B; a
                        ' line equal to "All" is also skipped, and empty lines are never added.
                        Dim Values() As String = strData.Split(LineDelimiter, StringSplitOptions.None)
                        For Each singleLine As String In Values
                            If Cb_PrimaryGroupList.Items.Contains(singleLine) Then
                            Else
                                If singleLine = Nothing Then

                                Else
                                    Cb_PrimaryGroupList.Items.Add(singleLine)
                                    lst1.Add(singleLine)
                                End If
                            End If
                        Next
                        Try
                            ' The autocomplete source holds only real group names, not the
                            ' placeholder or "All".
                            MySource1.AddRange(lst1.ToArray)
                            Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                            Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                        Catch ex As Exception

                        End Try
                    End If
                    Cb_PrimaryGroupList.SelectedIndex = 0
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The temporary sheet is selected and then deleted. DisplayAlerts is off, so Excel
                ' shows no confirmation prompt.
                PrimarySheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' On failure the temporary sheet is deleted directly and the Excel flags are
                ' restored before the message is shown.
                PrimarySheet.Delete()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' A state of 1 means the connection is still open, which happens when an error occurs
            ' before the normal close. The Excel flags are restored on every path.
            If objConn1 IsNot Nothing AndAlso objConn1.State = 1 Then objConn1.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
    ''' <summary>
    ''' Changing the group clears the radio buttons and every ledger list, so names loaded for the
    ''' previous group do not remain.
    ''' </summary>
    Private Sub Cb_PrimaryGroupList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cb_PrimaryGroupList.SelectedIndexChanged
        Rb_Parent.Checked = False
        Rb_Ledger.Checked = False
        Rb_Containing.Checked = False
        Chk_Grpledger.Items.Clear()
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        Chk_Containing.Items.Clear()
    End Sub


    Private Sub Btn_QuickTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_QuickTip.Click
        Dim obj As New Frm_TCAAT_TipOftheDay
        obj.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each key press keeps the drop-down list closed while the user types.
    ''' </summary>
    Private Sub Cbo_LedgerName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        Cbo_LedgerName.DroppedDown = False
    End Sub

#End Region

End Class
