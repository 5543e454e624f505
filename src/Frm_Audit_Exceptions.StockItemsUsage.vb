Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>The stock item lists of this form, as Frm_Assurance_VerifyTrans runs them for its own boxes.</summary>
    Friend Sub StockItemsNotUsed()
        StockItemNotUsedDuringYear()
    End Sub

    Friend Sub StockItemsUsedOnlyCurrentYear()
        StockItemUsedOnlyDuringYear()
    End Sub

End Class
