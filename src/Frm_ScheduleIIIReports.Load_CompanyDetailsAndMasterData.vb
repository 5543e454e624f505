' Reads the company's name, address lines, email, state, PIN code and country through an ODBC
' query and writes them into the open workbook. The connection is chosen by process bitness, then
' opened, filled into a DataTable and closed before any sheet is touched. The values go to the
' "Company Details" sheet and, unless the selected template is "Format 3", to "MasterData". A read
' failure shows a message and stops. A failed write to the first sheet shows a message but still
' lets the MasterData stage run.
Imports System.Data.Odbc
Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

    Private Sub Load_CompanyDetailsAndMasterData()
        Dim str_CompanyName, str_CompanyAddress, str_CompanyAddress1, str_CompanyAddress2, str_CompanyAddress3 As String
        Dim str_CompanyAddress_Declaration, Str_Company_PinCode, Str_Company_StateName, Str_Company_CountryName As String
        Dim str_CompanyEmail As String
        Try
            ' If IntPtr.Size is neither 4 nor 8, this connection keeps no connection string, so
            ' Open below throws and the outer Catch reports it.
            Dim objodbccon2 As New OdbcConnection
            Dim dt As New DataTable
            Try
                ' A 32-bit process gets the first data source name and a 64-bit process gets the
                ' second.
                If IntPtr.Size = 4 Then
                    objodbccon2 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    objodbccon2 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim strsql As String = ""
            strsql = "Select $Name, $_Address1, $_Address2, $_Address3, $EMail, $StateName, $PINCode, $CountryName From Company"
            objodbccon2.Open()

            Dim objodbcda As New OdbcDataAdapter(strsql, objodbccon2)
            Try
                objodbcda.Fill(dt)
            Finally
                ' Closing in Finally releases the connection even when Fill throws.
                objodbccon2.Close()
            End Try
            ' With several rows the last one wins; with none, every string stays Nothing and the
            ' cells receive empty values.
            For Each dr As DataRow In dt.Rows
                str_CompanyName = dr(0).ToString
                ' Empty parts still keep their commas, so "A", "B" and "" give "A,B,".
                str_CompanyAddress = dr(1).ToString & "," & dr(2).ToString & "," & dr(3).ToString
                str_CompanyAddress1 = dr(1).ToString
                str_CompanyAddress2 = dr(2).ToString
                str_CompanyAddress3 = dr(3).ToString
                str_CompanyEmail = dr(4).ToString
                Str_Company_StateName = dr(5).ToString
                Str_Company_PinCode = dr(6).ToString
                Str_Company_CountryName = dr(7).ToString
                str_CompanyAddress_Declaration = ""
            Next
        Catch ex As Exception
            MessageBox.Show("Company details could not be read: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Leaving here skips both sheet stages, so no half-read data is written.
            Exit Sub
        End Try
        ' This block has its own Try, so a failed sheet write is handled separately.
        Try
            With Globals.ThisAddIn.Application
                ' Selecting first makes ActiveSheet refer to this sheet for the writes below.
                Call .Sheets("Company Details").Select

                .ActiveSheet.Range("B1").Value = str_CompanyName
                .ActiveSheet.Range("B2").Value = str_CompanyAddress
                .ActiveSheet.Range("B3").Value = Str_Company_PinCode
                .ActiveSheet.Range("B4").Value = str_CompanyEmail
                .ActiveSheet.Range("B5").Value = Str_Company_StateName
                .ActiveSheet.Range("B6").Value = Str_Company_CountryName
                .ActiveSheet.Range("B7").Value = str_CompanyAddress_Declaration

                Call .ActiveSheet.Range("A1").Select
            End With
        Catch ex As Exception
            MessageBox.Show("Company details could not be written: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Try
            ' Any error in this stage, including having no template selected, ends it without a
            ' message.
            If Cbo_SelectTemplates.SelectedItem.ToString = "Format 3" Then
            Else
                With Globals.ThisAddIn.Application
                    Call .Sheets("MasterData").Select
                    .ActiveSheet.Range("D4").Value = str_CompanyAddress1
                    .ActiveSheet.Range("D5").Value = str_CompanyAddress2
                    .ActiveSheet.Range("D6").Value = str_CompanyAddress3
                    ' A state "X" and PIN "100" give "X - 100".
                    .ActiveSheet.Range("D7").Value = Str_Company_StateName & " - " & Str_Company_PinCode
                    .ActiveSheet.Range("D9").Value = CurrentFinancialYear
                    Call .ActiveSheet.Range("A1").Select
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
