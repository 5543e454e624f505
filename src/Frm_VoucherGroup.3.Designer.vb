Partial Class Frm_VoucherGroup
    Inherits System.Windows.Forms.Form

End Class
