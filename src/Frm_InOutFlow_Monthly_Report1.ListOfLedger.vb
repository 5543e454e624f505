' Loads the names of ledgers with a positive current-year or opening balance from an ODBC data
' source into the ledger checklist, the ledger combo box and its autocomplete list. An ADODB
' connection is opened, with the DSN chosen by process bitness, and a recordset is queried. A
' QueryTable writes the recordset into a temporary worksheet. Column A is read back through the
' clipboard, and the temporary sheet is then deleted. Screen updating and alerts stay off
' throughout and are restored on each exit path, and the progress bar is ended on each of them.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.Drawing
Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    Public Sub ListOfLedger()

        ' These settings are restored on the normal path, the early exits and in the inner error
        ' handler.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        GlobalVariable1.STartProgressBar()
        ' Clearing the checklist and unchecking select-all first means the checklist shows only
        ' this run's result.
        Chk_SelectLedger.Items.Clear()
        Chk_GrpSelectAll.CheckState = False
        ' Declared outside the Try so the outer Catch can still close an open connection.
        Dim strConn As Object = Nothing

        Try
            Dim TDLFields As String = Nothing
            Dim TDLCondition As String = Nothing
            Dim TDLCollections As String = Nothing
            TDLFields = "$Name as [Name]"
            ' Keeps a ledger if either balance is greater than zero, so ledgers whose balances are
            ' both zero or negative are excluded.
            TDLCondition = "$_ThisYearBalance > 0 Or $OpeningBalance > 0"

            TDLCollections = "ListofAllLedgers"

            Dim qt As Excel.QueryTable

            Dim cdb As Object
            Dim rs As Object

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each picks the
                ' DSN registered for that bitness.
                If IntPtr.Size = 4 Then
                    '' Function is called from a 32-bit application
                    strConn = CreateObject("ADODB.Connection")
                    strConn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    '' Function is called from a 64-bit application
                    strConn = CreateObject("ADODB.Connection")
                    strConn.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Dim DBQuery As Integer

            DBQuery = 1

            Try

                ': Open the RecordSet Object
                rs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor location.
                rs.CursorLocation = 3
                ' The concatenation yields "Select $Name as [Name] from  ListofAllLedgers where
                ' $_ThisYearBalance > 0 Or $OpeningBalance > 0".
                rs.Open("Select " & TDLFields & " from  " & TDLCollections & " where " & TDLCondition & "", strConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                Try

                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try


            Catch ex As Exception
                strConn.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try

                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try
            ' Adding a sheet makes it active, so every ActiveSheet reference below means this
            ' sheet. It is kept in TempSheet so it can be deleted later.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet with this name already exists. The error is ignored
                ' and the default name stays.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception

            End Try
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            With qt
                GlobalVariable1.cDs = New DataSet

                ' Refresh writes the header into row 1 and one ledger per row below it. The
                ' connection is closed only after that.
                .Refresh()
            End With

            strConn.Close()

            strConn = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                ' Strips every "$" from the header row. A1 is then overwritten with "Name" anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                TDLFields = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                ' Selects from A2 down to the last contiguous filled cell, giving the ledger names
                ' without the header.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select

                Globals.ThisAddIn.Application.Selection.Copy()
                ' Copied cells arrive as text with one line per cell.
                Dim str As String = Clipboard.GetText()
                Try
                    ' Trim drops the line break after the last cell, so "A\r\nB\r\n" becomes
                    ' "A\r\nB" and splits into {"A","B"} with no empty trailing entry.
                    str = str.Replace("""", "").Trim
                Catch ex As Exception

                End Try

                Dim linie() As String = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)


                ' In VB an empty string equals Nothing, so empty clipboard text leaves every list
                ' unfilled.
                If str = Nothing Then
                Else

                    For Each l1 In linie
                        Chk_SelectLedger.Items.Add(l1)
                        ' lst collects the same names so that they can feed the combo box items
                        ' and the autocomplete source.
                        lst.Add(l1)
                    Next
                    Try
                        For k = 0 To lst.Count - 1
                            Cbo_LedgerName.Items.Add(lst(k))
                        Next
                        MySource.AddRange(lst.ToArray)
                        Cbo_LedgerName.AutoCompleteCustomSource = MySource
                        Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

                    Catch ex As Exception

                    End Try

                    ' Only reached when at least one name was added, so index 0 exists.
                    Cbo_LedgerName.SelectedIndex = 0
                End If

                TempSheet.Select()
                ' DisplayAlerts is False, so the delete goes ahead without a confirmation prompt.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' On a failure while reading or deleting, the temporary sheet is removed if
                ' possible, settings are restored and the error text is shown.
                GlobalVariable1.EndProgressBar()
                Try
                    TempSheet.Delete()
                Catch
                End Try
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


            ' Also runs after the inner Catch above.
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' State 0 means closed. After a successful run strConn was already set to Nothing, so
            ' nothing is closed here.
            If strConn IsNot Nothing AndAlso strConn.State <> 0 Then strConn.Close()
            GlobalVariable1.EndProgressBar()

        End Try


        ' Runs after both normal completion and the outer Catch.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

End Class
