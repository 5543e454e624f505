' Loads company names and voucher type names through the Tally ODBC driver into the form's two
' combo boxes, each with suggest-and-append autocomplete. Both methods pick a DSN by process
' bitness, open a connection and read the single $Name column row by row. They then drop duplicate
' names and fill the combo's items and its autocomplete source from the same list. The reader and
' connection are released in each Finally block whatever happens. GetCompanyNames reports and
' rethrows errors, while GetVoucherTypes swallows them and keeps whatever was loaded before the
' failure.
Imports System.Data.Odbc

Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills the company list with autocomplete. A failure is reported and passed on, so the
    ''' caller keeps the company name text box.
    ''' </summary>
    Protected Sub GetCompanyNames()
        Dim lst1 As New List(Of String)
        Dim com As New AutoCompleteStringCollection
        Dim cn As OdbcConnection = Nothing
        Dim Dptr As OdbcDataReader = Nothing
        Try
            cb_CompanyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_CompanyName.Items.Clear()



            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN registered
            ' for the driver of matching bitness is chosen.
            If IntPtr.Size = 4 Then
                cn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim ldger As New List(Of String)
            Dim stmt As String = "Select $Name From Company"
            Dim Pcmd As New OdbcCommand(stmt)
            cn.Open()
            Pcmd.Connection = cn
            Dptr = Pcmd.ExecuteReader
            While Dptr.Read
                ldger.Add(Dptr.Item(0).ToString)
            End While
            Dim mLedger As New List(Of String)
            ' Distinct drops repeated names, so rows A, B, A give two entries, A and B.
            mLedger.AddRange(ldger.Distinct)
            For K As Integer = 0 To mLedger.Count - 1
                cb_CompanyName.Items.Add(mLedger(K).ToString)
                lst1.Add(mLedger(K).ToString)
            Next
            com.AddRange(lst1.ToArray)
            cb_CompanyName.AutoCompleteCustomSource = com
            cb_CompanyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CompanyName.AutoCompleteSource = AutoCompleteSource.CustomSource
            cn.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Throw
        Finally
            ' The reader is closed before the connection is disposed, since it reads through that
            ' connection; this also runs when Open or ExecuteReader throws.
            If Dptr IsNot Nothing Then Dptr.Close()
            If cn IsNot Nothing Then cn.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fills the voucher type list with autocomplete. Errors are swallowed.
    ''' </summary>
    Protected Sub GetVoucherTypes()
        Dim cn As OdbcConnection = Nothing
        Dim Dptr As OdbcDataReader = Nothing
        Try

            Try
                cb_vchType.DropDownStyle = ComboBoxStyle.DropDown
            Catch ex As Exception
            End Try

            cb_vchType.Items.Clear()
            '-------------------------------------------Get VoucherTypes---------------------------------------

            If IntPtr.Size = 4 Then
                cn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim ldger As New List(Of String)
            Dim stmt As String = "Select $Name From VoucherType"
            Dim Pcmd As New OdbcCommand(stmt)
            cn.Open()
            Pcmd.Connection = cn
            Dptr = Pcmd.ExecuteReader
            While Dptr.Read
                ldger.Add(Dptr.Item(0).ToString)
            End While
            Dim mLedger As New List(Of String)
            mLedger.AddRange(ldger.Distinct)
            For K As Integer = 0 To mLedger.Count - 1
                cb_vchType.Items.Add(mLedger(K).ToString)
                ' lst and MySource are not created in this method, so each call appends to what
                ' they already hold.
                lst.Add(mLedger(K).ToString)
            Next

            Try
                MySource.AddRange(lst.ToArray())
                cb_vchType.AutoCompleteCustomSource = MySource
                cb_vchType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_vchType.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try

            ' On an empty list this throws, the outer Catch swallows it and cn.Close is skipped,
            ' leaving disposal to the Finally block.
            cb_vchType.SelectedIndex = 0
            cn.Close()
        Catch ex As Exception
        Finally
            If Dptr IsNot Nothing Then Dptr.Close()
            If cn IsNot Nothing Then cn.Dispose()
        End Try
    End Sub
End Class
