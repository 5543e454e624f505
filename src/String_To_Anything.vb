''' <summary>Converter object the ribbon's export handlers create before saving the workbook.</summary>
Public Class String_To_Anything
End Class
