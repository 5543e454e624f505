' Handles option checkboxes on the cash/bank transaction form. Two checkboxes show or hide the
' Grp_OBCB_CT group. The separate-worksheet option switches the shared Ary_PrimaryGroupLedgers
' list. When checked, the list is filled over Tally ODBC with every ledger whose primary group is
' 'Cash-in-hand', and the columnar and Cash_TL options are turned off. When unchecked, the list
' holds only "Cash" and those options come back.
Imports System.Data.Odbc
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    Private Sub Chk_OBCB_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_OBCB.CheckedChanged
        If Chk_OBCB.Checked = True Then
            Grp_OBCB_CT.Visible = True
        ElseIf Chk_OBCB.Checked = False Then
            Grp_OBCB_CT.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Click is not raised when Checked is set from code, so only user clicks here change the
    ''' group's visibility.
    ''' </summary>
    Private Sub Chk_CBOBCB_Click(sender As Object, e As EventArgs) Handles Chk_CBOBCB.Click
        If Chk_CBOBCB.Checked = True Then
            Grp_OBCB_CT.Visible = True
        ElseIf Chk_CBOBCB.Checked = False Then
            Grp_OBCB_CT.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Unchecking re-enables Chk_Cash_TL but leaves it unchecked.
    ''' </summary>
    Private Sub Chk_SeparateWorksheet_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SeparateWorksheet.CheckedChanged
        If Chk_SeparateWorksheet.Checked = True Then
            Load_LedgerNameAsPerPrimaryGroup()
            Chk_Columnar2.Checked = False
            Chk_Columnar2.Visible = False
            Chk_Cash_TL.Checked = False
            Chk_Cash_TL.Enabled = False
        ElseIf Chk_SeparateWorksheet.Checked = False Then
            Ary_PrimaryGroupLedgers.Clear()
            Ary_PrimaryGroupLedgers.Add("Cash")
            Chk_Columnar2.Checked = True
            Chk_Columnar2.Visible = True
            Chk_Cash_TL.Enabled = True
        End If
    End Sub

    Private Sub Load_LedgerNameAsPerPrimaryGroup()
        Try
            Dim Cn As New Odbc.OdbcConnection
            Dim Dt As New DataTable
            Dim Str As String
            Dim Da As OdbcDataAdapter
            Dim ErrHndle As Exception

            ' A 32-bit process picks the 32-bit DSN and a 64-bit process the 64-bit one. If
            ' neither applies, Cn stays the empty connection made above and Open throws.
            If IntPtr.Size = 4 Then
                Try
                    Cn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                Catch ex As Exception
                    ErrHndle = ex
                End Try

            ElseIf IntPtr.Size = 8 Then
                Try
                    Cn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                Catch ex As Exception
                    ErrHndle = ex
                End Try

            End If
            Str = ""
            Str = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = 'Cash-in-hand'"
            Try
                Cn.Open()
                Da = New OdbcDataAdapter(Str, Cn)
                Da.Fill(Dt)
            Finally
                Cn.Close()
                Cn.Dispose()
            End Try

            ' The list is cleared only after Fill succeeds; if the connection or query throws, the
            ' Catch clears the earlier ledger names and reports the error.
            Ary_PrimaryGroupLedgers.Clear()

            For Each dr As DataRow In Dt.Rows
                ' Only the first column, the ledger name, is added, as an Object.
                Ary_PrimaryGroupLedgers.Add(dr.Item(0))
            Next
        Catch ex As Exception
            Ary_PrimaryGroupLedgers.Clear()
            ' After an error the list is left empty, not reset to "Cash".
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
