Partial Class Frm_ConfigureAndCreate
    Inherits System.Windows.Forms.Form

End Class
