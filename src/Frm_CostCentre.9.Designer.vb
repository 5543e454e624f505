Partial Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

End Class
