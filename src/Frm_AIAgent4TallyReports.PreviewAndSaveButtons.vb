' Turns an AI response into a Tally report, either shown in a preview form or written out through
' the save routines. Both button handlers first pull the query out of a fenced xml block in the
' response box or a fenced sql block in ResponseText. They then sort it by marker substrings into
' AIXMLStatus, with AIXMLRequest holding the XML text. XML kinds go to the preview form or to the
' XML readers, and anything else is run as SQL through the Tally ODBC driver. The closing paths
' re-enable generation and switch the host application's alerts and screen updating back on.
Imports System.Text.RegularExpressions
Partial Public Class Frm_AIAgent4TallyReports
    Inherits System.Windows.Forms.Form

    Private Sub Btn_PreviewReport_Click(sender As Object, e As EventArgs) Handles Btn_PreviewReport.Click
        Timer1.Stop()

        Try
            ' The lazy (.*?) with Singleline captures only the first fenced xml block, across line
            ' breaks, without the fences or the whitespace around them.
            Dim xml As String = "```xml\s*(.*?)\s*```"
            Dim mx As Match = Regex.Match(Txt_ResponseText.Text, xml, RegexOptions.Singleline)

            If mx.Success Then
                FinalSQLQuery = mx.Groups(1).Value
                Txt_ResponseText.Text = FinalSQLQuery
                ' Jumping to L0 keeps the XML exactly as returned, skipping the whitespace
                ' collapsing and semicolon removal that are meant for SQL.
                GoTo L0
            End If
        Catch ex As Exception

        End Try
        Dim pattern As String = "```sql\s*(.*?)\s*```"
        ' This searches the ResponseText field, not the text box; if there is no sql fence,
        ' FinalSQLQuery keeps whatever value it had before.
        Dim sqlMatch As Match = Regex.Match(ResponseText, pattern, RegexOptions.Singleline)

        If sqlMatch.Success Then
            FinalSQLQuery = sqlMatch.Groups(1).Value
        End If

        ' Example: "SELECT  a," then a line break, then "b FROM t;" becomes "SELECT a, b FROM t".
        ' Every semicolon is removed, including any inside string literals.
        Dim result As String = Regex.Replace(FinalSQLQuery, "\s+", " ").Trim()
        result = result.Replace(";", "")
        Txt_ResponseText.Text = result
        AISQLQuery = Txt_ResponseText.Text
L0:

        Try

            Dim ss As String
            ss = Trim(Txt_ResponseText.Text)

            ' The checks run in order and the first match wins, so text holding both a Daybook
            ' marker and a Ledger Vouchers marker is treated as a Daybook request.
            If ss.Contains("<REPORTNAME>Daybook</REPORTNAME>") = True Or ss.Contains("<ID>List of All Sales Vouchers</ID>") Then
                AIXMLStatus = "True"
                AIXMLRequest = Trim(Txt_ResponseText.Text)
                If AIXMLRequest.Contains("<FILTERS>IsSalesVoucher</FILTERS>") Then
                    ' The IsSalesVoucher filter is emptied only in the copy stored in
                    ' AIXMLRequest; the text box keeps the original text.
                    AIXMLRequest = ss.Replace("<FILTERS>IsSalesVoucher</FILTERS>", "<FILTERS></FILTERS>")
                End If

                Dim _Frm As New Frm_PreviewResult
                _Frm.ShowDialog()
                EndProgressBar()
                ' GoTo L1 skips the ODBC query and also the clearing of the input boxes and label
                ' below, so on the XML paths those keep their text.
                GoTo L1

            ElseIf ss.Contains("<REPORTNAME>Ledger Vouchers</REPORTNAME>") = True Or ss.Contains("<ID>Ledger Vouchers</ID>") Then
                AIXMLStatus = "LedgerWise"
                AIXMLRequest = Trim(Txt_ResponseText.Text)
                Dim _Frm As New Frm_PreviewResult
                _Frm.ShowDialog()
                EndProgressBar()
                GoTo L1

            ElseIf ss.Contains("<ID>Sales Vouchers</ID>") = True Or ss.Contains("<ID>Purchase Vouchers</ID>") = True Or ss.Contains("<ID>Contra Vouchers</ID>") = True Or ss.Contains("<ID>Credit Note Vouchers</ID>") = True Or ss.Contains("<ID>Debit Note Vouchers</ID>") = True Or ss.Contains("<ID>Journal Vouchers</ID>") = True Or ss.Contains("<ID>Payment Vouchers</ID>") = True Or ss.Contains("<ID>Receipt Vouchers</ID>") = True Then
                AIXMLStatus = "Registers"
                AIXMLRequest = Trim(Txt_ResponseText.Text)
                Dim _Frm As New Frm_PreviewResult
                _Frm.ShowDialog()
                EndProgressBar()
                GoTo L1

            Else
                ' "False" means no known XML marker was found, so the text is run as an SQL query
                ' in the next block.
                AIXMLStatus = "False"
            End If
        Catch ex As Exception

        End Try
        Try
            Dim _Conn As Odbc.OdbcConnection = New Odbc.OdbcConnection
            Dim _DS As DataTable = New DataTable

            Try
                ' A 4-byte pointer means a 32-bit process and an 8-byte one a 64-bit process; each
                ' uses the DSN for the matching driver bitness, both on port 9000.
                If System.IntPtr.Size = 4 Then
                    _Conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf System.IntPtr.Size = 8 Then
                    _Conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim _SQL As String = ""
            _SQL = Trim(Txt_ResponseText.Text)

            ' If neither pointer size matched, _Conn is still the empty connection made above, so
            ' Open throws and the outer Catch reports it.
            _Conn.Open()
            Try
                Dim _DA As System.Data.Odbc.OdbcDataAdapter = New System.Data.Odbc.OdbcDataAdapter(_SQL, _Conn)
                _DA.Fill(_DS)
            Finally
                _Conn.Close()
            End Try

            Dim _PreviewResult As New Frm_PreviewResult
            _PreviewResult.DGV_PreviewResult.DataSource = Nothing
            _PreviewResult.DGV_PreviewResult.DataSource = _DS
            _PreviewResult.DGV_PreviewResult.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            ' The progress bar is ended before ShowDialog because the modal grid blocks this
            ' method until the user closes it.
            EndProgressBar()
            _PreviewResult.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Txt_NaturalLang2SQL.Text = Nothing
        Lbl_ResponseText.Text = "                        ✔ Tally AI Response for Tally Report."
        Txt_ResponseText.Text = Nothing
L1:

        ' Shared exit for the XML and SQL paths: the form closes, generation is re-enabled, and
        ' host alerts and screen updating are switched back on.
        Me.Close()
        EndProgressBar()
        Btn_GenerateResponse.Enabled = True

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub Btn_SaveInExcel_Click(sender As Object, e As EventArgs) Handles Btn_SaveInExcel.Click
        STartProgressBar()
        Timer1.Stop()
        Try
            Dim xml As String = "```xml\s*(.*?)\s*```"
            Dim mx As Match = Regex.Match(Txt_ResponseText.Text, xml, RegexOptions.Singleline)

            If mx.Success Then
                FinalSQLQuery = mx.Groups(1).Value
                Txt_ResponseText.Text = FinalSQLQuery
                GoTo L0
            End If
        Catch ex As Exception

        End Try
        Dim pattern As String = "```sql\s*(.*?)\s*```"
        Dim sqlMatch As Match = Regex.Match(ResponseText, pattern, RegexOptions.Singleline)

        If sqlMatch.Success Then
            FinalSQLQuery = sqlMatch.Groups(1).Value
        End If

        ' Unlike the preview handler, this one does not copy the cleaned query to AISQLQuery.
        Dim result As String = Regex.Replace(FinalSQLQuery, "\s+", " ").Trim()
        result = result.Replace(";", "")
        Txt_ResponseText.Text = result
L0:
        Try
            Dim ss As String
            ss = Trim(Txt_ResponseText.Text)

            If ss.Contains("<REPORTNAME>Daybook</REPORTNAME>") = True Or ss.Contains("<ID>List of All Sales Vouchers</ID>") Then
                AIXMLStatus = "True"
                ' Replace runs unconditionally here; when the filter tag is absent the text is
                ' left unchanged.
                AIXMLRequest = ss.Replace("<FILTERS>IsSalesVoucher</FILTERS>", "<FILTERS></FILTERS>")
            ElseIf ss.Contains("<REPORTNAME>Ledger Vouchers</REPORTNAME>") = True Or ss.Contains("<ID>Ledger Vouchers</ID>") Then
                AIXMLStatus = "LedgerWise"
                AIXMLRequest = ss

            ElseIf ss.Contains("<ID>Sales Vouchers</ID>") = True Or ss.Contains("<ID>Purchase Vouchers</ID>") = True Or ss.Contains("<ID>Contra Vouchers</ID>") = True Or ss.Contains("<ID>Credit Note Vouchers</ID>") = True Or ss.Contains("<ID>Debit Note Vouchers</ID>") = True Or ss.Contains("<ID>Journal Vouchers</ID>") = True Or ss.Contains("<ID>Payment Vouchers</ID>") = True Or ss.Contains("<ID>Receipt Vouchers</ID>") = True Then
                AIXMLStatus = "Registers"
                AIXMLRequest = ss

            Else
                AIXMLStatus = "False"
            End If
        Catch ex As Exception

        End Try

        Dim _Frm As New Frm_PreviewResult

        ' Each XML kind has its own reader, and all three then go through SaveInExcel; any other
        ' status goes to MasterDetailsByAIgeneratedQuery instead.
        If AIXMLStatus = "True" Then
            ReadXMLResponse()
        ElseIf AIXMLStatus = "LedgerWise" Then
            ReadLedgerWiseTransactions()
        ElseIf AIXMLStatus = "Registers" Then
            ReadXMLResponse4Registers()
        End If

        If AIXMLStatus = "True" Or AIXMLStatus = "LedgerWise" Or AIXMLStatus = "Registers" Then
            SaveInExcel()
        Else
            MasterDetailsByAIgeneratedQuery()
        End If

        Txt_NaturalLang2SQL.Text = Nothing
        Lbl_ResponseText.Text = "                        ✔ Tally AI Response for Tally Report."
        Txt_ResponseText.Text = Nothing

        Me.Close()
        EndProgressBar()
        Btn_GenerateResponse.Enabled = True
    End Sub
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' Opens the AIPoweredTallyReport topic of the help file; any exception is swallowed.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "AIPoweredTallyReport.html")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim _QuickTip As New Frm_TCAAT_TipOftheDay
        _QuickTip.ShowDialog()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        ' This only closes the form and restores host alerts and screen updating; the progress bar
        ' and the Generate button are not touched.
        Me.Close()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub Txt_NaturalLang2SQL_TextChanged(sender As Object, e As EventArgs) Handles Txt_NaturalLang2SQL.TextChanged
        Dim input As String = Nothing
        ' The length is stored in a String and compared with 300 through implicit conversion.
        ' Input over 300 characters is cleared entirely rather than trimmed. Clearing raises
        ' TextChanged again with length 0, which passes the check.
        input = Txt_NaturalLang2SQL.Text.Length

        If input > 300 Then
            ' Clear the TextBox value and show a MessageBox
            Txt_NaturalLang2SQL.Text = ""
            MessageBox.Show("The maximum allowed content length is 300 characters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
        End If

    End Sub

    Private Sub Txt_NaturalLang2SQL_Leave(sender As Object, e As EventArgs) Handles Txt_NaturalLang2SQL.Leave
        ' Leaving the input box resets the status label and clears any earlier response, so an
        ' edited question never shows with an old answer.
        Lbl_ResponseText.Text = "     ✔ Tally is connected successfully and is ready for processing."
        Txt_ResponseText.Text = ""
    End Sub

End Class
