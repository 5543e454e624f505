' Opens the add-in's analysis forms from command bar button clicks, each as a modal dialog. The
' statistics handlers, apart from the per-user one, first call TallyCrush and open their form only
' when CrushTally is then anything other than "Yes". The validation handlers first call
' LoadGlobalVariables and do nothing more when CheckVal is 1. Otherwise they reset CheckVal to 0
' and open their form only if the relevant field collection has entries. When a handler's Try
' block ends normally or through its Catch, Excel's ScreenUpdating and DisplayAlerts are set back
' to True.
Imports PRISAREX_GRD
Imports System
Imports Microsoft.Office
Imports Microsoft.Office.Tools.Ribbon
Imports System.Runtime.Remoting.Messaging
Imports PRISAREX_Tab.CustomTabControl
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports RibbonTab = Microsoft.Office.Tools.Ribbon.RibbonTab
Imports Microsoft
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Core
Imports System.Management
Imports System.Net.NetworkInformation
Imports System.Security.Permissions
Imports System.Security
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports System.Xml.Serialization
Imports PRISAREXCustomFunctions
Imports Microsoft.Office.Tools.Excel.ControlExtenders


Partial Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' TallyCrush must run first because it sets CrushTally. When CrushTally is "Yes", no form
    ''' opens. Any exception from the check or the form is shown in a message, and the two Application
    ''' settings below are restored either way.
    ''' </summary>
    Private Sub Analyse_Statistics_All_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Statistics_All.Click
        Try
            TallyCrush()
            ' The empty "Yes" branch makes a crushed tally fall straight through to the settings
            ' restore, with no message from this handler.
            If CrushTally = "Yes" Then
            ElseIf CrushTally <> "Yes" Then
                Dim statsAll As New Frm_Statistics
                ' ShowDialog blocks until the form closes, so the Application settings below are
                ' restored only after the user is done with the form.
                statsAll.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Unlike the other statistics handlers, this one opens its form without calling TallyCrush, so
    ''' CrushTally has no effect on it.
    ''' </summary>
    Private Sub Analyse_Statistics_User_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Statistics_User.Click
        Try
            Dim statsUser As New Frm_UserStatistics
            statsUser.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Analyse_Statistics_RelativeSizeFactor_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Statistics_RelativeSizeFactor.Click
        Try
            ' This uses the same gate as the all-statistics handler. CrushTally is read only after
            ' TallyCrush has run, so moving the test above this call would check an earlier value.
            TallyCrush()
            If CrushTally = "Yes" Then
            ElseIf CrushTally <> "Yes" Then
                Dim statsRSF As New Frm_TCAATRSF
                statsRSF.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' This handler follows the same TallyCrush gate. An exception from the check or from the
    ''' repeated-transactions form shows its message, and then the settings are restored.
    ''' </summary>
    Private Sub Analyse_Statistics_Repeated_Transactions_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Statistics_Repeated_Transactions.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            ElseIf CrushTally <> "Yes" Then
                Dim statsrep As New Frm_RepeatedTrans
                statsrep.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Analyse_Validate_Patterns_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Validate_Patterns.Click
        Try
            ' CheckVal and gCFStr are read right after this call, so it must run first for them to
            ' reflect the current load.
            LoadGlobalVariables()
            If CheckVal = 1 Then
            ElseIf CheckVal <> 1 Then
                ' Any value other than 1 is set to 0 before the field check, so the form always
                ' opens with CheckVal at 0.
                CheckVal = 0
                ' An empty gCFStr gets the no-character-field notice instead of the form.
                If gCFStr.Count = 0 Then
                    MessageBox.Show("No Character Field Available.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Exit Sub leaves from inside the Try, so on this path the two Application
                    ' settings at the end are not reassigned.
                    Exit Sub
                ElseIf gCFStr.Count <> 0 Then
                    Dim FormObj As New Frm_PANValidation
                    FormObj.ShowDialog()
                End If
            End If

        Catch ex As Exception
        End Try
        ' This point is reached after the form closes or after an exception. The Catch here
        ' discards the exception without a message, unlike the statistics handlers.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Analyse_Validate_GSTIN_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Validate_GSTIN.Click
        Try
            LoadGlobalVariables()
            If CheckVal = 1 Then
            ElseIf CheckVal <> 1 Then
                CheckVal = 0
                ' The order matches the pattern-validation handler: load the globals, honour
                ' CheckVal, then require at least one entry in gCFStr before Frm_ValidateGSTIN
                ' opens.
                If gCFStr.Count = 0 Then
                    MessageBox.Show("No Character Field Available.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf gCFStr.Count <> 0 Then
                    Dim FormObj As New Frm_ValidateGSTIN
                    FormObj.ShowDialog()
                End If
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Analyse_Validate_FilterAndExtract_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Validate_FilterAndExtract.Click
        Try
            LoadGlobalVariables()
            If CheckVal = 1 Then
            ElseIf CheckVal <> 1 Then
                CheckVal = 0
                ' The test uses gCFAllFields rather than gCFStr. The form can therefore open with
                ' no character fields at all, provided gCFAllFields has an entry.
                If gCFAllFields.Count = 0 Then
                    MessageBox.Show("No Field Available.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf gCFAllFields.Count <> 0 Then
                    Dim FormObj As New Frm_FilterAndExtractVch
                    FormObj.ShowDialog()
                End If
            End If
        Catch ex As Exception
        End Try
        ' As in the other validation handlers, the settings are restored only when the Try block
        ' does not leave through Exit Sub.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
