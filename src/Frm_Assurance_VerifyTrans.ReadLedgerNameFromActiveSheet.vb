' Saves the active Excel workbook, then reads the Name column of the active sheet through an ACE
' OLE DB query and adds one checklist item per row. The save comes first because the query reads
' the file on disk, so unsaved edits would otherwise be missed.
Imports System.Data.OleDb
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private Sub ReadLedgerNameFromActiveSheet()
        ' Turning alerts off lets Save run without prompting the user.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Chk_ListOfLedgers.Items.Clear()
        GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        Dim Sh As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Dim oledbcon As OleDbCommand = Nothing
            Dim oledbAdapt As OleDbDataAdapter = Nothing
            Dim ds As DataSet = New DataSet
            Dim dt As DataTable = New DataTable

            ' HDR=YES treats the first sheet row as column headers, so [Name] matches a header
            ' cell's text.
            Using oledbConn As OleDbConnection = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & GlobalVariable1.s & ";Extended Properties=" & ControlChars.Quote & "Excel 12.0;HDR=YES;" & ControlChars.Quote)
            oledbConn.Open()
            ' Appending "$" to the sheet name addresses the whole worksheet as a table.
            Dim sql As String = ("Select [Name] From [" & Sh & "$]")
            oledbcon = New OleDbCommand(sql, oledbConn)
            oledbAdapt = New OleDbDataAdapter(oledbcon)
            oledbAdapt.Fill(ds)
            dt = ds.Tables(0)
            oledbcon.Cancel()
            oledbConn.Close()
            For Each rw As DataRow In dt.Rows
                Chk_ListOfLedgers.Items.Add(rw(0))
            Next
            End Using

        Catch ex As Exception
            ' Any failure, such as a sheet without a Name header, shows its message here and
            ' leaves the list cleared or partly filled.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
