' Builds one worksheet per ticked balance filter on the form. The ticked boxes are gathered first,
' found by names made from each Measures prefix and option. The Groups table is then read once
' over ODBC, and only when at least one box is ticked. Each pick filters that single DataTable by
' its balance column and writes a four-column block to a new sheet in one assignment. Excel's
' alert and screen-update settings are switched off for the run and switched back on after the
' form closes.
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_GroupSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One sheet per ticked box: the groups whose balance of that box (This Year, Previous Year,
    ''' Opening, Closing, Credit and Debit Totals, Debit / Credit Opening and Closing) is "= 0",
    ''' "&lt;&gt; 0", or "All" of them, read from Groups over ODBC. Index Sheet adds the index of
    ''' the workbook.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Prefix of the boxes, the Groups field, its column header and the sheet name's stem.
        Dim Measures(,) As String = {{"TYB", "$_ThisYearBalance", "This Year Balance", "Grp_ThisYearBal"},
                                     {"PYB", "$_PrevYearBalance", "Previous Year Balance", "Grp_PrevYearBal"},
                                     {"Op", "$_OpeningBalance", "Opening Balance", "Grp_OpeningBal"},
                                     {"Cb", "$_ClosingBalance", "Closing Balance", "Grp_ClosingBal"},
                                     {"CT", "$_CreditTotals", "Credit Totals", "Grp_CreditTotals"},
                                     {"DT", "$_DebitTotals", "Debit Totals", "Grp_DebitTotals"},
                                     {"DOB", "$_DebitOpeningBalance", "Debit Opening Balance", "Grp_DebitOpBal"},
                                     {"DCB", "$_DebitClosingBalance", "Debit Closing Balance", "Grp_DebitClBal"},
                                     {"COB", "$_CreditOpeningBalance", "Credit Opening Balance", "Grp_CreditOpBal"},
                                     {"CCB", "$_CreditClosingBalance", "Credit Closing Balance", "Grp_CreditClBal"}}
        ' Each entry holds the field, header, sheet stem and option, for example "Chk_TYB_Greater"
        ' gives {"$_ThisYearBalance", "This Year Balance", "Grp_ThisYearBal", "Greater"}. The loop
        ' order sets the order in which sheets are added.
        Dim Picked As New List(Of String())
        For m As Integer = 0 To Measures.GetLength(0) - 1
            For Each Opt In {"Equal", "Greater", "All"}
                Dim Box As CheckBox = CType(Me.Controls.Find("Chk_" & Measures(m, 0) & "_" & Opt, True)(0), CheckBox)
                If Box.Checked Then Picked.Add(New String() {Measures(m, 1), Measures(m, 2), Measures(m, 3), Opt})
            Next
        Next
        ' Index Sheet on its own is enough to continue, and in that case no query runs.
        If Picked.Count = 0 And Chk_IndexSheet.Checked = False Then
            MessageBox.Show("Please select any option to perform this function", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        STartProgressBar()
        Try
            Dim tbl As New DataTable
            If Picked.Count > 0 Then
                Dim Con As OdbcConnection = New OdbcConnection
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the process's bitness.
                If IntPtr.Size = 4 Then ''32bit
                    Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then ''64bit
                    Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
                Con.Open()
                ' All ten balance columns come back in one query, so every pick reads from the
                ' same table without another round trip.
                Dim Tadaptr As OdbcDataAdapter = New OdbcDataAdapter("Select $Name,$Parent,$_PrimaryGroup,$_ThisYearBalance,$_PrevYearBalance,$_OpeningBalance,$_ClosingBalance,$_CreditTotals,$_DebitTotals,$_DebitOpeningBalance,$_DebitClosingBalance,$_CreditOpeningBalance,$_CreditClosingBalance from Groups", Con)
                Tadaptr.Fill(tbl)
                Con.Close()
            End If

            For Each P In Picked
                Dim Col As Integer = tbl.Columns.IndexOf(P(0))
                Dim Lines As New List(Of Object())
                For Each row As DataRow In tbl.Rows
                    ' A null balance counts as 0, so that group shows on the "= 0" and "All"
                    ' sheets but never on the "<> 0" sheet. "Greater" keeps any non-zero amount,
                    ' including negative ones.
                    Dim Amount As Decimal = If(IsDBNull(row(Col)), 0D, CDec(Val(row(Col).ToString)))
                    If P(3) = "Equal" And Amount <> 0 Then Continue For
                    If P(3) = "Greater" And Amount = 0 Then Continue For
                    Lines.Add(New Object() {row(0).ToString, row(1).ToString, row(2).ToString, Amount})
                Next
                ' VB array bounds are upper bounds, so this holds Lines.Count + 1 rows (header
                ' plus data) and 4 columns; 5 matching groups give 6 by 4, filling A1:D6.
                Dim Data(Lines.Count, 3) As Object
                Data(0, 0) = "Name"
                Data(0, 1) = "Parent"
                Data(0, 2) = "Primary Group"
                Data(0, 3) = P(1)
                For r As Integer = 0 To Lines.Count - 1
                    For c As Integer = 0 To 3
                        Data(r + 1, c) = Lines(r)(c)
                    Next
                Next
                ' The new sheet goes after the active one and becomes active, so the lines that
                ' follow act on it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                ' The name is the stem plus _Zero, _NonZero or _All, for example
                ' "Grp_ClosingBal_NonZero", passed through ListOfSheetNames.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(P(2) & If(P(3) = "Equal", "_Zero", If(P(3) = "Greater", "_NonZero", "_All")))
                Dim Sht = Globals.ThisAddIn.Application.ActiveSheet
                ' One range assignment writes the whole block. With no matching rows, only the
                ' header row is written.
                Sht.Range(Sht.Cells(1, 1), Sht.Cells(Lines.Count + 1, 4)).Value = Data
                Sht.Tab.ColorIndex = 33
                Sht.Rows(1).Font.Bold = True
                ' In this accounting format, zero shows as "-" and negatives show in parentheses.
                Sht.Columns("D:D").NumberFormat = "_(* #,##0.00_);_(* (#,##0.00);_(* ""-""??_);_(@_)"
                Sht.Columns.AutoFit()
                FreezeHeaderRow()
                Sht.Range("A1").Select()
            Next

            If Chk_IndexSheet.Checked = True Then
                IndexSheet()
            End If
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        ' Runs whether or not an error occurred, and restores the Excel settings switched off
        ' above.
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
