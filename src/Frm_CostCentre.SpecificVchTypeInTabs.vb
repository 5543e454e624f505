' Fills the voucher-type check lists on three tabs of the form (extract, monthly extract and cost
' category) from a local ODBC data source on port 9000. Each routine clears its list, opens a
' connection whose DSN matches the process bitness, runs one query, closes the connection and adds
' the names that pass two filters. The routines share no state, so each can run alone.
Imports System.Data.Odbc
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

#Region "Specific VouchType"
    'Specific VouchType, Extract Tab
    Private Sub SpecificVchTypeIn_ExtractTab()
        ' The list is cleared before the Try, so a failed query leaves it empty behind the error
        ' message.
        Chk_Ext_VchType.Items.Clear()
        Try
            Dim ConnectionODBC As New OdbcConnection()
            Dim ObjTable As New DataTable
            Try
                ' A 4-byte pointer means a 32-bit process and an 8-byte one a 64-bit process, and
                ' each needs its own DSN. Any other size leaves the connection without a
                ' connection string, so Open throws and the outer handler reports it.
                If IntPtr.Size = 4 Then
                    ConnectionODBC = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    ConnectionODBC = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' A voucher type with 2 vouchers is returned, but one with 0 or 1 is not.
            Dim strSql As String = "Select $Name As [Name] From VoucherType Where $_TotalVouchers > 1"
            ' Open sits outside the inner Try, so Close runs only on an opened connection. A
            ' failed Fill still closes it before the error is shown.
            ConnectionODBC.Open()
            Try
                Dim adpt As New OdbcDataAdapter(strSql, ConnectionODBC)
                adpt.Fill(ObjTable)
            Finally
                ConnectionODBC.Close()
            End Try
            For Each item As DataRow In ObjTable.Rows
                ' Rows whose first column compares equal to Nothing are skipped.
                If item.Item(0) = Nothing Then
                Else
                    ' This is a substring test, so any name that contains this text is left out.
                    If item.Item(0).ToString.Contains("Profit & Loss A/c") Then
                    Else
                        Chk_Ext_VchType.Items.Add(item.Item(0))
                    End If
                End If
            Next
        Catch ex As Exception
            ' Every failure ends here as a message box and is never rethrown.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
    'Specific VouchType, Monthly Extract Tab
    Private Sub SpecificVchTypeIn_MonthlyTab()
        ' Same steps as the extract-tab routine, but this one fills the monthly tab's list.
        M_Chk_Ext_VchType.Items.Clear()
        Try
            Dim ConnectionODBC As New OdbcConnection()
            Dim ObjTable As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    ConnectionODBC = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    ConnectionODBC = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim strSql As String = "Select $Name As [Name] From VoucherType Where $_TotalVouchers > 1"
            ConnectionODBC.Open()
            Try
                Dim adpt As New OdbcDataAdapter(strSql, ConnectionODBC)
                adpt.Fill(ObjTable)
            Finally
                ConnectionODBC.Close()
            End Try
            For Each item As DataRow In ObjTable.Rows
                If item.Item(0) = Nothing Then
                Else
                    If item.Item(0).ToString.Contains("Profit & Loss A/c") Then
                    Else
                        M_Chk_Ext_VchType.Items.Add(item.Item(0))
                    End If
                End If
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
    'Specific VouchType, Cost Category Tab
    Private Sub SpecificVchTypeIn_CostCategoryTab()
        ' Same steps as the extract-tab routine, but this one fills the cost category tab's list.
        CC_Chk_Ext_VchType.Items.Clear()
        Try
            Dim ConnectionODBC As New OdbcConnection()
            Dim ObjTable As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    ConnectionODBC = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    ConnectionODBC = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim strSql As String = "Select $Name As [Name] From VoucherType Where $_TotalVouchers > 1"
            ConnectionODBC.Open()
            Try
                Dim adpt As New OdbcDataAdapter(strSql, ConnectionODBC)
                adpt.Fill(ObjTable)
            Finally
                ConnectionODBC.Close()
            End Try
            For Each item As DataRow In ObjTable.Rows
                If item.Item(0) = Nothing Then
                Else
                    If item.Item(0).ToString.Contains("Profit & Loss A/c") Then
                    Else
                        ' The raw cell object is added, so the list shows its ToString text.
                        CC_Chk_Ext_VchType.Items.Add(item.Item(0))
                    End If
                End If
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region
End Class
