Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the verification of every ticked box, each on its own sheet noted in ShtArrangement:
    ''' the form's own reports (Fixed Asset Analysis, related parties, the negative stock and ledger
    ''' daily break-ups) and the reports of the verification forms that stage them (Frm_NotUsed,
    ''' Frm_NegativeLedger, Frm_TopHighLowTrans ... and the MIS summaries), for the active year or the
    ''' year begun in Txt_YearBegin, each followed, where this form has one, by its Parent/PrimaryGroup step.
    ''' The ledger list sheet that the lookups read is made first and removed at the end; the index
    ''' sheet is added when asked for.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ShtArrangement.Clear()
        Dim Checks() As CheckBox = {Chk_Negativeledger, Chk_NegativeStock, Chk_Acs_Squard_year, Chk_Acs_NotUsed, Chk_Acs_Withonly_Bal,
            Chk_Acs_only_Cur_Year, Chk_InterBankTrans, Chk_SummaryofBalances, Chk_StockItemsNotUsedDuringYear, Chk_StockItemsUsedCurrentYear,
            Chk_FixedAssets, Chk_Overdue_Receivables_Sum, Chk_Overdue_Payables_Sum, Chk_HighLowTrans, Chk_PendingAdvances, Chk_RelatedParty,
            Chk_Payable, Chk_Receivables, Chk_Periodic_Payment, Chk_InterBankTrans1}
        If Not Checks.Any(Function(c) c.Checked) Then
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
            ' The staging forms take the start year for a custom period; without one they read the active year.
            Dim Custom As Boolean = Rb_Custom.Checked
            Dim Year As String = Txt_YearBegin.Text
            Dim MIS As New Frm_Audit_MISDetails
            Dim Exceptions As New Frm_Audit_Exceptions

            RunVerification(Chk_FixedAssets, AddressOf FixedAssetsDrBal)
            If RunVerification(Chk_Negativeledger, Sub()
                                                       Dim F As New Frm_NegativeLedger With {.NLYearStartYear = Year}
                                                       F.NegativeLedger()
                                                   End Sub, AddressOf Account_NegativeLedger) And Chk_NegLedgerDlyBrkUps.Checked = True Then
                ' The ledgers are the names under the header of the negative ledgers sheet.
                Dim Names As Object = Globals.ThisAddIn.Application.Sheets(Act_ShtName).UsedRange.Columns(1).Value
                If TypeOf Names Is Array Then RunDailyBreakups(AddressOf NegativeLedger_DlyBrkups, CType(Names, Array).Cast(Of Object)().Skip(1))
            End If
            RunVerification(Chk_NegativeStock, Sub()
                                                   Dim F As New Frm_NegativeStock With {.NSYearStartYear = Year}
                                                   If Custom Then F.NegativeStock1() Else F.NegativeStock()
                                               End Sub)
            If Chk_NegativeStock.Checked = True And Chk_NegStockDlyBrkUps.Checked = True Then
                ' The stock items whose closing quantity is below zero; a quantity may come with its unit, e.g. "-5 Nos".
                RunDailyBreakups(AddressOf NegativeStock_DlyBrkups, TallyNames("Select $Name, $_ClosingBalance From StockItem", Function(Row) Val(Row(1).ToString.Trim) < 0))
            End If
            RunVerification(Chk_Acs_NotUsed, Sub()
                                                 Dim F As New Frm_NotUsed With {.NotusedStartYear = Year}
                                                 If Custom Then F.NotUsed1() Else F.NotUsed()
                                             End Sub, AddressOf AccountFor3Options4Acs)
            RunVerification(Chk_Acs_Withonly_Bal, Sub()
                                                      Dim F As New Frm_OnlyBalNoTrans With {.NoTransStartYear = Year}
                                                      If Custom Then F.OnlyBalNotTrans1() Else F.OnlyBalNotTrans()
                                                  End Sub, AddressOf AccountFor3Options4Acs)
            RunVerification(Chk_Acs_Squard_year, Sub()
                                                     Dim F As New Frm_AccSquared With {.AccSquardStartYear = Year}
                                                     F.Squared1()
                                                 End Sub, AddressOf AccountFor3Options4Acs)
            RunVerification(Chk_Acs_only_Cur_Year, Sub()
                                                       Dim F As New Frm_UsedOnlyCurrentYear With {.CrtYearStartYear = Year}
                                                       If Custom Then F.UsedOnlyCurrentYear1() Else F.UsedOnlyCurrentYear()
                                                   End Sub, AddressOf AccountFor3Options4Acs)
            RunVerification(Chk_InterBankTrans, Sub() Call New Frm_TransHoliday().TransHoliday(), AddressOf Account_TransHoliday)
            RunVerification(Chk_HighLowTrans, Sub()
                                                  Dim F As New Frm_TopHighLowTrans With {.HighLowStartYear = Year}
                                                  If Custom Then F.TopHighTrans1() Else F.TopHighTrans()
                                              End Sub, AddressOf AccountForHighOptions)
            RunVerification(Chk_Periodic_Payment, Sub()
                                                      Dim F As New Frm_Periodic With {.PerYearStartYear = Year}
                                                      F.Periodic()
                                                  End Sub, AddressOf AccountForPeriodic)
            RunVerification(Chk_InterBankTrans1, Sub()
                                                     Dim F As New Frm_InterBankTrans With {.PerYearStartYear = Year}
                                                     If Custom Then F.InterbankTrans1() Else F.InterbankTrans()
                                                 End Sub)
            RunVerification(Chk_PendingAdvances, Sub()
                                                     Dim F As New Frm_PendingAdvances With {.PendAdvStartYear = Year}
                                                     If Custom Then F.PendingAdvances1() Else F.PendingAdvances()
                                                 End Sub)
            ' The overdue bills forms read the period kind from gReintFld.
            gReintFld = If(Custom, "Custom", "Active")
            RunVerification(Chk_Overdue_Receivables_Sum, Sub()
                                                             Dim F As New Frm_Overdue_Receivables With {.FAStartYear = Year}
                                                             F.Overdue_Receiables()
                                                         End Sub)
            RunVerification(Chk_Overdue_Payables_Sum, Sub()
                                                          Dim F As New Frm_Overdue_Payables With {.FAStartYear = Year}
                                                          F.Overdue_Payables()
                                                      End Sub)
            RunVerification(Chk_Receivables, AddressOf MIS.OutStandingReceiable, AddressOf AccountForNext3Options)
            RunVerification(Chk_Payable, AddressOf MIS.OutStandingPayable, AddressOf AccountForNext3Options)
            RunVerification(Chk_SummaryofBalances, AddressOf MIS.SummaryOfBalance)
            RunVerification(Chk_StockItemsNotUsedDuringYear, AddressOf Exceptions.StockItemsNotUsed)
            RunVerification(Chk_StockItemsUsedCurrentYear, AddressOf Exceptions.StockItemsUsedOnlyCurrentYear)
            RunVerification(Chk_RelatedParty, Sub()
                                                  Chk_SelectLedger.Items.Clear()
                                                  For Each Party In TallyNames("Select $Name From Ledger Where $IsRelatedParty = 'Yes'", Function(Row) True)
                                                      Chk_SelectLedger.Items.Add(Party, True)
                                                  Next
                                                  RelatedPartyWithLedgerName()
                                              End Sub)

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1).Delete()
            Catch ex As Exception
            End Try
            ShowReportsMade(ShtArrangement, Chk_IndexSheet.Checked, "Successfully Imported the Verification Reports.")
        Catch ex As Exception
            EndProgressBar()
        End Try
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' One ticked verification of Btn_OK_Click: its report and, when that made its sheet
    ''' (Act_ShtName) with records, the step that adds the ledgers' parent and primary group to it.
    ''' True when the report made its sheet.
    ''' </summary>
    Private Function RunVerification(ByVal Check As CheckBox, ByVal Report As Action, Optional ByVal Groups As Action = Nothing) As Boolean
        If Check.Checked = False Then Return False
        WINCER_PF.processThread.Show("Loading " & Check.Text & "...Please Wait")
        Dim Made As Boolean = False
        Try
            Dim Before As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Report()
            Act_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Made = Act_ShtName <> Before
            If Made Then ShtArrangement.Add(Act_ShtName)
            If Made AndAlso Groups IsNot Nothing AndAlso CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value) <> "No Records Found" Then Groups()
        Catch ex As Exception
        End Try
        EndProgressBar()
        Return Made
    End Function

    ''' <summary>The daily break-up of each named stock item or ledger, each on its own sheet.</summary>
    Private Sub RunDailyBreakups(ByVal Breakup As Action, ByVal Names As IEnumerable)
        For Each Item In Names
            If Item Is Nothing Then Continue For
            Selected_StockItem = CStr(Item)
            WINCER_PF.processThread.Show("Extracting """ & Selected_StockItem & """ Daily BreakUp Transactions...Please wait.")
            Try
                Breakup()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Catch ex As Exception
            End Try
            EndProgressBar()
        Next
    End Sub

    ''' <summary>The names (first column) of the rows of an ODBC query that Taken accepts.</summary>
    Private Function TallyNames(ByVal Query As String, ByVal Taken As Func(Of System.Data.DataRow, Boolean)) As List(Of String)
        Dim Items As New List(Of String)
        Try
            For Each Row As System.Data.DataRow In TallyQuery(Query).Rows
                If Taken(Row) Then Items.Add(Row(0).ToString)
            Next
        Catch ex As Exception
        End Try
        Return Items
    End Function

End Class
