' On load, the form reads the current financial year's start and end from a local ODBC data source
' on port 9000 and puts them into the two voucher date pickers. Two radio buttons show or hide the
' custom voucher group. The buttons close the form, open a help topic or show a tip dialog.
' Helpers write an XML string to a fixed file with its UDF tag lines removed, and release a COM
' object and then force a garbage collection.
Imports System.Data.Odbc
Imports System.IO

Partial Public Class Frm_DebtorFollowUp
    Inherits System.Windows.Forms.Form

#Region "BUTTON EVENTS"

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' Screen updating and alerts on the host application are switched back on after the form
        ' is closed.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Exit Sub
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' If the help file can't be opened, the error is swallowed and the button does
            ' nothing.
            System.Windows.Forms.Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "DebtorFollow-Up.html")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click

        Dim frm As New Frm_TCAAT_TipOftheDay
        frm.ShowDialog()
        frm.Dispose()
    End Sub


#End Region

#Region "METHODS FORM LOAD"

    Private Sub Frm_DebtorFollowUp_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Any failure here, such as an unreachable data source or an unparsable date, is
            ' swallowed, and the date pickers keep their default values.
            ReadCompanyFinActiveYear()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_TallyGateway_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway_Vch.CheckedChanged
        If Rb_TallyGateway_Vch.Checked = True Then
            ' Unchecking also raises this event, but it does nothing then; the other radio
            ' button's handler sets the visibility.
            Grp_CustomVch.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom_Vch.CheckedChanged
        If Rb_Custom_Vch.Checked = True Then
            Grp_CustomVch.Visible = True
        End If
    End Sub

#Region "PICK UP YEARLY DATE FROM TALLY"
    Private Sub ReadCompanyFinActiveYear()
        Dim FrmDate As String = Nothing
        Dim ToDate As String = Nothing

        Dim companyConnection As System.Data.Odbc.OdbcConnection = New System.Data.Odbc.OdbcConnection()
        Dim tableNonFixed1 As New System.Data.DataTable()
        ' The DSN name is chosen by process bitness, since IntPtr.Size is 4 in a 32-bit process
        ' and 8 in a 64-bit one.
        If IntPtr.Size = 4 Then
            Try
                companyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            Catch ex As Exception

            End Try
        ElseIf IntPtr.Size = 8 Then
            Try
                companyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            Catch ex As Exception

            End Try
        End If

        Dim qrynonfixed1 As String = ""
        qrynonfixed1 = "Select $_ThisYearBeg, $_ThisYearEnd From StatCompanyOperations"

        companyConnection.Open()
        Dim adp As OdbcDataAdapter
        adp = New OdbcDataAdapter(qrynonfixed1, companyConnection)
        adp.Fill(tableNonFixed1)
        companyConnection.Close()
        Dim row As DataRow
        ' If several rows return, the last row's values are kept; if none return, both stay
        ' Nothing.
        For Each row In tableNonFixed1.Rows
            FrmDate = CStr(row(0))
            ToDate = CStr(row(1))
        Next

        ' If the text can't be read as a date it is left unchanged, and the reading below takes it
        ' only if it is already written day-first (dd-MM-yyyy).
        Try
            FrmDate = Format(CDate(FrmDate), "dd-MM-yyyy")
        Catch ex As Exception
        End Try
        Try
            ToDate = Format(CDate(ToDate), "dd-MM-yyyy")
        Catch ex As Exception
        End Try

        ' ParseExact throws on text not in dd-MM-yyyy form, and that exception reaches the catch
        ' in the Load handler.
        Dtp_StartDate_Vch.Value = Date.ParseExact(FrmDate, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture)
        Dtp_EndDate_Vch.Value = Date.ParseExact(ToDate, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture)

    End Sub
#End Region

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' Because obj is passed ByVal, this clears only the local copy and not the caller's
            ' reference.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' This runs in Finally, so a collection is forced whether or not the release
            ' succeeded.
            GC.Collect()
        End Try
    End Sub


#Region "METHODS USED IN THIS FORM"

    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' A failed delete is ignored, because WriteAllLines below overwrites the file
                ' anyway.
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' The split on vbCrLf is listed first, so a CRLF pair counts as one break instead of
            ' leaving an empty entry between CR and LF.
            Dim words As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim listA As New List(Of String)(words)
            ' The loop walks backwards so that RemoveAt shifts only items already checked;
            ' removing index 3 moves index 4, which was already visited, down to 3.
            For ctr = listA.Count - 1 To 0 Step -1
                ' Remove unwanted items.
                If listA(ctr).Contains("<UDF:") Or listA(ctr).Contains("</UDF:") Then
                    listA.RemoveAt(ctr)
                End If
            Next
            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", listA)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#End Region

End Class
