Imports Microsoft.Office.Interop

Partial Public Class Frm_GroupConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One sheet per ticked box: "All Group Config" lists every group, and each Yes or No box of a
    ''' setting lists the groups whose setting has that value, with the group's configuration (or
    ''' the fields chosen under Display Fields). The settings are the form's group boxes.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Box code on the form, Groups field, sheet name part.
        Dim Settings As String(,) = {{"IBWO", "$IsBillWiseOn", "IsBillWiseOn"}, {"HBW", "$_HasBillwise", "HasBillwise"},
                                     {"ICCO", "$IsCostCentresOn", "IsCostCentresOn"}, {"HCC", "$_HasCostCentres", "HasCostCentres"},
                                     {"ISL", "$IsSubLedger", "IsSubLedger"}, {"IReser", "$_IsReserved", "IsReserved"},
                                     {"IR", "$IsRevenue", "IsRevenue"}, {"AGP", "$AffectsGrossProfit", "AffectsGrossProfit"},
                                     {"IDP", "$IsDeemedPositive", "IsDeemedPositive"}, {"TNB", "$TrackNegativeBalances", "TrackNegativeBalances"}}
        Dim SheetsMade As Integer = 0
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            STartProgressBar()
            If Chk_AllGroupConfig.Checked = True Then
                If GroupConfig_ToSheet(Nothing, Nothing, "GC_All_GroupConfig") = False Then Exit Sub
                SheetsMade += 1
            End If
            For i As Integer = 0 To Settings.GetUpperBound(0)
                For Each Choice As String In {"Yes", "No"}
                    Dim Box As CheckBox = CType(Me.Controls.Find("Chk_" & Settings(i, 0) & "_" & Choice, True)(0), CheckBox)
                    If Box.Checked = False Then Continue For
                    ' The setting's value is passed as a parameter of the query.
                    If GroupConfig_ToSheet(Settings(i, 1) & " = ?", Choice, "GC_" & Settings(i, 2) & "_" & Choice) = False Then Exit Sub
                    SheetsMade += 1
                Next
            Next
            If SheetsMade = 0 Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Please select at least one option.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Chk_IndexSheet.Checked = True Then
                Try
                    IndexSheet()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            WINCER_PF.processThread.Close()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        If SheetsMade > 0 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the groups meeting Condition (every group when Nothing, else one test whose "?" takes
    ''' Value) from the accounting system's ODBC source onto a new sheet, with the columns of
    ''' Frm_MasterInfo's Group Config. Returns False when the accounting system cannot be reached.
    ''' </summary>
    Private Function GroupConfig_ToSheet(Condition As String, Value As String, SheetName As String) As Boolean
        Dim includedflds As String = Nothing
        Dim ByDefault As Boolean = (Rb_Display_Flds.Checked = False Or TCAAT_DisplayFldList.Count = 0)
        If ByDefault = True Then
            includedflds = "$Name,$Parent,$_PrimaryGroup,$IsBillWiseOn,$IsCostCentresOn,$IsSubLedger,$IsRevenue,$AffectsGrossProfit,$IsDeemedPositive,$TrackNegativeBalances,$_IsReserved,$_HasBillwise,$_HasCostCentres,$$Alias"
        Else
            includedflds = String.Join(",", TCAAT_DisplayFldList.Cast(Of Object).Select(Function(f) f.ToString))
        End If
        WINCER_PF.processThread.Show("Loading Group Config Results...Please Wait")
        GFName = "Group Config"
        If Not QueryMaster_ToNewSheet("Select " & includedflds & " from Groups" & If(Condition = Nothing, "", " where " & Condition),
                                      If(Condition = Nothing, {}, {CObj(Value)}), SheetName) Then Return False

        Try
            ' Strips "$" from the field names in row 1, so "$$Alias" becomes "Alias".
            Globals.ThisAddIn.Application.ActiveSheet.Rows(1).Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            If ByDefault = True Then
                Dim Headers As String() = {"Name", "Parent", "Primary Group", "Is Bill-Wise On", "Is Cost Centres On", "Is Sub-Ledger", "Is Revenue", "Affects Gross Profit", "Is Deemed Positive", "Track Negative Balances", "Is Reserved", "Has Bill-wise", "Has Cost Centres", "Alias"}
                For iCol As Integer = 0 To Headers.Length - 1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iCol + 1).Value = Headers(iCol)
                Next
                ' Settings that come back as logical numbers read Yes or No, as on the Master Info
                ' sheet: D to M hold the ten settings.
                For Each Pair As String() In {New String() {"1", "Yes"}, New String() {"-1", "Yes"}, New String() {"0", "No"}}
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2:M1048576").Replace(What:=Pair(0), Replacement:=Pair(1), LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Next
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True

        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing Then
            Globals.ThisAddIn.Application.ActiveSheet.Cells.ClearContents()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
        Else
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try
        End If
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Try
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        'TCAAT Activity log code
        Try
            EmptyAuditLogVariables()
            GetCompanyName()
            GFName = "Group Config"
            ALgReActualFuncName = "Group Config"
            ALgReFirstFld = gReFirstFld
            ALgReCondtoDisp = If(Condition = Nothing, "All Groups", Condition.Replace("?", "'" & Value & "'"))
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ALgReintFld = "Group Config"
            TCAAT_AddTo_Table(1)
        Catch ex As Exception
        End Try
        Return True
    End Function

End Class
