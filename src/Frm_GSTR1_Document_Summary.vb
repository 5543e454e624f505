' Constructor builds the designer-defined controls; both date strings start as Nothing.
Partial Public Class Frm_GSTR1_Document_Summary

    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
