' A form that lists ledger names in Dgv_Ledgers, read over ODBC, and lets the user either delete
' the selected ledgers or alter one of them. Deletion builds one XML import envelope with a Delete
' action per selected name and passes it to TallyPushData. Altering opens Frm_AlterLedgersNew
' modally and then reloads the grid. Radio-button handlers switch the form between create, alter
' and delete modes by enabling groups and setting the grid's multi-select. Several Excel helpers
' act on the active sheet and leave ScreenUpdating and DisplayAlerts off; only the FormClosed and
' Cancel handlers turn them back on.
Imports System
Imports System.IO.Path
Imports System.Net.Sockets
Imports System.Data.OleDb
Imports Microsoft
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports excel = Microsoft.Office.Interop.Excel
Imports excelvba = Microsoft.Office.Tools.Ribbon
Imports excelcustom = Microsoft.Office.Tools
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.Odbc
Imports System.Math
Imports System.Runtime.InteropServices

Imports System.Net.Mail
Imports System.IO.StreamReader
Imports System.IO.FileStream
Imports System.IO.StreamWriter
Imports System.Threading.Thread
Imports System.Management
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Excel.[Shared]
Imports Microsoft.VisualStudio.Tools.Applications
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop.Excel.Worksheet
Imports Microsoft.Office.Interop.Excel.Range
Imports System.Globalization.CultureInfo
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.Mail.MailAddress
Imports WINCER_PF

Partial Public Class Frm_ImportLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends a single request that deletes every selected ledger. For example, two selected rows
    ''' produce two LEDGER blocks inside one TALLYMESSAGE. An empty selection returns before the
    ''' wait message is shown and before anything is built.
    ''' </summary>
    Private Sub DeleteXMLParty()
        Dim colledgerlist As New List(Of String)

        For Each dgvrow As DataGridViewRow In Dgv_Ledgers.SelectedRows
            ' The cell is looked up by the column key "$Name", so the grid's data source must
            ' expose a column with that exact name.
            colledgerlist.Add(dgvrow.Cells("$Name").Value)
        Next

        If colledgerlist.Count = 0 Then
            MessageBox.Show("Select Ledgers to delete", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The wait message is shown only after the selection check passes.
        processThread.Show("Deleting Ledger...Please wait")
        Dim st As String
        st = ""
        st = st + "<ENVELOPE>" + vbCrLf
        st = st + "<HEADER>" + vbCrLf
        st = st + "<TALLYREQUEST>Import Data</TALLYREQUEST>" + vbCrLf
        st = st + "</HEADER>" + vbCrLf
        st = st + "<BODY>" + vbCrLf
        st = st + "<IMPORTDATA>" + vbCrLf
        st = st + "<REQUESTDESC>" + vbCrLf
        st = st + "<REPORTNAME>All Masters</REPORTNAME>" + vbCrLf
        st = st + "</REQUESTDESC>" + vbCrLf
        st = st + "<REQUESTDATA>" + vbCrLf
        st = st + "<TALLYMESSAGE xmlns:UDF='TallyUDF'>" + vbCrLf

        For i = 0 To colledgerlist.Count - 1
            ' Names are escaped because they sit in an attribute and in element text; a ledger "A
            ' & B" goes out as "A &amp; B".
            st = st + "<LEDGER NAME=""" + SecurityElement.Escape(colledgerlist(i)) + """ ACTION=""Delete"">" + vbCrLf
            st = st + "<NAME.LIST>" + vbCrLf
            st = st + "<NAME>" + SecurityElement.Escape(colledgerlist(i)) + "</NAME>" + vbCrLf
            st = st + "</NAME.LIST>" + vbCrLf
            st = st + "</LEDGER>" + vbCrLf
        Next


        st = st + "</TALLYMESSAGE>" + vbCrLf
        st = st + "</REQUESTDATA>" + vbCrLf
        st = st + "</IMPORTDATA>" + vbCrLf
        st = st + "</BODY>" + vbCrLf
        st = st + "</ENVELOPE>"
        ' The whole envelope is built first and handed over in one call, so the deletions go out
        ' as one request, not one call per ledger.
        TallyPushData(st)
    End Sub

    ''' <summary>
    ''' Acts only in alter mode. It requires exactly one selected row, because Frm_AlterLedgersNew
    ''' takes a single LedgerName. With one row the loop runs once.
    ''' </summary>
    Private Sub AlterXMLParty()
        Dim colledgerlist As New List(Of String)

        For Each dgvrow As DataGridViewRow In Dgv_Ledgers.SelectedRows
            colledgerlist.Add(dgvrow.Cells("$Name").Value)
        Next

        If colledgerlist.Count = 0 Then
            MessageBox.Show("Select Ledgers to delete", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If rb_Alter.Checked = True Then
            If colledgerlist.Count > 1 Then
                MessageBox.Show("Select only one ledger to alter", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim frmledger As New Frm_AlterLedgersNew
            frmledger.Type = "Alter"
            For i = 0 To colledgerlist.Count - 1
                frmledger.LedgerName = colledgerlist(i)
                ' ShowDialog blocks until the alter form closes, so LoadLedgers below runs after
                ' the user has finished editing.
                frmledger.ShowDialog()
            Next
            ' The grid is reloaded so that a renamed or changed ledger shows its current values.
            LoadLedgers()
        End If
    End Sub

    ''' <summary>
    ''' Fills Dgv_Ledgers with all ledger names, sorted by name. On any failure the grid is cleared
    ''' and the error text is shown instead.
    ''' </summary>
    Protected Sub LoadLedgers()
        Dim myconn As OdbcConnection = Nothing
        Dim colledgerList As New List(Of String)

        ' ODBC data sources are registered separately for 32-bit and 64-bit processes. IntPtr.Size
        ' gives the bitness of the running process: 4 selects the 32-bit DSN and 8 selects the
        ' 64-bit one.
        If IntPtr.Size = 4 Then
            myconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            myconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If

        Dim strquery As String
        strquery = "Select $Name as Name from Ledger order by Name"
        Try
            Dim dt As New DataTable
            Dim da As New OdbcDataAdapter(strquery, myconn)
            ' Fill opens the connection itself when it is closed, so no explicit Open is needed
            ' before it.
            da.Fill(dt)
            Dgv_Ledgers.DataSource = dt
            ' Only the caption changes; the underlying DataTable column keeps its own name.
            Dgv_Ledgers.Columns(0).HeaderText = "Ledger Name"
            myconn.Close()
        Catch ex As Exception
            myconn.Close()
            Dgv_Ledgers.DataSource = Nothing
            MessageBox.Show("Unable to load ledgers: " & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Escapes &amp;, " and &lt; in every cell of the active sheet's used range, in place. This
    ''' makes the cell text usable inside XML. undo_change_symbol reverses it.
    ''' </summary>
    Protected Sub change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Selecting the used range replaces the user's current selection. The Replace calls below
        ' act on that selection.
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' The & must be replaced before the quote, or the & inside each new &quot; would become
        ' &amp;quot;. xlPart replaces inside cell text, not only whole cells.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="&lt;", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ' These are left off on purpose. The form's FormClosed and Cancel handlers turn them back
        ' on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub


    ''' <summary>
    ''' Adds a temporary helper column just right of the used range, then repeatedly sorts the rows
    ''' by it, then deletes it. Any error ends the routine silently, and the helper column may then
    ''' stay on the sheet.
    ''' </summary>
    Protected Sub SortDataInorder()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.Select()
            Dim shname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim totalcol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' totalrow is a count of used rows. It matches the last row number only when the used
            ' range starts at row 1, which the formulas below rely on.
            Dim totalrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, totalcol + 1).Value = "count"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, totalcol + 1).Select()
            ' Row 2 counts how many of the rows below it hold, in column A, the value that row 2
            ' has in column B.
            Globals.ThisAddIn.Application.ActiveCell.Formula = "=COUNTIF(" & "A3:A" & totalrow & ",B2" & ")"

            'counting occurance of the value
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, totalcol + 1).Select()
            ' Address returns text such as "$E$2". Splitting on "$" gives "", "E" and "2", so
            ' index 1 is the column letter.
            Dim col As String = Split(Globals.ThisAddIn.Application.ActiveCell.Address, "$")(1)
            ' AutoFill shifts the relative references row by row. With totalrow 10, row 5 becomes
            ' =COUNTIF(A6:A11,B5), so each row looks only at the rows beneath it.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(col & "2:" & col & totalrow))
            Globals.ThisAddIn.Application.ActiveSheet.Range(col & "2:" & col & totalrow).Select()
            Dim values As Object
RE:
            ' The label is the target of the GoTo below. After each sort the formulas recalculate,
            ' and the values are read again from here.
            values = Globals.ThisAddIn.Application.ActiveSheet.Range(col & "2:" & col & totalrow).Value
            Dim StrArray As New ArrayList
            For Each Value As Object In values
                StrArray.Add(Value.ToString)
            Next

            ' Values are compared as text, so a count of exactly one appears as "1". The loop
            ' keeps sorting while any row has that count.
            While (StrArray.Contains("1"))

                'start sorting
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shname).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(col & "2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shname).Sort
                    ' The sort covers rows 2 to totalrow and every column up to the helper, so row
                    ' 1 and its "count" header stay in place.
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & col & totalrow))
                    .Header = XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
                GoTo RE
            End While

            ' Removes the whole helper column once no count of 1 remains.
            Globals.ThisAddIn.Application.ActiveSheet.Range(col & ":" & col).Delete()


            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reverses change_symbol. &amp;amp; is restored last, so a cell that originally held the text
    ''' "&amp;quot;" comes back as "&amp;quot;". Escaped, that text was "&amp;amp;quot;", which the
    ''' first Replace does not match.
    ''' </summary>
    Protected Sub undo_change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&lt;", Replacement:="<", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' Turns Excel's alerts and screen updating back on however the form is closed, undoing what
    ''' the sheet helpers switched off.
    ''' </summary>
    Private Sub Frm_ImportLedgers_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Frm_ImportLedgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' LoadLedgers already catches its own errors. This handler only guards against
            ' anything thrown outside them.
            LoadLedgers()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Create mode enables the create and import-to groups and defaults the target to the current
    ''' sheet. Leaving create mode disables both groups again.
    ''' </summary>
    Private Sub rb_Create_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Create.CheckedChanged
        If rb_Create.Checked = True Then
            grp_AlterOrDelete.Enabled = False
            grp_Create.Enabled = True
            rb_CurrentSheet.Checked = True
            grp_ImportTo.Enabled = True
        Else
            grp_Create.Enabled = False
            rb_CurrentSheet.Checked = False
            grp_AlterOrDelete.Enabled = True
            rb_CurrentSheet.Checked = False
            grp_ImportTo.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Alter works on one ledger, so the grid is limited to single selection. Leaving alter mode
    ''' restores multi-select and re-enables the create groups.
    ''' </summary>
    Private Sub rb_Alter_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Alter.CheckedChanged
        If rb_Alter.Checked = True Then
            grp_AlterOrDelete.Enabled = True
            rb_CurrentSheet.Checked = False
            grp_Create.Enabled = False
            Dgv_Ledgers.MultiSelect = False
            grp_ImportTo.Enabled = False

        Else
            Dgv_Ledgers.MultiSelect = True
            grp_Create.Enabled = True
            grp_AlterOrDelete.Enabled = False
            grp_ImportTo.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Delete mode allows several rows to be selected, because DeleteXMLParty sends all of them in
    ''' one request.
    ''' </summary>
    Private Sub Rb_delete_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_delete.CheckedChanged
        If Rb_delete.Checked = True Then
            grp_AlterOrDelete.Enabled = True
            rb_CurrentSheet.Checked = False
            grp_Create.Enabled = False
            Dgv_Ledgers.MultiSelect = True
            grp_ImportTo.Enabled = False
        Else
            Dgv_Ledgers.MultiSelect = False
            grp_Create.Enabled = True
            grp_AlterOrDelete.Enabled = False
            grp_ImportTo.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Restores the Excel settings before closing. FormClosed then sets the same values again.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    Private Sub rb_Input_CheckedChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Applies the same MultiSelect rule as rb_Alter_CheckedChanged, based on rb_Alter's state.
    ''' </summary>
    Private Sub rb_AlterLedger_CheckedChanged(sender As Object, e As EventArgs)
        If rb_Alter.Checked = True Then
            Dgv_Ledgers.MultiSelect = False
        Else
            Dgv_Ledgers.MultiSelect = True
        End If
    End Sub

    Private Sub rb_DeleteLedger_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The folder controls appear only for XML output. rb_Tally_CheckedChanged hides them again.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked = True Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    Private Sub rb_Tally_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Tally.CheckedChanged
        If rb_Tally.Checked = True Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The dialog result is not checked. On Cancel, SelectedPath keeps its previous value, so the
    ''' text box and savePAth keep the last chosen folder.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click1(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click

        Try
            ' Opens the Ledger_Master.html topic from the help file named by gReHelpFile. Any
            ' failure to open it is ignored.
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Ledger_Master.html")

        Catch ex As Exception

        End Try

    End Sub

    Private Sub PositionOfSelectedColumns()

    End Sub

End Class
