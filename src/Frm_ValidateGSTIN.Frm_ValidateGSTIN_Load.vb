' Prepares the GSTIN validation form when it loads. It records the active workbook's name, picks a
' caption from the product selection flags, and empties three shared pattern lists. It then fills
' two column dropdowns from gCFStr and an input-field list from gCFOrderFields.
Imports WINCER_GRD

Partial Public Class Frm_ValidateGSTIN
    Inherits System.Windows.Forms.Form

    Private Sub Frm_ValidateGSTIN_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cp = Globals.ThisAddIn.Application.ActiveWorkbook.Name

        If eLambda_Status = "True" Then
        End If

        ' The first flag found true in this order decides the caption, and the Else branch covers
        ' the case where none is set.
        If GSTCAAT_SelectState = True Then
            QuickTip = "Validate GSTIN"
        ElseIf TCAAT_Pro_SelectState = True Then
            QuickTip = "GSTIN"
        ElseIf eCAAT_BI_SelectState = True Then
            QuickTip = "Vallidate GSTIN"
        ElseIf TCAAT_SelectState = True Then
            QuickTip = "GSTIN"
        ElseIf SCAAT_SelectState = True Then
            QuickTip = "Vallidate GSTIN"
        ElseIf AutoTCAAT_SelectState = True Then
            QuickTip = "Vallidate GSTIN"
        Else
            QuickTip = "Vallidate GSTIN"
        End If

        ' These lists start empty each time the form loads.
        AryVerifyPattern.Clear()
        AryVerifyPattern1.Clear()
        AryVerifyPattern2.Clear()

        ' The placeholder is added first, so it sits at index 0 and the gCFStr column names follow
        ' from index 1.
        Me.Cbo_SelectColumn.Items.Add("--Please Select Column Name--")
        Me.Cbo_GSTINField.Items.Add("--Please Select Column Name--")

        For K As Integer = 0 To gCFStr.Count - 1
            Me.Cbo_SelectColumn.Items.Add(gCFStr(K).ToString)
        Next
        ' Index 0 shows the placeholder rather than a real column until the user picks one.
        Me.Cbo_SelectColumn.SelectedIndex = 0

        For K As Integer = 0 To gCFStr.Count - 1
            Me.Cbo_GSTINField.Items.Add(gCFStr(K).ToString)
        Next
        Me.Cbo_GSTINField.SelectedIndex = 0

        Try
            For K As Integer = 0 To gCFOrderFields.Count - 1
                Me.Lst_SelInputFld.Items.Add(gCFOrderFields(K).ToString)
            Next
            ' The select-all box is ticked only after the list has been filled with every ordered
            ' field.
            Me.Chk_LstSelFldSelAll.Checked = True
        Catch ex As Exception

        End Try

    End Sub

End Class
