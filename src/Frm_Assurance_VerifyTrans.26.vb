Imports System.Data.Odbc

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the ticked verifications the form has report code for, each on its own sheet noted in
    ''' ShtArrangement: Fixed Asset Analysis (FixedAssetsDrBal) and, for Negative Stock with its
    ''' daily break-up, the break-up of every stock item whose closing quantity is below zero
    ''' (NegativeStock_DlyBrkups). The ledger list sheet that the lookups read is made first and
    ''' removed at the end; the index sheet is added when asked for.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ShtArrangement.Clear()
        If Not (Chk_FixedAssets.Checked Or Chk_NegativeStock.Checked) Then
            MessageBox.Show("Please select at least any one to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Rb_Custom.Checked = True AndAlso Trim(Txt_YearBegin.Text) = "" Then
            ErrorProvider1.SetError(Txt_YearBegin, "Enter Fin. Year Beginning")
            Exit Sub
        End If
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            If IsNumeric(Txt_YearBegin.Text) Then
                gReMinVal = Txt_YearBegin.Text
                gReMaxVal = CInt(gReMinVal) + 1
            End If
            STartProgressBar()
            ListOfLedgers()

            If Chk_FixedAssets.Checked = True Then
                WINCER_PF.processThread.Show("Loading Fixed Asset Analysis...Please Wait")
                Try
                    FixedAssetsDrBal()
                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                Catch ex As Exception
                End Try
                EndProgressBar()
            End If

            If Chk_NegativeStock.Checked = True And Chk_NegStockDlyBrkUps.Checked = True Then
                For Each Item As String In NegativeStockItems()
                    Selected_StockItem = Item
                    WINCER_PF.processThread.Show("Extracting """ & Item & """ Daily BreakUp Transactions...Please wait.")
                    Try
                        NegativeStock_DlyBrkups()
                        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                    Catch ex As Exception
                    End Try
                    EndProgressBar()
                Next
            End If

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1).Delete()
            Catch ex As Exception
            End Try
            Try
                If ShtArrangement.Count > 0 Then
                    Globals.ThisAddIn.Application.Sheets(ShtArrangement(0).ToString).Activate()
                    If Chk_IndexSheet.Checked = True Then IndexSheet()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            If ShtArrangement.Count > 0 Then
                MessageBox.Show("Successfully Imported the Verification Reports.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>The stock items whose closing quantity is below zero, from the StockItem collection.</summary>
    Private Function NegativeStockItems() As List(Of String)
        Dim Items As New List(Of String)
        Try
            Dim Con As OdbcConnection
            If IntPtr.Size = 4 Then
                Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            Else
                Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim Dt As New System.Data.DataTable
            Con.Open()
            Dim Adapter As New OdbcDataAdapter("Select $Name, $_ClosingBalance From StockItem", Con)
            Adapter.Fill(Dt)
            Con.Close()
            For Each Row As System.Data.DataRow In Dt.Rows
                ' A quantity may come with its unit, e.g. "-5 Nos"; Val reads the number.
                If Val(Row(1).ToString.Trim) < 0 Then Items.Add(Row(0).ToString)
            Next
        Catch ex As Exception
        End Try
        Return Items
    End Function

End Class
