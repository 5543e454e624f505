' Holds per-instance string and count fields for this form, builds its controls through
' InitializeComponent when constructed, and on disposal releases the component container before
' running the base form's disposal.
Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These name fields all start as Nothing, so code reading them must handle that before they
    ''' are assigned.
    ''' </summary>
    Dim HalfYearly_CombineDrCrShtName As String = Nothing
    Dim Quarterly_CombineDrCrShtName As String = Nothing
    Dim Monthly_CombineDrCrShtName As String = Nothing
    Dim Quarterly_SepShtName As String = Nothing
    Dim Monthly_SepShtName As String = Nothing
    Dim HalfYearly_OrgShtName As String = Nothing
    Dim Quarterly_OrgShtName As String = Nothing
    Dim Monthly_OrgShtName As String = Nothing
    Dim Deleted_ShtName1 As String = Nothing
    Dim LedgersCnt As Integer = 0
    Dim Leap As String = Nothing
    Dim EduMode As String = Nothing
    Dim CrushTally As String = Nothing
    Dim FinYear As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first so the form's controls exist before any other code
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only an explicit Dispose call passes disposing as True, and components stays Nothing
            ' when no container was created, so both checks are required.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so base disposal still runs if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
