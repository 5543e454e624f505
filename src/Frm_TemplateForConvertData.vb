' Shows, inside GroupBox2, the option group for whichever data category radio button is checked.
' Each category handler shows and fills GroupBox2 with its own group and hides and undocks the
' others. When a button loses its check, its handler hides GroupBox2. Sales and purchase share one
' group and differ only in whether its two sub-option buttons are enabled. A helper writes a
' byte-array resource to a file.
Imports System.IO
Partial Public Class Frm_TemplateForConvertData
    Inherits System.Windows.Forms.Form

    Private Sub rb_Bank_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_Bank.CheckedChanged
        ' Only the bank group is made visible and set to Fill. The other three groups are hidden
        ' and reset to DockStyle.None, so switching categories leaves exactly one group shown in
        ' GroupBox2.
        If rb_Bank.Checked = True Then
            GroupBox2.Visible = True
            Grp_Bank.Visible = True
            Grp_Bank.Dock = DockStyle.Fill
            grp_RctPymt.Visible = False
            grp_RctPymt.Dock = DockStyle.None

            grp_salesPurchase.Visible = False
            grp_salesPurchase.Dock = DockStyle.None

            grp_Services.Visible = False
            grp_Services.Dock = DockStyle.None


        Else
            ' Runs when the bank button loses its check. GroupBox2 is shown again only by the
            ' handler of the category that takes the check, and salaries never shows it.
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub rb_Sales_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_Sales.CheckedChanged
        If rb_Sales.Checked = True Then
            GroupBox2.Visible = True
            Grp_Bank.Visible = False
            Grp_Bank.Dock = DockStyle.None
            grp_RctPymt.Visible = False
            grp_RctPymt.Dock = DockStyle.None

            grp_salesPurchase.Visible = True
            grp_salesPurchase.Dock = DockStyle.Fill

            grp_Services.Visible = False
            grp_Services.Dock = DockStyle.None
            ' Sales enables both sub-option buttons. The purchase handler reuses this same group
            ' but disables the two buttons.
            RB_Sales_Purchase.Enabled = True
            RB_Sales_Return.Enabled = True
        Else
            GroupBox2.Visible = False
        End If
    End Sub
    Private Sub rb_Purchase_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_Purchase.CheckedChanged
        If rb_Purchase.Checked = True Then
            GroupBox2.Visible = True
            Grp_Bank.Visible = False
            Grp_Bank.Dock = DockStyle.None
            grp_RctPymt.Visible = False
            grp_RctPymt.Dock = DockStyle.None

            grp_salesPurchase.Visible = True
            grp_salesPurchase.Dock = DockStyle.Fill

            grp_Services.Visible = False
            grp_Services.Dock = DockStyle.None
            ' Purchase shares the sales group, so the sales-specific choices are disabled here
            ' instead of being hidden.
            RB_Sales_Purchase.Enabled = False
            RB_Sales_Return.Enabled = False
        Else
            GroupBox2.Visible = False
        End If
    End Sub
    Private Sub rb_RctPmt_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_RctPmt.CheckedChanged
        If rb_RctPmt.Checked = True Then
            GroupBox2.Visible = True
            Grp_Bank.Visible = False
            Grp_Bank.Dock = DockStyle.None
            grp_RctPymt.Visible = True
            grp_RctPymt.Dock = DockStyle.Fill

            grp_salesPurchase.Visible = False
            grp_salesPurchase.Dock = DockStyle.None
            grp_Services.Visible = False
            grp_Services.Dock = DockStyle.None
        Else
            GroupBox2.Visible = False
        End If
    End Sub
    Private Sub rb_Services_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_Services.CheckedChanged
        If rb_Services.Checked = True Then
            GroupBox2.Visible = True
            Grp_Bank.Visible = False
            Grp_Bank.Dock = DockStyle.None
            grp_RctPymt.Visible = False
            grp_RctPymt.Dock = DockStyle.None
            grp_salesPurchase.Visible = False
            grp_salesPurchase.Dock = DockStyle.None

            grp_Services.Visible = True
            grp_Services.Dock = DockStyle.Fill
        Else
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub rb_Salaries_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_Salaries.CheckedChanged
        If rb_Salaries.Checked = True Then
            ' Salaries has no option group, so only GroupBox2 is hidden. The inner groups keep
            ' whatever visibility and dock the last category gave them.
            GroupBox2.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' [file] must hold a Byte array, such as a binary resource. DirectCast throws
    ''' InvalidCastException for any other runtime type.
    ''' </summary>
    Private Sub SavefromResources(ByVal filepath As String, ByVal [file] As Object)
        Dim bFile As Byte() = DirectCast([file], Byte())
        ' Append is False, so an existing file at filepath is replaced rather than added to.
        My.Computer.FileSystem.WriteAllBytes(filepath, bFile, False)
    End Sub

End Class
