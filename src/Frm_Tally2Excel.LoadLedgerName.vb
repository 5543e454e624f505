' Loads ledger names that contain a search text from an ODBC data source into a checked list on
' the form. It runs an ADO query, lands the rows on a temporary Excel worksheet through a
' QueryTable, and reads them back through the clipboard. The GST radio button drives this load,
' then copies every checked name into ArySelectLedgerName, while LedgerSelectAll holds the text
' "True" or "False". LoadLedgerName leaves Chk_Con_SelectAll unchecked, so the caller's re-check
' always fires its CheckedChanged handler. Helpers strip UDF tag lines from XML text into a file,
' release COM objects and map two-digit month numbers to short names.
Imports System.Deployment.Application
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Xml
Imports Microsoft.Win32.TaskScheduler
Imports System.Runtime.InteropServices
Imports WINCER_GRD
Partial Public Class Frm_Tally2Excel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When the GST option is chosen, the search text is forced to "GST", the matching names are
    ''' reloaded and all of them end up selected.
    ''' </summary>
    Private Sub Rb_AutoLedContainsGST_Click(sender As Object, e As EventArgs) Handles Rb_AutoLedContainsGST.Click
        If Rb_AutoLedContainsGST.Checked = True Then
            LedgerSelectAll = "False"
            Txt_Containing.Text = "GST"
            LoadLedgerName()
            ' LoadLedgerName has just unchecked this box, so setting it raises CheckedChanged,
            ' which checks every list item; the loop below therefore copies all loaded names.
            Chk_Con_SelectAll.Checked = True
            ArySelectLedgerName.Clear()
            If Chk_Con_SelectAll.Checked = True Then
                LedgerSelectAll = "True"
            End If
            Try
                For i As Integer = 0 To Chk_Containing.CheckedItems.Count - 1
                    ArySelectLedgerName.Add(Chk_Containing.CheckedItems(i).ToString)
                Next
            Catch exp As Exception

            End Try
        Else
            LedgerSelectAll = "False"
        End If
    End Sub


    ''' <summary>
    ''' Replaces the items of Chk_Containing with the distinct, non-blank names that contain
    ''' Txt_Containing's text. Excel screen updating and alerts are turned off while the temporary
    ''' sheet is used.
    ''' </summary>
    Private Sub LoadLedgerName()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A blank or all-space search shows a message and leaves the list untouched, with no query
        ' run.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            STartProgressBar()
            With Chk_Containing
                .Items.Clear()
            End With
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Try
                Dim cols As String
                Dim wc As String
                Dim tbls As String

                Dim qt As Excel.QueryTable
                cols = "$Name as [Name]"
                tbls = "ListofAllLedgers"
                ContainsLedger = Trim(Txt_Containing.Text)

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the running process.
                    If IntPtr.Size = 4 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Exit Sub inside the outer Try still runs its Finally block, which closes any
                    ' opened objects and restores the Excel settings.
                    Exit Sub
                End Try
                Dim counter As Integer
                counter = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient, a client-side cursor.
                    rs.CursorLocation = 3

                    ' Cursor type 1 is keyset and lock type 3 is optimistic. Single quotes are
                    ' doubled, so the text ab'c becomes ab''c and stays inside the string literal.
                    rs.Open("Select " & cols & " from  " & tbls & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'", cn, 1, 3)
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
                ' Sheets.Add makes the new sheet active, so ActiveSheet below refers to this
                ' temporary sheet.
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.add()
                Try
                    ' Renaming fails if a sheet with this name already exists; the error is
                    ' ignored and the sheet keeps its default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch exp As Exception

                End Try

                ' On Refresh the QueryTable writes the recordset from A1, with the header row
                ' first.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet

                qt.Refresh()
                cn.Close()


                cn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ' Removes "$" from the header cells, from A1 to the last filled cell on its
                    ' right.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    cols = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' Selects from A2 down to the last contiguous filled cell, which is the name
                    ' column without its header.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim str As String
                    ' The copied text holds one cell per line. The quotes are removed, and Trim
                    ' drops the trailing line break.
                    str = Clipboard.GetText()
                    Try
                        str = str.Replace("""", "").Trim()
                    Catch ex As Exception

                    End Try
                    Dim words As String() = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Try

                        ' In VB, "=" against Nothing is True for an empty string, so no names
                        ' shows the not-found message.
                        If str = Nothing Then
                            EndProgressBar()
                            MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            ' Duplicates and blank lines are skipped, so "Input GST", "Output
                            ' GST", "Input GST" yields two items.
                            For Each word As String In words
                                If Chk_Containing.Items.Contains(word) Then
                                    Continue For
                                End If
                                If word = Nothing Then
                                    Continue For
                                Else
                                    Chk_Containing.Items.Add(word)

                                End If
                            Next
                        End If
                    Catch exp As Exception

                    End Try

                    Chk_Con_SelectAll.Checked = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    TmpSheet.Select()
                    ' DisplayAlerts is False, so Excel deletes the sheet without asking for
                    ' confirmation.
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch exp As Exception
                    EndProgressBar()
                    Try
                        TmpSheet.Delete()
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()

            Catch ex As Exception
                EndProgressBar()
            Finally
                ' State 0 means closed, so only objects still open are closed here.
                If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
                If cn IsNot Nothing AndAlso cn.State <> 0 Then cn.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        End If
        ' This also restores the settings on the blank-text path, which never enters the Try.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Ticks or clears every item of Chk_Containing to mirror the select-all box.
    ''' </summary>
    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        Else
            UnSelectAll(Chk_Containing)
        End If
    End Sub

    Private Sub Rb_Auto_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Auto.CheckedChanged
        If Rb_Auto.Checked = True Then

            LedgerSelectAll = "False"
        End If
    End Sub

    ''' <summary>
    ''' Writes XmlStr to test_Db.XML under pfFolderPath, without any line that opens or closes a UDF
    ''' element. Errors are swallowed, so a failure leaves no file or a stale one.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try

            Try
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch exp As Exception
            End Try


            Dim input As String = XmlStr
            ' Splitting on CRLF, LF and CR handles text in any of these line-ending styles.
            Dim lines As String() = input.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As New List(Of String)(lines)

            ' The loop walks backwards, so RemoveAt does not shift the indices of lines not yet
            ' visited.
            For i As Integer = list.Count - 1 To 0 Step -1
                If list(i).Contains("<UDF:") Or list(i).Contains("</UDF:") Then
                    list.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", list)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Releases the runtime wrapper of a COM object. GC.Collect runs in Finally, so it still
    ''' happens when the release throws, for example for a non-COM object.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Maps "01" to "12" to three-letter month names, so "03" becomes "Mar". Any other text, such
    ''' as "3", is returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function

End Class
