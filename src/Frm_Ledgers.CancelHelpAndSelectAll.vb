' Event handlers for the ledger-list form: cancelling closes it and turns the host application's
' alerts and screen updating back on, help opens one topic from a help file, and five "select all"
' check boxes set or clear groups of filter check boxes. The master box covers all four group
' boxes' members plus Chk_AllLedgers, 21 boxes in all. Each select-all handler copies its own
' Checked state to its members, so checking and then unchecking a box returns the whole group to
' cleared whatever its members held before.
Partial Public Class Frm_Ledgers
   Inherits System.Windows.Forms.Form

   Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
      ' The two settings below are still applied after Close returns. They are forced to True
      ' whatever their values were before the form opened.
      Me.Close()
      Globals.ThisAddIn.Application.DisplayAlerts = True
      Globals.ThisAddIn.Application.ScreenUpdating = True
   End Sub

   Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
      ' Any failure, such as a help file that cannot be found, is swallowed, so the button then
      ' does nothing visible.
      Try
         System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ListofLedgers.html")
      Catch ex As Exception
      End Try
   End Sub

   Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
      ' Checked is read after the click has toggled the box, so it holds the state the user just
      ' chose. Setting Checked in code raises no Click on the member boxes, so their own handlers
      ' do not run. The four group select-all boxes are not updated here either and can disagree
      ' with their members afterwards.
      If Chk_SelectAll.Checked = True Then
         Chk_OpEqual.Checked = True
         Chk_OpGreater.Checked = True
         Chk_OPGr0.Checked = True
         Chk_OPLT0.Checked = True
         Chk_ClEqual.Checked = True
         Chk_ClGreater.Checked = True
         Chk_CPGr0.Checked = True
         Chk_CPLT0.Checked = True
         Chk_OAV_Equal.Checked = True
         Chk_OAV_Greater.Checked = True
         Chk_CrL_Equal.Checked = True
         Chk_CrL_Greater.Checked = True
         Chk_CIF_Equal.Checked = True
         Chk_CIF_Greater.Checked = True
         Chk_COF_Equal.Checked = True
         Chk_COF_Greater.Checked = True
         Chk_TYB_Equal.Checked = True
         Chk_TYB_Greater.Checked = True
         Chk_PYB_Equal.Checked = True
         Chk_PYB_Greater.Checked = True
         Chk_AllLedgers.Checked = True
      Else
         Chk_OpEqual.Checked = False
         Chk_OpGreater.Checked = False
         Chk_OPGr0.Checked = False
         Chk_OPLT0.Checked = False
         Chk_ClEqual.Checked = False
         Chk_ClGreater.Checked = False
         Chk_CPGr0.Checked = False
         Chk_CPLT0.Checked = False
         Chk_OAV_Equal.Checked = False
         Chk_OAV_Greater.Checked = False
         Chk_CrL_Equal.Checked = False
         Chk_CrL_Greater.Checked = False
         Chk_CIF_Equal.Checked = False
         Chk_CIF_Greater.Checked = False
         Chk_COF_Equal.Checked = False
         Chk_COF_Greater.Checked = False
         Chk_TYB_Equal.Checked = False
         Chk_TYB_Greater.Checked = False
         Chk_PYB_Equal.Checked = False
         Chk_PYB_Greater.Checked = False
         Chk_AllLedgers.Checked = False
      End If
   End Sub
   Private Sub Chk_OPCB_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_OPCB_SelectAll.Click
      ' Covers the eight opening and closing boxes: the equal and greater pairs plus the Gr0 and
      ' LT0 pairs for each side.
      If Chk_OPCB_SelectAll.Checked = True Then
         Chk_OpEqual.Checked = True
         Chk_OpGreater.Checked = True
         Chk_OPGr0.Checked = True
         Chk_OPLT0.Checked = True
         Chk_ClEqual.Checked = True
         Chk_ClGreater.Checked = True
         Chk_CPGr0.Checked = True
         Chk_CPLT0.Checked = True
      Else
         Chk_OpEqual.Checked = False
         Chk_OpGreater.Checked = False
         Chk_OPGr0.Checked = False
         Chk_OPLT0.Checked = False
         Chk_ClEqual.Checked = False
         Chk_ClGreater.Checked = False
         Chk_CPGr0.Checked = False
         Chk_CPLT0.Checked = False
      End If
   End Sub

   Private Sub Chk_OAVCr_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_OAVCr_SelectAll.Click
      ' Covers the four OAV and CrL boxes, which are also in the master list.
      If Chk_OAVCr_SelectAll.Checked = True Then
         Chk_OAV_Equal.Checked = True
         Chk_OAV_Greater.Checked = True
         Chk_CrL_Equal.Checked = True
         Chk_CrL_Greater.Checked = True
      Else
         Chk_OAV_Equal.Checked = False
         Chk_OAV_Greater.Checked = False
         Chk_CrL_Equal.Checked = False
         Chk_CrL_Greater.Checked = False
      End If
   End Sub

   Private Sub Chk_ChINChOut_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_ChINChOut_SelectAll.Click
      ' Covers the four CIF and COF boxes; the master box sets the same four.
      If Chk_ChINChOut_SelectAll.Checked = True Then
         Chk_CIF_Equal.Checked = True
         Chk_CIF_Greater.Checked = True
         Chk_COF_Equal.Checked = True
         Chk_COF_Greater.Checked = True
      Else
         Chk_CIF_Equal.Checked = False
         Chk_CIF_Greater.Checked = False
         Chk_COF_Equal.Checked = False
         Chk_COF_Greater.Checked = False
      End If
   End Sub

   Private Sub Chk_TYBPYB_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_TYBPYB_SelectAll.Click
      ' Covers the four TYB and PYB boxes. Like the other group handlers, it leaves Chk_SelectAll
      ' and Chk_AllLedgers unchanged.
      If Chk_TYBPYB_SelectAll.Checked = True Then
         Chk_TYB_Equal.Checked = True
         Chk_TYB_Greater.Checked = True
         Chk_PYB_Equal.Checked = True
         Chk_PYB_Greater.Checked = True
      Else
         Chk_TYB_Equal.Checked = False
         Chk_TYB_Greater.Checked = False
         Chk_PYB_Equal.Checked = False
         Chk_PYB_Greater.Checked = False
      End If
   End Sub

End Class
