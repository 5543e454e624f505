Imports T_CAAT.GlobalVariable1
Imports System.Math
Imports System.Drawing.Imaging
Imports System
Imports System.IO.Path
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading.Thread
Imports System.Drawing.Drawing2D
Imports System.Diagnostics.Process

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the export chosen by the selected tab: "Input" builds the basic register and
    ''' "MonthWise" builds one sheet per chosen month. Alerts and screen updating stay off until the
    ''' end of this method.
    ''' </summary>
    Private Sub Code4Vouchers()
        ' With alerts off, the sheet move and the SaveAs below raise no prompts, so an existing
        ' file at the target path is overwritten without asking.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False


        If TabControl1.SelectedTab.Name = "Input" Then
            PurchaseBasic()
        ElseIf TabControl1.SelectedTab.Name = "MonthWise" Then
            ' The move step indexes this list from 0, so it must hold only the sheet names made in
            ' this run.
            Ary_SelectedMonthNames.Clear()
            Try
                ' The loop below reads Ary_Vch_MonthList, Mon_Year, MonEndYear and the save
                ' settings after this dialog closes. Any exception from the dialog is swallowed,
                ' and the loop then uses whatever values those already hold.
                Dim objfrm5 As New Frm_VouchersMonthly
                objfrm5.ShowDialog()
            Catch ex As Exception

            End Try
            Try
                ' April to December take Mon_Year and January to March take MonEndYear, so one
                ' financial year runs from April to March. For example, with Mon_Year 2023 and
                ' MonEndYear 2024, April gives "01/04/2023" to "30/04/2023" and January gives
                ' "01/01/2024" to "31/01/2024". Dates are built as dd/MM/yyyy strings.
                For i = 0 To Ary_Vch_MonthList.Count - 1
                    MonthName = Ary_Vch_MonthList.Item(i).ToString
                    If MonthName = "AllVch_April" Then
                        Month_StartDate = "01/04/" & Mon_Year & ""
                        Month_EndDate = "30/04/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_May" Then
                        Month_StartDate = "01/05/" & Mon_Year & ""
                        Month_EndDate = "31/05/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_June" Then
                        Month_StartDate = "01/06/" & Mon_Year & ""
                        Month_EndDate = "30/06/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_July" Then
                        Month_StartDate = "01/07/" & Mon_Year & ""
                        Month_EndDate = "31/07/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_August" Then
                        Month_StartDate = "01/08/" & Mon_Year & ""
                        Month_EndDate = "31/08/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_September" Then
                        Month_StartDate = "01/09/" & Mon_Year & ""
                        Month_EndDate = "30/09/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_October" Then
                        Month_StartDate = "01/10/" & Mon_Year & ""
                        Month_EndDate = "31/10/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_November" Then
                        Month_StartDate = "01/11/" & Mon_Year & ""
                        Month_EndDate = "30/11/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_December" Then
                        Month_StartDate = "01/12/" & Mon_Year & ""
                        Month_EndDate = "31/12/" & Mon_Year & ""

                    ElseIf MonthName = "AllVch_January" Then
                        Month_StartDate = "01/01/" & MonEndYear & ""
                        Month_EndDate = "31/01/" & MonEndYear & ""

                    ElseIf MonthName = "AllVch_February" Then
                        Dim febDays As String = "28"
                        ' This is the Gregorian leap rule. For example, 2024 gives 29, 2100 gives
                        ' 28 and 2000 gives 29.
                        If Val(MonEndYear) Mod 4 = 0 AndAlso (Val(MonEndYear) Mod 100 <> 0 OrElse Val(MonEndYear) Mod 400 = 0) Then febDays = "29"
                        Month_StartDate = "01/02/" & MonEndYear & ""
                        Month_EndDate = febDays & "/02/" & MonEndYear & ""

                    ElseIf MonthName = "AllVch_March" Then
                        Month_StartDate = "01/03/" & MonEndYear & ""
                        Month_EndDate = "31/03/" & MonEndYear & ""
                    End If
                    ' With no ledger checked, the whole month is exported. Otherwise the month is
                    ' limited to the checked ledgers.
                    If Chk_SelectLedger1.CheckedItems.Count = 0 Then
                        PurchaseVouchers_MonthlyReports()
                    Else
                        PurchaseVouchers_MonthlyLedgerWise()
                    End If
                Next
            Catch ex As Exception
            End Try
            ' The flag is compared as the text "True", not as a Boolean.
            If Vch_WrkbkSaveLocationStatus = "True" Then
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim score As Integer = 0
                ' The case is chosen by Ary_Vch_MonthList.Count, but the names come from
                ' Ary_SelectedMonthNames, so that list needs at least as many entries. A count of
                ' 0 or above 12 matches no case, nothing is moved, and the SaveAs below saves
                ' whichever workbook is active.
                score = Ary_Vch_MonthList.Count
                Select Case score
                    Case 1
                        ' The first call selects the sheets as one group and the second makes the
                        ' first one active. Move with no destination then copies the group into a
                        ' new workbook, which becomes the active workbook.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0)}).Move()
                    Case 2
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1)}).Move()
                    Case 3
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2)}).Move()

                    Case 4
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3)}).Move()
                    Case 5
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4)}).Move()
                    Case 6
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5)}).Move()
                    Case 7
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6)}).Move()
                    Case 8
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7)}).Move()
                    Case 9
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8)}).Move()
                    Case 10
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9)}).Move()
                    Case 11
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9), Ary_SelectedMonthNames(10)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9), Ary_SelectedMonthNames(10)}).Move()
                    Case 12
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9), Ary_SelectedMonthNames(10), Ary_SelectedMonthNames(11)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1), Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3), Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5), Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7), Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9), Ary_SelectedMonthNames(10), Ary_SelectedMonthNames(11)}).Move()
                End Select
                ChDir(Vch_WrkbkSaveLocation)
                ' Because of the Move above, this saves the new workbook and leaves the source
                ' workbook unsaved. xlOpenXMLWorkbook matches the .xlsx extension added here.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(Vch_WrkbkSaveLocation & "\" & Vch_WrkbkName & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook)
            End If
        End If

        EndProgressBar()
        Me.Close()
        ' Alerts and screen updating are restored on both tab paths, but an exception that escapes
        ' before this point leaves them off.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


End Class
