' Part of an Excel add-in: the form sends a plain-language request to an assistant client, shows
' the reply, and turns it into either a Tally XML request or an SQL query. Btn_OK_Click stores the
' reply in ResponseText and the response box. Btn_PreviewReport_Click then pulls out a fenced xml
' or sql block. XML requests go to Frm_PreviewResult through the shared AIXMLStatus and
' AIXMLRequest values; SQL is previewed over ODBC and then written to a new worksheet by
' MasterDetailsByAIgeneratedQuery. Excel's DisplayAlerts and ScreenUpdating are switched off by OK
' and switched back on when the form closes.
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Public Class Frm_NaturalLanguage2TallyReport

    ''' <summary>
    ''' Raw assistant reply kept from Btn_OK_Click. The SQL path searches this field, not the text
    ''' box, so edits to the box do not change which sql block is found.
    ''' </summary>
    Dim ResponseText As String = Nothing
    ''' <summary>
    ''' Inner text of the fenced block found by Btn_PreviewReport_Click, before whitespace and
    ''' semicolons are cleaned.
    ''' </summary>
    Dim FinalSQLQuery As String = Nothing
    ''' <summary>
    ''' The shared flags are reset to the string "False" so routing left over from an earlier run
    ''' cannot steer this one.
    ''' </summary>
    Private Sub Frm_NaturalLanguage2TallyReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Txt_ResponseText.Text = "Tally connection enabled. Please do perform."
        AIXMLStatus = "False"
        AIInTallyReportStatus = "False"
        Btn_OK.Enabled = True
    End Sub

    ''' <summary>
    ''' Undoes the Excel alert and screen-update changes that Btn_OK_Click makes.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Runs the response box text as an ADODB query against Tally and writes the rows to a new
    ''' worksheet through a QueryTable, then formats the header. A failure to connect or to open the
    ''' query shows a message and returns early; most later failures are swallowed.
    ''' </summary>
    Private Sub MasterDetailsByAIgeneratedQuery()
        Dim strBatchQuery As String = Nothing
        strBatchQuery = Trim(Txt_ResponseText.Text)
        Try
            Dim cQueryTable As Microsoft.Office.Interop.Excel.QueryTable

            Dim objConnection = Nothing
            Dim objRecordSet = Nothing
            Try
                ' The process bitness picks the DSN: 4-byte pointers use the 32-bit DSN, 8-byte
                ' pointers use the 64-bit one.
                If IntPtr.Size = 4 Then
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim i As Integer = 1

            Try
                objRecordSet = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor. The Open arguments 1 and 3 are
                ' adOpenKeyset and adLockOptimistic.
                objRecordSet.CursorLocation = 3
                objRecordSet.Open(strBatchQuery & "", objConnection, 1, 3)
            Catch ex As Exception
                objConnection.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            GFName = "AIGeneratedReport"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' If naming through ListOfSheetNames fails, a millisecond suffix is used instead,
                ' e.g. "AIGeneratedReport_417".
                Dim L_str As String = ListOfSheetNames("AIGeneratedReport")
                Globals.ThisAddIn.Application.ActiveSheet.Name = L_str
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "AIGeneratedReport_" & Now.Millisecond
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Try
                ' Refresh copies the recordset into the sheet at A1. Finally closes the recordset
                ' and connection whether or not the refresh succeeds.
                cQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(objRecordSet, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()
                cQueryTable.Refresh()
            Finally
                objRecordSet.Close()
                objConnection.Close()
                objConnection = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Covers A1 through the last cell of the contiguous header run. Each "$" and "_"
                ' is removed from inside the names, e.g. "$Closing_Balance" becomes
                ' "ClosingBalance".
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="_", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                ' Selecting row 2 before FreezePanes keeps row 1 fixed as the header.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.verticalalignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    HormonisingColumnNames()
                Catch ex As Exception
                End Try
                Try
                    ' Only A2 through E2 are checked. If all five are empty, the whole sheet is
                    ' cleared and a single "No Records Found" cell remains.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Walks every column of the active sheet's used range. A header containing "Balance"
    ''' (case-sensitive, tested before cleaning) gets Comma style on its whole column. Every
    ''' non-empty header is then stripped of anything but letters, digits and underscore, e.g.
    ''' "Closing Balance" becomes "ClosingBalance".
    ''' </summary>
    Public Shared Sub HormonisingColumnNames()
        Try
            Dim ColCount As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For i = 0 To ColCount - 1
                Dim FindExp As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i + 1).Value
                If FindExp <> Nothing AndAlso FindExp.Contains("Balance") Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i + 1).Entirecolumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                End If
                If FindExp <> Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i + 1).value = Regex.Replace(FindExp, "[^A-Za-z0-9_]", "")
                End If
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "AI_TallyReport.html")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim frmQtip As Frm_TCAAT_TipOftheDay = New Frm_TCAAT_TipOftheDay
        frmQtip.ShowDialog()
    End Sub
    Private Sub Txt_NaturalLang2SQL_TextChanged(sender As Object, e As EventArgs) Handles Txt_NaturalLang2SQL.TextChanged
        Dim L_str As String = Nothing
        ' The length is stored as a string and compared to 300 by implicit conversion. Text over
        ' the limit is cleared, not trimmed: pasting 301 characters empties the box.
        L_str = Txt_NaturalLang2SQL.Text.Length
        If L_str > 300 Then
            Txt_NaturalLang2SQL.Text = ""
            MessageBox.Show("The maximum allowed content length is 300 characters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
        End If
    End Sub

    ''' <summary>
    ''' Extracts the query from the reply, sends recognised Tally XML requests to the XML preview,
    ''' and otherwise runs the text as SQL for a grid preview and a worksheet.
    ''' </summary>
    Private Sub Btn_PreviewReport_Click(sender As Object, e As EventArgs) Handles Btn_PreviewReport.Click

        Try
            ' Checked first, against the text box. Singleline lets the lazy group span lines, so
            ' the first fenced xml block wins. On a match the box holds only the inner XML and the
            ' SQL extraction is skipped.
            Dim pattern As String = "```xml\s*(.*?)\s*```"
            Dim match1 As Match = Regex.Match(Txt_ResponseText.Text, pattern, RegexOptions.Singleline)
            If match1.Success Then
                FinalSQLQuery = match1.Groups(1).Value
                Txt_ResponseText.Text = FinalSQLQuery
                Lbl_Note.Visible = True
                GoTo BcjumpCall
            End If
        Catch ex As Exception

        End Try
        ' If no sql fence is found in the stored reply, the query becomes empty.
        Dim pattern1 As String = "```sql\s*(.*?)\s*```"
        Dim sqlMatch As Match = Regex.Match(ResponseText, pattern1, RegexOptions.Singleline)
        If sqlMatch.Success Then
            FinalSQLQuery = sqlMatch.Groups(1).Value
            Lbl_Note.Visible = False
        Else
            FinalSQLQuery = ""
        End If
        ' Collapses whitespace runs to single spaces and removes every semicolon, e.g. "SELECT
        ' $Name\n  FROM Ledger;" becomes "SELECT $Name FROM Ledger".
        Dim sqlQuery As String = Regex.Replace(FinalSQLQuery, "\s+", " ").Trim()
        sqlQuery = sqlQuery.Replace(";", "")
        Txt_ResponseText.Text = sqlQuery
BcjumpCall:
        Try
            Dim StQry As String = Trim(Txt_ResponseText.Text)
            ' Substring tests sort the XML into three kinds, marked "True", "LedgerWise" or
            ' "Registers" in AIXMLStatus. Each kind hands the text to Frm_PreviewResult and jumps
            ' to CloseCall, skipping the ODBC preview and the worksheet output.
            If StQry.Contains("<REPORTNAME>Daybook</REPORTNAME>") Or StQry.Contains("<ID>List of All Sales Vouchers</ID>") Then
                AIXMLStatus = "True"
                AIXMLRequest = StQry
                Dim frmPreview As Frm_PreviewResult = New Frm_PreviewResult()
                frmPreview.ShowDialog()
                EndProgressBar()
                GoTo CloseCall
            ElseIf StQry.Contains("<REPORTNAME>Ledger Vouchers</REPORTNAME>") Or StQry.Contains("<ID>Ledger Vouchers</ID>") Then
                AIXMLStatus = "LedgerWise"
                AIXMLRequest = StQry
                Dim frmPreview As Frm_PreviewResult = New Frm_PreviewResult()
                frmPreview.ShowDialog()
                EndProgressBar()
                GoTo CloseCall
            ElseIf StQry.Contains("<ID>Sales Vouchers</ID>") Or StQry.Contains("<ID>Purchase Vouchers</ID>") Or StQry.Contains("<ID>Contra Vouchers</ID>") Or StQry.Contains("<ID>Credit Note Vouchers</ID>") Or StQry.Contains("<ID>Debit Note Vouchers</ID>") Or StQry.Contains("<ID>Journal Vouchers</ID>") Or StQry.Contains("<ID>Payment Vouchers</ID>") Or StQry.Contains("<ID>Receipt Vouchers</ID>") Then
                AIXMLStatus = "Registers"
                AIXMLRequest = StQry
                Dim frmPreview As Frm_PreviewResult = New Frm_PreviewResult()
                frmPreview.ShowDialog()
                EndProgressBar()
                GoTo CloseCall
            Else
                ' "False" marks the text as SQL for the steps below.
                AIXMLStatus = "False"
            End If
        Catch ex As Exception

        End Try

        Try
            Dim cn As OdbcConnection = New OdbcConnection()
            Dim dt As DataTable = New DataTable()
            Dim da As OdbcDataAdapter

            Try
                ' Uses the same bitness rule as the ADODB path. For any other pointer size, cn
                ' keeps its empty connection string and Open fails into the outer catch.
                If IntPtr.Size = 4 Then
                    cn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim AI_XMLString As String = ""
            AI_XMLString = Trim(Txt_ResponseText.Text)
            ' Open sits outside the inner Try, so a connection error reaches the outer message
            ' box. Finally closes the connection after Fill.
            cn.Open()
            Try
                da = New OdbcDataAdapter(AI_XMLString, cn)
                da.Fill(dt)
            Finally
                cn.Close()
            End Try
            ' ShowDialog is modal, so the worksheet step below starts only after the preview is
            ' closed.
            Dim frmPreview As Frm_PreviewResult = New Frm_PreviewResult()
            frmPreview.DGV_PreviewResult.DataSource = Nothing
            frmPreview.DGV_PreviewResult.DataSource = dt
            frmPreview.DGV_PreviewResult.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            EndProgressBar()
            frmPreview.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' Unless AIInTallyReportStatus is "True", the same query runs again through ADODB into a
        ' worksheet. This happens even when the ODBC preview above failed.
        STartProgressBar()
        Try
            If AIInTallyReportStatus = "True" Then
            Else
                MasterDetailsByAIgeneratedQuery()
            End If
        Catch ex As Exception
        End Try
        Txt_NaturalLang2SQL.Text = Nothing
        Txt_ResponseText.Text = Nothing
' Shared exit for the XML and SQL paths: closes the form and restores the progress bar, the OK
' button and Excel's settings.
CloseCall:
        Me.Close()
        EndProgressBar()
        Btn_OK.Enabled = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Leaving the prompt box clears the shown reply, but ResponseText still holds it for the sql
    ''' search.
    ''' </summary>
    Private Sub Txt_NaturalLang2SQL_Leave(sender As Object, e As EventArgs) Handles Txt_NaturalLang2SQL.Leave
        Txt_ResponseText.Text = ""
    End Sub

    ''' <summary>
    ''' Async Sub, so the form stays responsive while the assistant replies. Preview is disabled
    ''' until the reply is in both ResponseText and the response box.
    ''' </summary>
    Private Async Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Btn_PreviewReport.Enabled = False

        STartProgressBar()

        Dim assistantClient As New OpenAIAssistantClient()
        Await assistantClient.InteractWithAssistantAsync(Txt_NaturalLang2SQL.Text)
        ResponseText = assistantClient.ResponseAsText
        Txt_ResponseText.Text = ResponseText
        Btn_PreviewReport.Enabled = True
        EndProgressBar()

    End Sub

End Class
