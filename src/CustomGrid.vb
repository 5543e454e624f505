''' <summary>
''' The grid the activities log shows its rows in.
''' </summary>
Public Class CustomGrid
    Inherits DataGridView
End Class
