''' <summary>
''' Lets the user pick one or more assessee types from ten checkboxes and records the chosen type
''' names in the shared collection AryVerifyPattern2, which code outside this form reads. Opening
''' the form clears that collection. The Select All box checks or unchecks all ten boxes together.
''' Ok refuses to proceed while nothing is ticked. Otherwise it writes one label per ticked box and
''' closes the form, while Cancel closes the form and leaves the collection as Load left it, empty.
''' </summary>
Public Class Frm_AssesseeType
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
    Private Sub Btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Ok.Click

        Try
            ' The test is true only when all ten boxes are clear. Ticking just Chk_G, for example,
            ' makes it false, so the method goes on to build the list.
            If ((Chk_C.Checked = False) And (Chk_F.Checked = False) And (Chk_T.Checked = False) And (Chk_G.Checked = False) _
             And (Chk_P.Checked = False) And (Chk_H.Checked = False) And (Chk_A.Checked = False) And (Chk_B.Checked = False) _
             And (Chk_L.Checked = False) And (Chk_J.Checked = False)) Then
                MessageBox.Show("Please select at least one from """ & "Assessee Type" & """ to perform this function.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Leaving here skips the Me.Close below, so the form stays open and the user can
                ' make a selection.
                Exit Sub
            End If
        Catch ex As Exception

        End Try


        ' Labels are added in the order C, P, H, F, A, T, B, L, J, G, which is not the order of
        ' the boxes in the check above; callers that read by position see this sequence. The exact
        ' strings are what end up in the collection, so any change to them changes what the rest
        ' of the program receives.
        Try
            If Chk_C.Checked = True Then
                AryVerifyPattern2.Add("Company")
            ElseIf Chk_C.Checked = False Then
                AryVerifyPattern2.Remove("Company")
            End If

            If Chk_P.Checked = True Then
                AryVerifyPattern2.Add("Individual")
            ElseIf Chk_P.Checked = False Then
                AryVerifyPattern2.Remove("Individual")
            End If

            If Chk_H.Checked = True Then
                AryVerifyPattern2.Add("HUF(Hindu Undivided Family)")
            ElseIf Chk_H.Checked = False Then
                AryVerifyPattern2.Remove("HUF(Hindu Undivided Family)")
            End If

            If Chk_F.Checked = True Then
                AryVerifyPattern2.Add("Firm")
            ElseIf Chk_F.Checked = False Then
                AryVerifyPattern2.Remove("Firm")
            End If

            If Chk_A.Checked = True Then
                AryVerifyPattern2.Add("Association of Persons(AOP)")
            ElseIf Chk_A.Checked = False Then
                AryVerifyPattern2.Remove("Association of Persons(AOP)")
            End If

            If Chk_T.Checked = True Then
                AryVerifyPattern2.Add("AOP(Trust)")
            ElseIf Chk_T.Checked = False Then
                AryVerifyPattern2.Remove("AOP(Trust)")
            End If

            If Chk_B.Checked = True Then
                AryVerifyPattern2.Add("Body of Individuals(BOI)")
            ElseIf Chk_B.Checked = False Then
                AryVerifyPattern2.Remove("Body of Individuals(BOI)")
            End If

            If Chk_L.Checked = True Then
                AryVerifyPattern2.Add("Local Authority")
            ElseIf Chk_L.Checked = False Then
                AryVerifyPattern2.Remove("Local Authority")
            End If

            If Chk_J.Checked = True Then
                AryVerifyPattern2.Add("Artificial Juridical Person")
            ElseIf Chk_J.Checked = False Then
                AryVerifyPattern2.Remove("Artificial Juridical Person")
            End If

            If Chk_G.Checked = True Then
                AryVerifyPattern2.Add("Govt")
            ElseIf Chk_G.Checked = False Then
                AryVerifyPattern2.Remove("Govt")
            End If
        Catch ex As Exception

        End Try

        ' This runs even if an exception was caught above, so the form can close with only some of
        ' the labels recorded.
        Me.Close()
    End Sub

    Private Sub Frm_AssesseeType_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing on every load means each visit starts with an empty collection rather than
        ' adding to the previous selection.
        AryVerifyPattern2.Clear()
    End Sub

    Private Sub Chk_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.Click
        Try
            ' Unticking Select All clears every type box, so the Ok check will then stop the user
            ' until they tick at least one.
            If Chk_SelectAll.Checked = True Then

                Chk_C.Checked = True
                Chk_F.Checked = True
                Chk_T.Checked = True
                Chk_G.Checked = True
                Chk_P.Checked = True
                Chk_H.Checked = True
                Chk_A.Checked = True
                Chk_B.Checked = True
                Chk_L.Checked = True
                Chk_J.Checked = True


            Else
                Chk_C.Checked = False
                Chk_F.Checked = False
                Chk_T.Checked = False
                Chk_G.Checked = False
                Chk_P.Checked = False
                Chk_H.Checked = False
                Chk_A.Checked = False
                Chk_B.Checked = False
                Chk_L.Checked = False
                Chk_J.Checked = False
            End If


        Catch ex As Exception

        End Try

    End Sub
End Class
