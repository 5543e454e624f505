Partial Public Class Frm_MultipleCompanyTB
    Dim OrderedFields As New ArrayList                     '//Preview Report
    Dim ary As New ArrayList                                 '//Preview Report
    Dim PriFileFldOrder As New ArrayList                    '//Preview Report
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection()
    Dim SecFileFldOrder As New ArrayList
    Dim PriLst As New ArrayList
    Dim Seclst As New ArrayList
    Dim AppendTBlList As New ArrayList

    ''' <summary>
    ''' InitializeComponent creates the form's designer controls, so it must run before any code
    ''' uses them; the field collections above already exist, because VB runs field initializers
    ''' before this body.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
