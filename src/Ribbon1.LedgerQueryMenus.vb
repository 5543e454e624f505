' Handles the ledger and voucher-type query menu items on the ribbon, and every handler follows
' the same sequence. It calls TallyCrush and stops if CrushTally is "Yes", silently saves a
' never-saved active workbook as .xlsx under a per-user TemporaryFiles folder, and shows the
' matching form modally. It then switches Excel's ScreenUpdating and DisplayAlerts back on and
' passes the item's labels to Add_MixPanel on a background task. The expense and GST handlers also
' raise shared selection flags (TCAAT_Audit_SelectState, TCAAT_SelectState), clearing them on the
' CrushTally exit and after the dialog closes. Most handlers swallow exceptions at each stage so
' that later steps still run.
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

#Region "RevenueLedgers"
    ''' <summary>
    ''' Opens Frm_RevenueLedgers. The outer Try/Catch swallows any failure from TallyCrush, the save
    ''' or the form, so control reaches the lines that switch ScreenUpdating and DisplayAlerts back
    ''' on, except on the CrushTally exit.
    ''' </summary>
    Private Sub Mnu_RevenueLedgers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_RevenueLedgers.Click
        Try

            TallyCrush()
            ' When CrushTally is "Yes" the handler returns at once with no save, no form and no
            ' Add_MixPanel call; Excel settings are untouched because DisplayAlerts has not been
            ' changed yet.
            If CrushTally = "Yes" Then Exit Sub

            Try
                ' Alerts go off before SaveAs so Excel does not stop on a prompt such as an
                ' overwrite or format confirmation; they are switched back on only after the
                ' dialog closes.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim WorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' FullName holds only the bare name (for example "Book1") for a workbook that has
                ' never been saved. A path separator therefore means the book already lives on
                ' disk and is left untouched, so only an unsaved book reaches the Else branch.
                If (WorkbookName.Contains("\") Or WorkbookName.Contains("/")) = True Then

                Else
                    ' The suffix uses the date and the time down to the millisecond. For example,
                    ' Book1 on 5 Jan 2024 at 10:07:02.345 becomes "Book1_20240105_100702_345.xlsx".
                    Dim WorkbookName1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    ' Saves the active workbook as an Open XML workbook without a backup in the
                    ' current user's TemporaryFiles folder. If the save fails, the empty Catch
                    ' hides it and the form still opens on the unsaved book.
                    CType(Globals.ThisAddIn.Application.ActiveWorkbook, Microsoft.Office.Interop.Excel._Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & WorkbookName1 & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, False, Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                End If
            Catch ex As Exception

            End Try

            ' Using disposes the form after ShowDialog returns, since a form shown modally is not
            ' disposed when it closes.
            Using Root As New Frm_RevenueLedgers
                Root.ShowDialog()
            End Using
        Catch ex As Exception

        End Try


        ' Reached after the dialog closes or after a swallowed exception. ScreenUpdating is forced
        ' on even though this method never turns it off.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            ' The three labels are read inside the lambda on a thread-pool thread when the task
            ' runs. The Catch only sees a failure to start the task, not an exception thrown by
            ' Add_MixPanel, which stays on the unobserved task.
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_RevenueLedgers.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the revenue ledger handler, but it opens Frm_SpecificRevenueLedgers and
    ''' reports its own menu label.
    ''' </summary>
    Private Sub Mnu_SpecificRevenueLedgers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_SpecificRevenueLedgers.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then Exit Sub

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim WorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If (WorkbookName.Contains("\") Or WorkbookName.Contains("/")) = True Then

                Else
                    ' Workbook.Name of an unsaved book has no extension, so the ".xlsx" added in
                    ' SaveAs gives a single extension after the timestamp suffix.
                    Dim WorkbookName1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    CType(Globals.ThisAddIn.Application.ActiveWorkbook, Microsoft.Office.Interop.Excel._Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & WorkbookName1 & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, False, Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                End If
            Catch ex As Exception

            End Try

            Using Root As New Frm_SpecificRevenueLedgers
                Root.ShowDialog()
            End Using
        Catch ex As Exception

        End Try


        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_SpecificRevenueLedgers.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "ExpenseLedgers"
    Private Sub Mnu_tCAAT_Accounting_ExpLedgers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ExpenseLedgers.Click
        ' TryCast yields Nothing if the sender is not a RibbonButton; the Id check below runs
        ' before the outer Try.
        Dim btn = TryCast(sender, Microsoft.Office.Tools.Ribbon.RibbonButton)
        ' The audit flag is raised only when the clicking button's Id is "Mnu_TA_ExpenseLedgers";
        ' for any other Id the form opens with the flag unchanged.
        If btn.Id = "Mnu_TA_ExpenseLedgers" Then TCAAT_Audit_SelectState = True
        Try
            TallyCrush()
            ' The flag is cleared before the early return so it is not left True when no form is
            ' shown.
            If CrushTally = "Yes" Then TCAAT_Audit_SelectState = False : Exit Sub
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim WorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If (WorkbookName.Contains("\") Or WorkbookName.Contains("/")) = True Then

                Else
                    Dim WorkbookName1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    CType(Globals.ThisAddIn.Application.ActiveWorkbook, Microsoft.Office.Interop.Excel._Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & WorkbookName1 & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, False, Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                End If
            Catch ex As Exception

            End Try
            Using Root As New Frm_ExpenseLedgers
                Root.ShowDialog()
            End Using
        Catch ex As Exception

        End Try
        ' Cleared after the dialog closes or after a swallowed exception, so a flag raised above
        ' stays True only while Frm_ExpenseLedgers is open.
        TCAAT_Audit_SelectState = False

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_ExpenseLedgers.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the other handlers, opening Frm_Specific_Expense_Ledgers. Unlike the expense
    ''' ledger handler, it sets no selection flag.
    ''' </summary>
    Private Sub Mnu_SpecificExpenseLedgers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_SpecificExpenseLedgers.Click
        Try

            TallyCrush()
            If CrushTally = "Yes" Then Exit Sub
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim WorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If (WorkbookName.Contains("\") Or WorkbookName.Contains("/")) = True Then

                Else
                    Dim WorkbookName1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    CType(Globals.ThisAddIn.Application.ActiveWorkbook, Microsoft.Office.Interop.Excel._Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & WorkbookName1 & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, False, Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                End If
            Catch ex As Exception

            End Try
            Using Root As New Frm_Specific_Expense_Ledgers
                Root.ShowDialog()
            End Using
        Catch ex As Exception

        End Try

        ' Restoring alerts here undoes the switch-off made before the save; skipping these lines
        ' would leave Excel suppressing its prompts after the dialog.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_SpecificExpenseLedgers.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Opens Frm_SpecificLedgers with the shared save-then-show sequence; it sits outside the named
    ''' regions and sets no flags.
    ''' </summary>
    Private Sub Mnu_tCAAT_SpecificLedgers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_SpecificLedgers.Click

        Try
            TallyCrush()
            If CrushTally = "Yes" Then Exit Sub

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim WorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If (WorkbookName.Contains("\") Or WorkbookName.Contains("/")) = True Then

                Else
                    Dim WorkbookName1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    CType(Globals.ThisAddIn.Application.ActiveWorkbook, Microsoft.Office.Interop.Excel._Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & WorkbookName1 & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, False, Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                End If
            Catch ex As Exception

            End Try

            Using Root As New Frm_SpecificLedgers
                Root.ShowDialog()
            End Using
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_SpecificLedgers.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception

        End Try
    End Sub
#Region "SpecificLedgers"
    Private Sub Mnu_GSTRelatedLedgers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_GSTRelatedLedgers.Click
        Dim btn = TryCast(sender, Microsoft.Office.Tools.Ribbon.RibbonButton)

        ' Each of the two button Ids raises its own flag. Any other Id raises neither, so the form
        ' opens with both flags as they already were.
        If btn.Id = "Mnu_GSTRelatedLedgers" Then
            TCAAT_SelectState = True
        ElseIf btn.Id = "Mnu_TA_GSTRelatedLedgers" Then
            TCAAT_Audit_SelectState = True
        End If
        Try

            TallyCrush()
            ' Both flags are cleared on the early return, whichever one was set.
            If CrushTally = "Yes" Then TCAAT_SelectState = False : TCAAT_Audit_SelectState = False : Exit Sub

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim WorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If (WorkbookName.Contains("\") Or WorkbookName.Contains("/")) = True Then

                Else
                    Dim WorkbookName1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    CType(Globals.ThisAddIn.Application.ActiveWorkbook, Microsoft.Office.Interop.Excel._Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & WorkbookName1 & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, False, Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                End If
            Catch ex As Exception

            End Try
            Using Root As New Frm_GSTRelatedLedgers
                Root.ShowDialog()
            End Using
        Catch ex As Exception

        End Try
        ' Both flags are reset unconditionally after the dialog, so neither carries over into the
        ' next click.
        TCAAT_SelectState = False
        TCAAT_Audit_SelectState = False

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_GSTRelatedLedgers.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "VoucherTypes"
    Private Sub Mnu_tCAAT_VoucherTypes_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_VoucherTypes.Click

        ' This handler has no outer Try. An exception from creating or showing the form leaves
        ' this method before analytics are handled; ScreenUpdating and DisplayAlerts are still restored.
        TallyCrush()
        ' TallyCrush is called outside any Try here, so an exception from it leaves the handler
        ' before the save, the form and the Excel settings are reached.
        If CrushTally = "Yes" Then Exit Sub

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim WorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            If (WorkbookName.Contains("\") Or WorkbookName.Contains("/")) = True Then

            Else
                Dim WorkbookName1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                CType(Globals.ThisAddIn.Application.ActiveWorkbook, Microsoft.Office.Interop.Excel._Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & WorkbookName1 & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, False, Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            End If
        Catch ex As Exception

        End Try
        Try
            Using Root As New Frm_VoucherType
                Root.ShowDialog()
            End Using
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_VoucherTypes.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
