''' <summary>
''' The company creation form as used while a template is saved: it also shows the name and id
''' of the template the enterprise details are created for.
''' </summary>
Public Class Temp_Frm_OrganizationCreation
    Inherits Frm_OrganizationCreation

    Friend WithEvents lbl_TemplateName As System.Windows.Forms.Label
    Friend WithEvents lbl_Temp_Id As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        Me.lbl_TemplateName = New System.Windows.Forms.Label()
        Me.lbl_Temp_Id = New System.Windows.Forms.Label()
        Me.lbl_TemplateName.AutoSize = True
        Me.lbl_TemplateName.Location = New System.Drawing.Point(12, 286)
        Me.lbl_TemplateName.Name = "lbl_TemplateName"
        Me.lbl_Temp_Id.AutoSize = True
        Me.lbl_Temp_Id.Location = New System.Drawing.Point(200, 286)
        Me.lbl_Temp_Id.Name = "lbl_Temp_Id"
        Me.lbl_Temp_Id.Visible = False
        Me.Controls.Add(Me.lbl_TemplateName)
        Me.Controls.Add(Me.lbl_Temp_Id)
        Me.Text = "Enterprise Information"
    End Sub
End Class
