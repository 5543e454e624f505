Partial Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

End Class
