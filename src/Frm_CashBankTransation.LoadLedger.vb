' Fetches bank ledger names from Tally over ODBC and loads them into two checked lists, using a
' temporary Excel sheet as the go-between. LoadLedger opens an ADO recordset and pours it into a
' query table on a newly added sheet. It cleans the header row, copies column A through the
' clipboard, splits that text into list items, and then deletes the sheet. The steps rely on the
' new sheet staying the active sheet throughout. ScreenUpdating and DisplayAlerts are switched off
' while this runs, and cmdCancel turns them back on. The other helpers strip UDF tag lines from
' XML text, release COM objects and delete header-only columns.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closing the form also turns Excel's screen updating and alerts back on, since LoadLedger
    ''' switches them off.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Only an exact two-digit string matches a branch; for example "03" gives "Mar", while "3" or
    ''' "13" is returned unchanged.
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
    ''' Rewrites test_Db.XML under pfFolderPath from XmlStr, leaving out every line that holds an
    ''' opening or closing UDF: tag; all errors are swallowed.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try

            Try
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End If
            Catch ex As Exception

            End Try
            ' CRLF is listed first so a Windows line break counts as one separator instead of
            ' leaving an empty line between CR and LF.
            Dim lines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim myList As List(Of String) = New List(Of String)(lines)
            ' The loop runs backwards so RemoveAt never shifts an index that has not been checked
            ' yet.
            For counter As Integer = myList.Count - 1 To 0 Step -1
                If myList(counter).Contains("<UDF:") Or myList(counter).Contains("</UDF:") Then
                    myList.RemoveAt(counter)
                End If
            Next
            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", myList)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' GC.Collect sits in Finally, so it runs even when ReleaseComObject throws, for
            ' example on an object that is not a COM object.
            GC.Collect()
        End Try
    End Sub
    Private Sub EmpCol()
        Try
            ' Columns are walked right to left so a deletion never shifts a column still waiting
            ' to be checked.
            For iCol As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                ' A CountA of 1 together with a non-empty row-1 cell means the header is the only
                ' filled cell, so the column holds no data.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(iCol)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol).value IsNot Nothing Then
                        Call Globals.ThisAddIn.Application.ActiveSheet.Columns(iCol).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
    Private Sub LoadLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts are turned off so that deleting the temporary sheet later does not raise a
        ' confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        '*****Chk_Grpledger***

        Chk_Grpledger.Items.Clear()
        Chk_Grpledger_BT.Items.Clear()
        Try
            Dim oApp1 As Object = Nothing
            Dim oRs1 As Object = Nothing

            Dim columnname As String = Nothing
            Dim Limit As String = Nothing
            '17Feb2014
            Dim Table As String = Nothing

            ' Tally field names carry a $ prefix, and each one is aliased to a plain column name.
            columnname = "$Name as [Name],$Parent as [Parent],$_PrimaryGroup as [Primary_Group]"
            Limit = "$_PrimaryGroup = 'Bank Accounts' Or $_PrimaryGroup = 'Bank OD A/c' And $_ThisYearBalance > 0"
            Table = "ListofAllLedgers"
            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim ADOConnect As Object = Nothing
            Dim ADORs As Object = Nothing
            Dim tmp As Integer = 1

            Try
                ' Pointer size shows the process bitness: 4 bytes selects the 32-bit DSN and 8
                ' bytes selects the 64-bit DSN.
                If IntPtr.Size = 4 Then
                    ADOConnect = CreateObject("ADODB.Connection")
                    ADOConnect.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ADOConnect = CreateObject("ADODB.Connection")
                    ADOConnect.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                ADORs = CreateObject("ADODB.Recordset")
                ' A value of 3 requests a client-side cursor (adUseClient).
                ADORs.CursorLocation = 3
                ADORs.Open("Select " & columnname & " from " & Table & " where " & Limit, ADOConnect)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ADOConnect.Close()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            '******* remove items if true false started on 7/6/2014
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' The rename can fail, for example when a Ledger sheet already exists; the error
                ' is ignored and the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception

            End Try
            ' The query table is anchored at A1 of the active sheet, which is the sheet just
            ' added.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(ADORs, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh writes the field names into row 1 and the records below them, so the
            ' recordset and connection can be closed afterwards.
            qt.Refresh()
            ADORs.Close()
            ADOConnect.Close()
            ADOConnect = Nothing
            '****** ended on 7/6/2014

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                ' Removes any $ left in the header row.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                columnname = "$Name as [Name],$Parent as [Parent]"
                ' Only the first two headers are overwritten; the Primary_Group column stays on
                ' the sheet, but only column A is read.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                ' Selects from A2 down to the last filled cell of that block in column A, which is
                ' the list of ledger names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select
                ' The copied cells go onto the clipboard as text, one cell per line.
                Globals.ThisAddIn.Application.Selection.Copy
                Dim csvString As String = System.Windows.Forms.Clipboard.GetText()
                Try
                    ' Trim removes the trailing line break, so splitting does not add an empty
                    ' last item.
                    csvString = csvString.Replace("""", "").Trim
                Catch ex As Exception

                End Try
                ' For example, "Bank A" CRLF "Bank B" becomes two items.
                Dim lines As String() = csvString.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                ' If the clipboard text is empty, neither list gets any ledger entries.
                If csvString = Nothing Then
                Else
                    For Each line As String In lines
                        Chk_Grpledger.Items.Add(line)
                        '****Chk_Grpledger_BT
                        Chk_Grpledger_BT.Items.Add(line)
                    Next
                End If
                ' "Cash" is added only to Chk_Grpledger and not to Chk_Grpledger_BT.
                Chk_Grpledger.Items.Add("Cash")
                TempSheet.Select()
                ' Deletes the temporary sheet, which TempSheet.Select has made the selected sheet.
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
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
