Partial Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents Parent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrimaryGroup As DataGridViewTextBoxColumn
End Class
