Partial Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

End Class
