' Loads voucher type names from the Tally ODBC driver into the voucher type lists on two tabs, and
' keeps the opening/closing balance checkbox and the row-wise note label in step with the user's
' choices. Both loaders choose a DSN that matches the process bitness, keep the connection open
' only while filling a table, and then filter the rows before adding them. The date pickers enable
' Chk_OBCB only when the chosen range equals the period held in Txt_StartingPeriod and
' Txt_EndingPeriod.
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports DocumentFormat.OpenXml.Wordprocessing
Imports Microsoft.Office.Tools
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.Win32
Imports DocumentFormat.OpenXml.Drawing.Diagrams
Imports DocumentFormat.OpenXml.Office2013.Excel
Imports System.Data.Odbc
Imports System.Management
Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Chk_VoucherType with the names of voucher types whose $_TotalVouchers is above 1. Any
    ''' failure shows a message box and leaves the list empty or partly filled.
    ''' </summary>
    Private Sub SpecificVchTypeIn_InputTab()
        Me.Chk_VoucherType.Items.Clear()
        Try
            Dim Conn As New Odbc.OdbcConnection
            Dim dt As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each DSN has to
                ' match that bitness. For any other size, Conn keeps no connection string, so Open
                ' throws and the outer Catch reports it.
                If IntPtr.Size = 4 Then
                    '32 bit
                    Conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") '9000 is port for this application. User Entry id only Name field is required
                ElseIf IntPtr.Size = 8 Then
                    '64 bit
                    Conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") '9000 is port for this application. User Entry id only Name field is required.
                End If
            Catch ex As Exception
            End Try
            Dim var_sql_qry As String = "Select $Name As [Name] From VoucherType Where $_TotalVouchers > 1"
            ' Close sits in Finally, so the connection is released even when Fill throws. The
            ' exception then still reaches the outer handler.
            Conn.Open()
            Try
                Dim odbc_da As New Odbc.OdbcDataAdapter(var_sql_qry, Conn)
                odbc_da.Fill(dt)
            Finally
                Conn.Close()
            End Try
            For Each row As DataRow In dt.Rows
                ' For a string, VB treats "" = Nothing as True, so names that are empty strings
                ' are skipped.
                If row(0) = Nothing Then
                    Continue For
                End If
                ' The match is a case-sensitive substring test, so any name that contains this
                ' text anywhere is left out.
                If row(0).ToString.Contains("Profit & Loss A/c") Then
                    Continue For
                End If
                Me.Chk_VoucherType.Items.Add(row(0))
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Does the same for Chk_Ext_VchType1 on the monthly tab, so any change to the query or filters
    ''' must be made in both loaders.
    ''' </summary>
    Private Sub SpecificVchTypeIn_MonthlyTabNew()
        Me.Chk_Ext_VchType1.Items.Clear()
        Try
            Dim Conn As New Odbc.OdbcConnection
            Dim dt As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    '32 bit
                    Conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") '9000 is port for this application. User Entry id only Name field is required
                ElseIf IntPtr.Size = 8 Then
                    '64 bit
                    Conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") '9000 is port for this application. User Entry id only Name field is required.
                End If
            Catch ex As Exception
            End Try
            Dim var_sql_qry As String = "Select $Name As [Name] From VoucherType Where $_TotalVouchers > 1"
            Conn.Open()
            Try
                Dim odbc_da As New Odbc.OdbcDataAdapter(var_sql_qry, Conn)
                odbc_da.Fill(dt)
            Finally
                Conn.Close()
            End Try
            For Each row As DataRow In dt.Rows
                If row(0) = Nothing Then
                    Continue For
                End If
                If row(0).ToString.Contains("Profit & Loss A/c") Then
                    Continue For
                End If
                Me.Chk_Ext_VchType1.Items.Add(row(0))
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Because And does not short-circuit, both CDate calls always run. Blank or unparseable period
    ''' text throws, the Catch swallows it, and the checkbox keeps its previous state. The
    ''' comparison includes the time of day, so a picker value of 10:30 does not equal a date parsed
    ''' from text, which has midnight.
    ''' </summary>
    Private Sub Input_StrDate_ValueChanged(sender As Object, e As EventArgs) Handles Input_StrDate.ValueChanged
        Try
            If Input_StrDate.Value = CDate(Txt_StartingPeriod.Text) And Input_EndDate.Value = CDate(Txt_EndingPeriod.Text) Then
                Chk_OBCB.Enabled = True
            Else
                ' The box is unchecked before it is disabled, so no choice stays selected while it
                ' cannot be changed.
                Chk_OBCB.Checked = False
                Chk_OBCB.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the same rule as the start-date handler, so the check runs whichever end of the
    ''' range changes.
    ''' </summary>
    Private Sub Input_EndDate_ValueChanged(sender As Object, e As EventArgs) Handles Input_EndDate.ValueChanged
        Try
            If Input_StrDate.Value = CDate(Txt_StartingPeriod.Text) And Input_EndDate.Value = CDate(Txt_EndingPeriod.Text) Then
                Chk_OBCB.Enabled = True
            Else
                Chk_OBCB.Checked = False
                Chk_OBCB.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' When the user switches options, both radio handlers fire, and each ends with the label shown
    ''' only for row-wise output.
    ''' </summary>
    Private Sub Rb_Column_Wise_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Column_Wise.CheckedChanged
        If Rb_Column_Wise.Checked = True Then
            Lbl_Note4ColumnWise.Visible = False
        ElseIf Rb_Row_Wise.Checked = True Then
            Lbl_Note4ColumnWise.Visible = True
        End If
    End Sub
    Private Sub Rb_Row_Wise_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Row_Wise.CheckedChanged
        If Rb_Row_Wise.Checked = True Then
            Lbl_Note4ColumnWise.Visible = True
        ElseIf Rb_Column_Wise.Checked = True Then
            Lbl_Note4ColumnWise.Visible = False
        End If
    End Sub
End Class
