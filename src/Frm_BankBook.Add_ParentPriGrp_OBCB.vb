' Fills a worksheet's Parent and PrimaryGroup columns with ledger data read over ODBC, and handles
' two small form tasks. Add_ParentPriGrp_OBCB finds the two heading cells and copies the ledger
' names from B2 downward through the clipboard into AryLedgerName. It then reads every ledger's
' name, parent and primary group, and writes each match into the row its name came from.
' Delete_DupHeader removes a repeated heading row, and the check box click shows or hides
' Grp_OBCB. All sheet work goes through the active sheet and current selection of the add-in's
' Excel application.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Excel = Microsoft.Office.Interop.Excel
Imports DataTable = System.Data.DataTable
Imports System.Data
Imports System.Data.Odbc

Imports Microsoft.Win32
Imports Microsoft.Office.Interop.Excel.XlLookAt
Imports LicenseContext = System.ComponentModel.LicenseContext
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Treats a row 2 whose A2 reads "Date" as a second heading row and deletes it, so the rows
    ''' below move up by one. Alerts and screen updating are off only while this runs.
    ''' </summary>
    Private Sub Delete_DupHeader()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim A2_VAL As String = Nothing
        A2_VAL = Globals.ThisAddIn.Application.Range("A2").Value
        If A2_VAL = "Date" Then
            Globals.ThisAddIn.Application.Rows("2:2").Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.Range("A1").Select()
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    ''' <summary>
    ''' Grp_OBCB is visible only while the check box is ticked.
    ''' </summary>
    Private Sub Chk_BBOBCB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Chk_BBOBCB.Click
        If Chk_BBOBCB.Checked = True Then
            Grp_OBCB.Visible = True
        ElseIf Chk_BBOBCB.Checked = False Then
            Grp_OBCB.Visible = False
        End If
    End Sub

    ' Add Parent And Primary Group
    Private Sub Add_ParentPriGrp_OBCB()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim A1_Char As String = Nothing
        Dim B1_Char As String = Nothing
        Try
            Globals.ThisAddIn.Application.Range("A2").Select()
            ' The search starts after A2 and goes by rows. If a heading is missing, Find returns
            ' Nothing, the Select throws, and the error is shown once before the routine ends.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            ' The address kept here is later joined with a row number in the fill loop to reach
            ' this heading's column.
            A1_Char = Globals.ThisAddIn.Application.Selection.Address
            A1_Char = GlobalVariable1.REMOVEALPHA(A1_Char)

            Globals.ThisAddIn.Application.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            B1_Char = Globals.ThisAddIn.Application.Selection.Address
            B1_Char = GlobalVariable1.REMOVEALPHA(B1_Char)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' Selects from B2 down to the last filled cell before the first blank, so only one
        ' contiguous block of names is taken. Copying it puts one line per cell on the clipboard.
        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()

        Dim StrLedgerList As String

        StrLedgerList = (System.Windows.Forms.Clipboard.GetText)
        Try
            ' Quotes are stripped and the trailing line break is trimmed, so the split below
            ' yields no empty last entry.
            StrLedgerList = StrLedgerList.Replace(ControlChars.Quote, "").Trim
            GlobalVariable1.HttpReplace()
        Catch ex As Exception
        End Try


        AryLedgerName.Clear()
        ' An empty clipboard string also equals Nothing in this comparison, so no names are added.
        If StrLedgerList <> Nothing Then
            Dim DefaultLedgerName() As String = StrLedgerList.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            For Each LedgName As String In DefaultLedgerName
                AryLedgerName.Add(LedgName)
            Next
        End If

        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.Range("A2").Select()

        Try
            ' Fetch Data from Table ListoOfAllLedgers
            Dim ObjODBCConn As New OdbcConnection
            Dim ObjODBCDataTable As New DataTable

            Try

                ' IntPtr.Size gives the process bitness: 4 bytes picks the 32-bit DSN and 8 picks
                ' the 64-bit one, because an ODBC DSN must match the bitness of the process that
                ' uses it.
                If IntPtr.Size = 4 Then
                    ' 32 bit
                    ObjODBCConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ' 64 bit
                    ObjODBCConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If

            Catch ex As Exception
            End Try

            Dim TSql As String = Nothing
            ' The column order matters. Index 0 is the name, 1 the parent and 2 the primary group,
            ' as read in the loop below.
            TSql = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
            Try
                ObjODBCConn.Open()

                Dim ObjODBCDataAdapter As New OdbcDataAdapter(TSql, ObjODBCConn)
                ObjODBCDataAdapter.Fill(ObjODBCDataTable)
            Finally
                ' The connection is closed and disposed even when Open or Fill fails. That error
                ' then reaches the outer Catch and is shown.
                ObjODBCConn.Close()
                ObjODBCConn.Dispose()
            End Try

            For Each DataRow As DataRow In ObjODBCDataTable.Rows
                For I As Integer = 0 To AryLedgerName.Count - 1
                    ' Both ledger names are lowercased, so the match ignores case. Every
                    ' matching sheet row is filled.
                    If LCase(DataRow(0)) = LCase(AryLedgerName.Item(I).ToString) Then

                        Dim A3 As String = Nothing
                        Dim B3 As String = Nothing

                        ' For example, with Parent found in column C and I = 0, A3 becomes "C2",
                        ' the row of the first name under the B1 heading.
                        A3 = A1_Char & (I + 2)
                        B3 = B1_Char & (I + 2)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("" & A3 & "").Select()
                        ' Assigning to FormulaR1C1 writes the parent. A value starting with "="
                        ' would be taken as a formula.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = DataRow(1)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("" & B3 & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = DataRow(2)

                    End If
                Next
            Next


        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


    End Sub
End Class
