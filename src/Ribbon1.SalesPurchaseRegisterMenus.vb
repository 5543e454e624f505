' Six Excel ribbon click handlers open the sales and purchase register, ledger and all-orders
' dialogs, and they all follow one sequence. Each handler raises a mode flag chosen by the clicked
' button's Id and sets the shared GFName. It then runs GlobalVariable1.TallyCrush and stops early
' when CrushTally is "Yes"; otherwise it saves a never-saved active workbook into the user's
' temporary folder and shows its form modally. After the form closes or an exception is swallowed,
' the handler clears the flags it resets, turns screen updating and alerts back on, and queues an
' Add_MixPanel call on a background task. Because the flags and GFName are shared state, they keep
' their values for the whole time the dialog is open.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb
Imports WINCER_PF
Imports Microsoft.Office.Interop
Imports System.Net.NetworkInformation
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Drawing.Imaging

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' One handler serves several buttons. Btn.Id chooses which of three mode flags to raise, and
    ''' an Id that matches none of them raises no flag.
    ''' </summary>
    Private Sub Mnu_SalesRegisters_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_SalesRegisters.Click
        Dim Btn As RibbonButton = TryCast(sender, RibbonButton)
        If Btn.Id = "Mnu_SalesRegisters_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf Btn.Id = "Mnu_SalesRegisters_GSTCAAT" Then
            GSTCAAT_SelectState = True
        ElseIf Btn.Id = "Mnu_TA_SalesRegister" Then
            TCAAT_Audit_SelectState = True
        End If
        ' GFName is set before the Try, so it already holds this value when TallyCrush runs and
        ' while the dialog is open.
        GFName = "Sales Registers"

        Try
            ' TallyCrush reports through the shared CrushTally value. When that value is "Yes",
            ' Exit Try jumps past the save and the dialog straight to the cleanup after End Try,
            ' so the flags are still reset.
            GlobalVariable1.TallyCrush()
            If CrushTally = "Yes" Then
                Exit Try
            End If

            ' The save has its own Try, so a failed SaveAs, such as one into a folder that does
            ' not exist, is swallowed and the dialog still opens.
            Try
                ' Alerts are turned off so SaveAs does not stop for an Excel prompt. They are
                ' turned back on only after the outer Try.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim workbookPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' An unsaved workbook's FullName is just its name, such as "Book1", with no
                ' backslash or forward slash. So only a workbook that has never been saved is written to disk; a
                ' saved one is left where it is.
                If Not (workbookPath.Contains("\") Or workbookPath.Contains("/")) Then
                    Dim xlname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    ' Date and time down to the millisecond are appended so names do not clash in
                    ' the temporary folder. For example, "Book1" on 5 Jan 2024 at 14:42:05.317
                    ' becomes "Book1_20240105_144205_317", saved as "Book1_20240105_144205_317.xlsx".
                    Dim xlname_1 As String = xlname & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    ' The skipped arguments leave the password options at their defaults,
                    ' CreateBackup is False, and xlOpenXMLWorkbook matches the .xlsx extension.
                    ' After this save, FullName contains a backslash, so a later click leaves the
                    ' workbook where it is instead of saving another copy.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & xlname_1 & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, , , , False, XlSaveAsAccessMode.xlNoChange)
                End If
            Catch ex As Exception
            End Try
            ' ShowDialog is modal, so the handler waits here and the cleanup below runs only after
            ' the form closes.
            Dim obj As New Frm_SalesReg_Basic
            obj.ShowDialog()

        Catch ex As Exception

        End Try
        ' These resets sit after the outer Try, so they run whether the dialog ran, TallyCrush
        ' stopped it, or an exception was swallowed. The next click therefore starts without these
        ' flags left raised.
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        ' Screen updating and alerts are set back on whatever happened inside the Try, including
        ' when a step failed partway.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            ' Task.Run queues the call without waiting, so the ribbon returns at once. This Try
            ' covers only starting the task, not errors raised inside Add_MixPanel. The labels are
            ' read when the task runs, and the first argument gets a "Sales - " prefix, so a menu
            ' label "Registers" becomes "Sales - Registers".
            Task.Run(Function() Add_MixPanel("Sales - " & Mnu_TCAAT_SalesRegisters.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Besides a mode flag, this handler raises TCAAT_SalesRegisterLedgers, a string flag that
    ''' holds "True" or "False" rather than a Boolean. Its third Id sets TCAAT_SelectState instead
    ''' of the audit flag.
    ''' </summary>
    Private Sub Mnu_SalesRegisterLedgers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_SalesLedgers.Click
        Dim Btn As RibbonButton = TryCast(sender, RibbonButton)
        If Btn.Id = "Mnu_GC_SalesRegisterLedgers" Then
            GSTCAAT_SelectState = True
        ElseIf Btn.Id = "Mnu_TCP_SalesLedgers" Then
            TCAAT_Pro_SelectState = True
        ElseIf Btn.Id = "Mnu_SalesRegisterLedgers" Then
            TCAAT_SelectState = True
        End If
        GFName = "Sales Ledgers"
        ' The ledger flag is set before TallyCrush and the dialog, so it reads "True" only while
        ' they run.
        TCAAT_SalesRegisterLedgers = "True"
        Try
            GlobalVariable1.TallyCrush()
            If CrushTally = "Yes" Then
                Exit Try
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim workbookPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If Not (workbookPath.Contains("\") Or workbookPath.Contains("/")) Then
                    Dim xlname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Dim xlname_1 As String = xlname & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & xlname_1 & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, , , , False, XlSaveAsAccessMode.xlNoChange)
                End If
            Catch ex As Exception
            End Try
            ' Frm_LedgerVoucherFinal is also opened by the purchase ledgers handler. Here it opens
            ' with GFName "Sales Ledgers" and TCAAT_SalesRegisterLedgers "True".
            Dim obj As New Frm_LedgerVoucherFinal
            obj.ShowDialog()
        Catch ex As Exception
            ' The flag is set back in the Catch and again after End Try, so it is "False" on every
            ' path that reaches the end of the method.
            TCAAT_SalesRegisterLedgers = "False"
        End Try
        TCAAT_SalesRegisterLedgers = "False"
        TCAAT_Pro_SelectState = False
        TCAAT_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            ' The label sent here is the ledgers menu's own label, still under the "Sales - "
            ' prefix.
            Task.Run(Function() Add_MixPanel("Sales - " & Mnu_TCAAT_SalesLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' All-orders handlers recognise only two Ids, so they never raise the audit flag or
    ''' TCAAT_SelectState. Any other Id leaves every flag unchanged.
    ''' </summary>
    Private Sub Mnu_SalesReg_AllOrders_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_SalesAllOrders.Click
        Dim Btn As RibbonButton = TryCast(sender, RibbonButton)
        If Btn.Id = "Mnu_SalesReg_AllOrders_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf Btn.Id = "Mnu_SalesReg_AllOrders_GSTCAAT" Then
            GSTCAAT_SelectState = True
        End If
        ' This GFName tells the all-orders case apart from "Sales Registers", even though the
        ' save-and-show sequence is the same.
        GFName = "Sales - All Orders"
        Try
            GlobalVariable1.TallyCrush()
            If CrushTally = "Yes" Then
                Exit Try
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim workbookPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If Not (workbookPath.Contains("\") Or workbookPath.Contains("/")) Then
                    Dim xlname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Dim xlname_1 As String = xlname & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & xlname_1 & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, , , , False, XlSaveAsAccessMode.xlNoChange)
                End If
            Catch ex As Exception
            End Try
            ' The all-orders form opens only after the temporary save, so the active workbook
            ' already has a path on disk.
            Dim obj As New Frm_SalesRegisters_AllOrders
            obj.ShowDialog()
        Catch ex As Exception

        End Try
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() Add_MixPanel("Sales - " & Mnu_TCAAT_SalesAllOrders.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This handler matches the sales register handler but uses the purchase Ids, GFName "Purchase
    ''' Registers" and Frm_PurchaseRegisters.
    ''' </summary>
    Private Sub Mnu_PurchaseRegisters_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_PurchaseRegisters.Click
        Dim Btn As RibbonButton = TryCast(sender, RibbonButton)
        If Btn.Id = "Mnu_PurchaseRegisters_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf Btn.Id = "Mnu_PurchaseRegisters_GSTCAAT" Then
            GSTCAAT_SelectState = True
        ElseIf Btn.Id = "Mnu_TA_PurchaseRegisters" Then
            TCAAT_Audit_SelectState = True
        End If
        GFName = "Purchase Registers"
        Try
            GlobalVariable1.TallyCrush()
            If CrushTally = "Yes" Then
                Exit Try
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim workbookPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If Not (workbookPath.Contains("\") Or workbookPath.Contains("/")) Then
                    Dim xlname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Dim xlname_1 As String = xlname & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & xlname_1 & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, , , , False, XlSaveAsAccessMode.xlNoChange)
                End If
            Catch ex As Exception
            End Try
            Dim obj As New Frm_PurchaseRegisters
            obj.ShowDialog()
        Catch ex As Exception

        End Try
        ' All three flags this handler can raise are cleared here, after the dialog closes.
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            ' The "Purchase - " prefix keeps these events apart from the sales ones that share the
            ' same group and menu labels.
            Task.Run(Function() Add_MixPanel("Purchase - " & Mnu_TCAAT_PurchaseRegisters.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This is the purchase counterpart of the sales ledgers handler. It opens the same ledger
    ''' form, with TCAAT_PurchaseRegisterLedgers raised instead of the sales flag.
    ''' </summary>
    Private Sub Mnu_PurchaseRegisterLedgers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_PurchaseLedgers.Click
        Dim Btn As RibbonButton = TryCast(sender, RibbonButton)
        If Btn.Id = "Mnu_GC_PurchaseRegisterLedgers" Then
            GSTCAAT_SelectState = True
        ElseIf Btn.Id = "Mnu_TCP_PurchaseLedgers" Then
            TCAAT_Pro_SelectState = True
        ElseIf Btn.Id = "Mnu_PurchaseRegisterLedgers" Then
            TCAAT_SelectState = True
        End If
        GFName = "Purchase Ledgers"

        ' Like the sales ledger flag, this string reads "True" only while TallyCrush and the
        ' dialog run.
        TCAAT_PurchaseRegisterLedgers = "True"
        Try
            GlobalVariable1.TallyCrush()
            If CrushTally = "Yes" Then
                Exit Try
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim workbookPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If Not (workbookPath.Contains("\") Or workbookPath.Contains("/")) Then
                    Dim xlname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Dim xlname_1 As String = xlname & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & xlname_1 & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, , , , False, XlSaveAsAccessMode.xlNoChange)
                End If
            Catch ex As Exception
            End Try
            Dim obj As New Frm_LedgerVoucherFinal
            obj.ShowDialog()
        Catch ex As Exception
            ' Resetting the flag in the Catch and again after End Try leaves it "False" whichever
            ' way the Try ends.
            TCAAT_PurchaseRegisterLedgers = "False"
        End Try
        TCAAT_PurchaseRegisterLedgers = "False"
        TCAAT_Pro_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() Add_MixPanel("Purchase - " & Mnu_TCAAT_PurchaseLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the TCP and GSTCAAT Ids raise a flag here, so the other two flags keep their current
    ''' values.
    ''' </summary>
    Private Sub Mnu_PurchaseReg_AllOrders_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_PurchaseAllOrders.Click
        Dim Btn As RibbonButton = TryCast(sender, RibbonButton)
        If Btn.Id = "Mnu_PurchaseReg_AllOrders_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf Btn.Id = "Mnu_PurchaseReg_AllOrders_GSTCAAT" Then
            GSTCAAT_SelectState = True
        End If
        ' This GFName separates the purchase all-orders case from "Purchase Registers", which runs
        ' the same sequence.
        GFName = "Purchase - All Orders"
        Try
            GlobalVariable1.TallyCrush()
            If CrushTally = "Yes" Then
                Exit Try
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim workbookPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If Not (workbookPath.Contains("\") Or workbookPath.Contains("/")) Then
                    Dim xlname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Dim xlname_1 As String = xlname & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & xlname_1 & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, , , , False, XlSaveAsAccessMode.xlNoChange)
                End If
            Catch ex As Exception
            End Try
            ' The all-orders form is modal, so the flag resets below wait until it closes.
            Dim obj As New Frm_PurchaseRegisters_AllOrders
            obj.ShowDialog()
        Catch ex As Exception

        End Try
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            ' This call is queued without waiting, so a failure inside Add_MixPanel never reaches
            ' the ribbon click.
            Task.Run(Function() Add_MixPanel("Purchase - " & Mnu_TCAAT_PurchaseAllOrders.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub

End Class
