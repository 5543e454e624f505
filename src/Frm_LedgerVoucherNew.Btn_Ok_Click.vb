' Gathers the ticked ledger names, checks the period and the voucher-type choice, then builds each
' ledger's voucher rows with Frm_LedgerVoucher.LedVch_Lines and writes them to Excel with
' Frm_LedgerVoucher.LedVch_WriteSheet. Each ledger's row list may have its narration blanked and
' be framed by balance rows read from an ODBC ledger query. The rows then go to their own sheet or
' into one combined list. Excel alerts and screen updating are off during the run and are restored
' on the early empty exit and at the end, after the form has closed.
Imports System.Data.Odbc
Imports System.Globalization
Imports System.Text.RegularExpressions

Partial Public Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the Ledger Vouchers of the ledgers ticked under Ledgers, Parent or Contains for the
    ''' period of Txt_StartingPeriod to Txt_EndingPeriod (dd-MM-yyyy), as Frm_LedgerVoucher does:
    ''' voucher types All or those ticked, narration only with Chk_Narration, each ledger between
    ''' its opening (OB) and closing (CB) balance rows with Chk_OBCB, one sheet LedgerVouchers or one
    ''' per ledger with Chk_Ledgerwise, and the index with Chk_IndexSheet.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Dim Ledgers As New List(Of String)
        ' Chk_SelectLedger is the default source. The Group and Containing radio buttons switch to
        ' their own lists, so ticks in only one list are used.
        Dim Source As CheckedListBox = Chk_SelectLedger
        If Rb_Group.Checked = True Then
            Source = Chk_Grpledger
        ElseIf Rb_Containing.Checked = True Then
            Source = Chk_Containing
        End If
        For Each item In Source.CheckedItems
            Ledgers.Add(item.ToString)
        Next
        If Ledgers.Count = 0 Then
            MessageBox.Show("Please select Ledger name to perform this function", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim FromDate As Date
        Dim ToDate As Date
        ' Or evaluates both parses. If either fails, the method stops before any Excel setting
        ' changes. Single-digit day and month, or an English month abbreviation, also parse.
        If Date.TryParseExact(Txt_StartingPeriod.Text.Trim, {"dd-MM-yyyy", "d-M-yyyy", "d-MMM-yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, FromDate) = False Or
           Date.TryParseExact(Txt_EndingPeriod.Text.Trim, {"dd-MM-yyyy", "d-M-yyyy", "d-MMM-yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, ToDate) = False Then
            MessageBox.Show("Please enter the period as dd-mm-yyyy.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' VchTypes stays Nothing when specific types are not chosen and is passed on as it is.
        ' When it is a list, its names are lowercased.
        Dim VchTypes As List(Of String) = Nothing
        If Rb_SpecificVch.Checked = True Then
            VchTypes = New List(Of String)
            For Each item In Chk_Ext_VchType.CheckedItems
                VchTypes.Add(LCase(item.ToString))
            Next
            If VchTypes.Count = 0 Then
                MessageBox.Show("Please Select any voucher type to perform.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' From here on, every exit must restore these two settings.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        STartProgressBar()
        Try
            ' Balances are read with the ODBC sign: negative is debit.
            Dim Balances As New Dictionary(Of String, Decimal())
            If Chk_OBCB.Checked = True Then
                ' A failed balance query is swallowed, so Balances stays empty and no OB or CB
                ' rows are added.
                Try
                    Dim Con As OdbcConnection = New OdbcConnection
                    If IntPtr.Size = 4 Then ''32bit
                        Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then ''64bit
                        Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                    Dim tbl As New DataTable
                    Con.Open()
                    Dim da As New OdbcDataAdapter("Select $Name, $OpeningBalance, $_ClosingBalance From ListofAllLedgers", Con)
                    da.Fill(tbl)
                    Con.Close()
                    For Each row As DataRow In tbl.Rows
                        ' Keys are lowercased, so the lookup below matches names that differ only
                        ' in case. A repeated name keeps its last row, and Val turns non-numeric
                        ' text into 0.
                        Balances(LCase(row(0).ToString)) = New Decimal() {CDec(Val(row(1).ToString)), CDec(Val(row(2).ToString))}
                    Next
                Catch ex As Exception
                End Try
            End If

            Dim Headers() As String = {"Date", "Ledger Name", "Corr.LedgerName", "Vch Type", "Vch Number", "Debit", "Credit", "Narration"}
            Dim All As New List(Of Object())
            For Each LedName In Ledgers
                Dim Lines As List(Of Object()) = Frm_LedgerVoucher.LedVch_Lines(LedName, FromDate, ToDate, VchTypes)
                If Chk_Narration.Checked = False Then
                    For Each l In Lines
                        ' Index 7 is the Narration position in Headers. The column stays but is
                        ' left empty.
                        l(7) = Nothing
                    Next
                End If
                If Balances.ContainsKey(LCase(LedName)) Then
                    Dim OB As Decimal = Balances(LCase(LedName))(0)
                    Dim CB As Decimal = Balances(LCase(LedName))(1)
                    ' An OB of -1500 goes to Debit as 1500, while +1500 goes to Credit. Zero
                    ' leaves both cells blank.
                    Lines.Insert(0, New Object() {Nothing, LedName, Nothing, "OB", Nothing, If(OB < 0, CObj(-OB), Nothing), If(OB > 0, CObj(OB), Nothing), Nothing})
                    Lines.Add(New Object() {Nothing, LedName, Nothing, "CB", Nothing, If(CB < 0, CObj(-CB), Nothing), If(CB > 0, CObj(CB), Nothing), Nothing})
                End If
                If Chk_Ledgerwise.Checked = True Then
                    ' Excel sheet names cannot contain these characters, so they are removed. A
                    ' ledger with no lines gets no sheet.
                    If Lines.Count > 0 Then Frm_LedgerVoucher.LedVch_WriteSheet(Headers, Lines, Regex.Replace(LedName, "[:\\/?*\[\]]", ""))
                Else
                    All.AddRange(Lines)
                End If
            Next
            If Chk_Ledgerwise.Checked = False Then
                ' Only combined mode reports an empty result. In ledgerwise mode, nothing is
                ' written and no message appears.
                If All.Count = 0 Then
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("There are no vouchers for the selected ledgers.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Frm_LedgerVoucher.LedVch_WriteSheet(Headers, All, "LedgerVouchers")
            End If
            If Chk_IndexSheet.Checked = True Then
                IndexSheet()
            End If
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' The form closes before the Excel settings are restored.
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
