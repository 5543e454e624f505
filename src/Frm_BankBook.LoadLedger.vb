' Reads bank-type ledger names from an ODBC data source into a temporary Excel sheet, copies them
' back out through the clipboard and lists them in the Chk_Grpledger checklist. LoadLedger turns
' off Excel screen updating and alerts while it works and turns them back on when it finishes, and
' cmdCancel_Click also turns them back on. The other members are helpers: a month-number-to-name
' lookup, an XML line filter, COM release, deletion of header-only columns, and a checkbox that
' shows or hides a group box.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()

        ' Closing the form does not undo the ScreenUpdating and DisplayAlerts changes made by
        ' LoadLedger, so they are turned back on here.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Only the exact two-digit strings "01" to "12" are mapped. Any other input, such as "1" or
    ''' "13", is returned unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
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
    ''' <summary>
    ''' Writes XmlStr to test_Db.XML after dropping every line that contains a UDF tag. Any error is
    ''' swallowed, so the caller gets no sign that the write failed.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db" & ".XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db" & ".XML")
                End If
            Catch ex As Exception

            End Try
            ' vbCrLf is listed first so that a CR+LF pair counts as one line break, not two, which
            ' would leave empty lines.
            Dim lines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim xmlString As List(Of String) = New List(Of String)(lines)
            ' The loop runs backwards so that RemoveAt does not shift the lines still to be
            ' checked. The whole line is dropped, including any other markup on it.
            For i As Integer = xmlString.Count - 1 To 0 Step -1
                If (xmlString(i).Contains("<UDF:") Or xmlString(i).Contains("</UDF:")) Then
                    xmlString.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db" & ".XML", xmlString)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' obj is passed ByVal, so setting it to Nothing clears only this local copy and not the
    ''' caller's variable. GC.Collect runs whether or not the release succeeds.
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
    ''' Deletes every column whose only non-empty cell is its row-1 header. For example, a column
    ''' holding just "Amount" in row 1 has a CountA of 1 and is removed.
    ''' </summary>
    Private Sub EmpCol()
        Try
            Dim iNumCols As Int64
            iNumCols = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim iCntr As Int64
            ' Going from right to left means a deletion shifts only columns that have already been
            ' checked.
            For iCntr = iNumCols To 1 Step -1
                If CDbl(Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(iCntr))) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCntr).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iCntr).EntireColumn.Delete()
                    End If
                End If
            Next iCntr
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Chk_OBCB_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_OBCB.CheckedChanged
        If Chk_OBCB.Checked = True Then
            Grp_OBCB.Visible = True
        ElseIf Chk_OBCB.Checked = False Then
            Grp_OBCB.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fills Chk_Grpledger with the names of ledgers whose primary group is Bank Accounts or Bank
    ''' OD A/c. Every path calls EndProgressBar.
    ''' </summary>
    Private Sub LoadLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_Grpledger.Items.Clear()
        Try
            Dim strLedgers As String = Nothing
            Dim strCriteria As String = Nothing
            Dim strTableName As String = Nothing
            strLedgers = "$Name as [Name],$Parent as [Parent],$_PrimaryGroup as [Primary_Group]"
            strCriteria = "$_PrimaryGroup = 'Bank Accounts' Or $_PrimaryGroup = 'Bank OD A/c' And $_ThisYearBalance > 0"
            strTableName = "ListofAllLedgers"
            Dim oQT As Excel.QueryTable
            'Exporting to Excel 
            Dim oconn As Object = Nothing
            Dim rs As Object = Nothing
            Dim recordsAffected As Integer = 1

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and a different DSN
                ' is used for each.
                If IntPtr.Size = 4 Then
                    oconn = CreateObject("ADODB.Connection")
                    oconn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oconn = CreateObject("ADODB.Connection")
                    oconn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                rs = CreateObject("ADODB.Recordset")
                ' A client-side cursor is used. The Open arguments 1 and 3 are the ADO values for
                ' a keyset cursor and optimistic locking.
                rs.CursorLocation = 3  '''adUseClient 
                rs.Open("Select $Name as [Name],$_PrimaryGroup as [Primary_Group] from ListofAllLedgers where $_PrimaryGroup = 'Bank Accounts' Or $_PrimaryGroup = 'Bank OD A/c' And $_ThisYearBalance > 0", oconn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex2 As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                oconn.Close()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Renaming fails, for example, when a sheet named Ledger already exists. The error is
            ' ignored and the sheet keeps its default name.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception

            End Try


            oQT = Globals.ThisAddIn.Application.ActiveSheet.QueryTables _
            .Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))  'Set the Destination as you xl sheet
            cDs = New DataSet
            ' BackgroundQuery:=False makes the refresh synchronous, so the rows are on the sheet
            ' before the connection is closed on the next line.
            oQT.Refresh(BackgroundQuery:=False)
            oconn.Close()
            oconn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Dim EndCell As Excel.Range = Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)
                Dim BottomRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, EndCell)
                BottomRange.Select()
                ' Removes "$" from the header row, from A1 to the last cell before the first gap.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                strLedgers = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                ' Selects from A2 down to the last non-empty cell before the first gap in column A
                ' and copies it, which puts the names on the clipboard one per line.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Dim EndCell2 As Excel.Range = Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)
                Dim BottomRange2 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, EndCell2)
                BottomRange2.Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim Status As String = Clipboard.GetText
                Try
                    ' Trim removes the trailing line break that Excel adds, so the split does not
                    ' produce an empty final item. For example, "Bank A" CRLF "Bank B" CRLF
                    ' becomes two items.
                    Status = Status.Replace("""", "").Trim
                Catch ex As Exception

                End Try
                Dim strArry As String() = Status.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' In VB a string compared with Nothing also matches "", so an empty clipboard adds
                ' no items.
                If Status = Nothing Then
                Else

                    For Each itm As String In strArry
                        Chk_Grpledger.Items.Add(itm)
                    Next

                End If
                ' The temporary sheet is selected and then deleted. Alerts are off, so Excel does
                ' not ask for confirmation.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try

        ' Runs after the inner error handlers and restores Excel's normal state.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
