' Builds the selection screen for a monthly in/out flow report inside Excel. On load it reads the
' active financial-year bounds and, for GST users, preselects ledgers whose names contain "GST".
' Three radio buttons switch between ledger-selection panels (by parent group, exact name, name
' containing text); each shows its own panel and hides the other two. The select-all boxes call
' the shared SelectAll/UnSelectAll helpers on their list. LoadGroup queries group names through an
' ADODB connection into a temporary worksheet, reads them back through the clipboard into
' Cbo_LoadGroup, lst and MySource, then deletes the sheet.
Imports System
Imports System.Drawing
Partial Public Class Frm_InOutFlow_Monthly_Report1
	Inherits System.Windows.Forms.Form

	Private Sub Frm_InOutFlow_Monthly_Report1_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
		' As on the ledger-wise in/out flow form: screen updating and alerts stay off while the form
		' is open, and each year lookup has its own Try so a failed start still lets the end load.
		Globals.ThisAddIn.Application.ScreenUpdating = False
		Globals.ThisAddIn.Application.DisplayAlerts = False
		DB_PriGrp_Status = "False"
		Try
			GettingActiveFinYearStart()
		Catch ex As Exception
		End Try
		Try
			GettingActiveFinYearEnd()
		Catch ex As Exception
		End Try
		Try
			' Checking Rb_Containing raises its handler, which clears Txt_Containing, so the "GST"
			' text must be set afterwards. If the box was already checked, no event fires and the
			' list is not cleared.
			If AllGSTTrans_User = True Then
				If AllGSTTrans_Custom = True Then
					' The custom dates are copied only when both GST flags are set. Otherwise the
					' pickers keep their designer values.
					Ext_StrDate.Text = StartPeriod
					Ext_EndDate.Text = EndPeriod
				End If
				Rb_Containing.Checked = True
				Txt_Containing.Text = "GST"
				LoadContainsLedger()
				' Setting this raises Chk_Con_SelectAll_CheckedChanged, which ticks every ledger
				' just loaded into Chk_Containing.
				Chk_Con_SelectAll.Checked = True
			End If
			' This shares the Try with the GST block, so an exception there skips loading cost
			' categories.
			ListOfCostCategory()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
		Try
			Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "TransactionsDB.html")
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' CheckedChanged fires both when the button is checked and when it is unchecked, so the
	''' voucher-type list is cleared and refilled each time.
	''' </summary>
	Private Sub Rb_Ext_Select_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Ext_Select.CheckedChanged
		Try
			Chk_Ext_VchType.Items.Clear()
			Ext_AllLedger()
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub Rb_Ext_All_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Ext_All.CheckedChanged
		If Rb_Ext_All.Checked = True Then
			Chk_Ext_VchType.Visible = False
			Chk_Ext_SelectAll.Visible = False
		ElseIf Rb_Ext_All.Checked = False Then
			Chk_Ext_VchType.Visible = True
			Chk_Ext_SelectAll.Visible = True
		End If
	End Sub
	
	
	''' <summary>
	''' The lists are cleared before the modal dialog opens. LoadValidLedgerGroup runs only after
	''' the dialog closes. DB_Ledgers_Status is set only when Rb_All_Ledgers is checked; otherwise
	''' it keeps its earlier value.
	''' </summary>
	Private Sub Rb_Group_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Group.CheckedChanged
		If Rb_Group.Checked = True Then
			Grp_Grouped.Visible = True
			Cbo_LoadGroup.Items.Clear()
			Chk_Grpledger.Items.Clear()
			lst.Clear()
			
			If Rb_All_Ledgers.Checked = True Then
				DB_Ledgers_Status = "All"
			End If
			
			Dim obj As New Frm_SelectLedgerBasedOnParent
			obj.ShowDialog()
			obj.Dispose()
			
			LoadValidLedgerGroup()
			
			Grp_Equal.Visible = False
			Grp_Containing.Visible = False
		End If
	End Sub
	
	Private Sub Rb_Ledger_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Ledger.CheckedChanged
		If Rb_Ledger.Checked = True Then
			Grp_Equal.Visible = True
			Cbo_LedgerName.Items.Clear()
			Chk_SelectLedger.Items.Clear()
			
			' The placeholder takes index 0, ahead of the ledgers added by LoadValidLedger.
			Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
			LoadValidLedger()
			
			Grp_Grouped.Visible = False
			Grp_Containing.Visible = False
		End If
	End Sub
	
	''' <summary>
	''' Every item in Chk_SelectLedger whose text equals the chosen name is checked and selected, so
	''' duplicates are all ticked. A null SelectedItem throws, and the empty Catch absorbs it.
	''' </summary>
	Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
		Try
			Dim i As Integer = 0
			Dim s As String = Nothing
			s = Cbo_LedgerName.SelectedItem.ToString
			For i = 0 To Chk_SelectLedger.Items.Count - 1
				If s = Chk_SelectLedger.Items.Item(i).ToString Then
					Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
					Chk_SelectLedger.SetSelected(i, True)
				End If
			Next
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' LoadGroup sets SelectedIndex to 0 after filling the combo, which raises this handler.
	''' Filling the groups therefore also reloads the ledger list.
	''' </summary>
	Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged
		Try
			LoadValidLedgerGroup()
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub Chk_GrpSelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
		If Chk_GrpSelectAll.Checked = True Then
			SelectAll(Chk_Grpledger)
		Else
			UnSelectAll(Chk_Grpledger)
		End If
	End Sub
	
	Private Sub Chk_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged
		If Chk_SelectAll.Checked = True Then
			SelectAll(Chk_SelectLedger)
		Else
			UnSelectAll(Chk_SelectLedger)
		End If
	End Sub
	
	Private Sub Rb_Containing_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Containing.CheckedChanged
		If Rb_Containing.Checked = True Then
			Grp_Containing.Visible = True
			Txt_Containing.Text = ""
			Chk_Containing.Items.Clear()
			
			Grp_Grouped.Visible = False
			Grp_Equal.Visible = False
			EmpRow()
		End If
	End Sub
	
	Private Sub Chk_Con_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
		If Chk_Con_SelectAll.Checked = True Then
			SelectAll(Chk_Containing)
		Else
			UnSelectAll(Chk_Containing)
		End If
	End Sub
	
	Private Sub Btn_LoadLedger_Click(sender As System.Object, e As System.EventArgs) Handles Btn_LoadLedger.Click
		Try
			LoadContainsLedger()
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Only the ledger checklist is emptied. Cbo_LoadGroup and lst keep their entries.
	''' </summary>
	Private Sub Btn_Ext_Par_Clear_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Ext_Par_Clear.Click
		Try
			Chk_Grpledger.Items.Clear()
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub Chk_Ext_OBCB_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Ext_OBCB.CheckedChanged
		If Chk_Ext_OBCB.Checked = True Then
			
		ElseIf Chk_Ext_OBCB.Checked = False Then
			
		End If
	End Sub
	
	Private Sub Ext_StrDate_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Ext_StrDate.ValueChanged
		Try
			' Both dates are compared on every change, because And does not short-circuit. For
			' example, if the start matches but the end is moved a day earlier, Chk_Ext_OBCB is
			' cleared. If either period text is not a date, CDate throws and the box is left as it
			' was.
			If Ext_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then
				
			Else
				Chk_Ext_OBCB.Checked = False
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' This runs the same test as the start-date handler, so changing either picker clears
	''' Chk_Ext_OBCB whenever the range no longer equals both period boxes.
	''' </summary>
	Private Sub Ext_EndDate_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Ext_EndDate.ValueChanged
		Try
			If Ext_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then
				
			Else
				Chk_Ext_OBCB.Checked = False
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub Chk_CostCentre1_Click(sender As System.Object, e As System.EventArgs) Handles Chk_CostCentre1.Click
		Try
			' Click runs after the check state has toggled, so the dialog opens only when the box
			' becomes checked. DB_TabPages is set before the modal dialog is shown.
			If Chk_CostCentre1.Checked = True Then
				DB_TabPages = "Extract"
				Dim SW As New Frm_InOut_Condition
				SW.ShowDialog()
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub Chk_Ext_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Ext_SelectAll.CheckedChanged
		Try
			If Chk_Ext_SelectAll.Checked = True Then
				SelectAll(Chk_Ext_VchType)
			Else
				UnSelectAll(Chk_Ext_VchType)
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	'Load the Tally groups into the parent list
	Private Sub LoadGroup()
		' Updating and alerts are switched back on at the end and on each early exit below.
		Globals.ThisAddIn.Application.ScreenUpdating = False
		Globals.ThisAddIn.Application.DisplayAlerts = False
		STartProgressBar()
		
		' All lists are emptied first. MySource is cleared here so autocomplete entries do not
		' build up across calls.
		Cbo_LedgerName.Items.Clear()
		Chk_Grpledger.Items.Clear()
		Cbo_LoadGroup.Items.Clear()
		lst.Clear()
		MySource.Clear()
		
		Cbo_LoadGroup.Items.Add("--Please Select Parent Name--")
		
		' Only this branch queries data. With the button unchecked, the method just clears the
		' lists and restores Excel settings.
		If Rb_All_Ledgers.Checked = True Then
			Dim Con As Object = Nothing
			Try
				Dim cf, tfile As String
				
				cf = Nothing
				tfile = Nothing
				cf = "$Name as [Name]"
				tfile = "Groups"
				
				Dim qt As Microsoft.Office.Interop.Excel.QueryTable
				Dim Rs As Object
				Rs = Nothing
				Try
					' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the matching
					' DSN is opened. On failure the user is told, settings are restored and the
					' method exits.
					If IntPtr.Size = 4 Then
						Con = CreateObject("ADODB.Connection")
						Con.Open("DSN=TallyODBC_9000;")
					ElseIf IntPtr.Size = 8 Then
						Con = CreateObject("ADODB.Connection")
						Con.Open("DSN=TallyODBC64_9000;")
					End If
				Catch ex As Exception
					EndProgressBar()
					MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Globals.ThisAddIn.Application.ScreenUpdating = True
					Globals.ThisAddIn.Application.DisplayAlerts = True
					Exit Sub
				End Try
				Try
					' If the recordset cannot be opened, the connection is closed before the same
					' message and exit.
					Rs = CreateObject("ADODB.Recordset")
					Rs.CursorLocation = 3
					Rs.Open("Select " & cf & " From  " & tfile & "", Con, 1, 3)
					Try
						HttpReplace()
					Catch ex As Exception
					End Try
				Catch ex As Exception
					Con.Close()
					EndProgressBar()
					MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Globals.ThisAddIn.Application.ScreenUpdating = True
					Globals.ThisAddIn.Application.DisplayAlerts = True
					Exit Sub
				End Try
				
				Try
					HttpReplace()
				Catch ex As Exception
				End Try
				Globals.ThisAddIn.Application.DisplayAlerts = False
				Globals.ThisAddIn.Application.ScreenUpdating = False
				' Sheets.Add makes the new sheet active, and the later ActiveSheet references rely
				' on that. Renaming fails silently if the name is taken.
				Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
				Try
					Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
				Catch ex As Exception
				End Try
				
				' The query table is placed at A1 of the active sheet. Refresh pulls the rows, and
				' the connection is closed right after.
				qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
				cDs = New DataSet
				
				With qt
					
					.Refresh()
					Con.Close()
					Con = Nothing
					
				End With
				
				Try
					Globals.ThisAddIn.Application.DisplayAlerts = False
					Globals.ThisAddIn.Application.Cells(1, 1).select
					Dim LastCol As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
					LastCol.Select()
					' The "$" field prefix is stripped from the header row, and A1 is then
					' overwritten with "Name".
					Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
					cf = "$Name as [Name]"
					
					Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
					
					Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
					' The selection runs from A2 down to the last filled cell before a gap. It is
					' copied so the names can be read as clipboard text, one per line.
					Dim LastRow As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown))
					LastRow.Select
					
					Globals.ThisAddIn.Application.Selection.Copy
					Dim clpbrd As String = Clipboard.GetText()
					
					Try
						clpbrd = clpbrd.Replace(Chr(34), "").Trim
						
						HttpReplace()
					Catch ex As Exception
					End Try
					
					Try
						If clpbrd = Nothing Then
						Else
							' Empty entries and names already in the combo are skipped. For
							' example, "Sales", "Sales", "" adds one "Sales". The placeholder is
							' also in Items, so a group with that exact text would be skipped.
							Dim result() As String = clpbrd.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
							For Each dynStr As String In result
								If Cbo_LoadGroup.Items.Contains(dynStr) Then
								ElseIf dynStr = Nothing Then
								Else
									Cbo_LoadGroup.Items.Add(dynStr)
									lst.Add(dynStr)
								End If
							Next
							
							Try
								MySource.AddRange(lst.ToArray)
								Cbo_LoadGroup.AutoCompleteCustomSource = MySource
								Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
								Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource
							Catch ex As Exception
							End Try
						End If
						' The index was -1 after clearing, so selecting the placeholder raises
						' Cbo_LoadGroup_SelectedIndexChanged.
						Cbo_LoadGroup.SelectedIndex = 0
					Catch ex As Exception
					End Try
					Globals.ThisAddIn.Application.DisplayAlerts = False
					' With alerts off, Excel deletes the temporary sheet without asking for
					' confirmation.
					TmpSheet.Select()
					Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
					EndProgressBar()
				Catch ex As Exception
					' On failure the temporary sheet is still removed, and settings are restored
					' inside this Catch.
					EndProgressBar()
					Try
						TmpSheet.Delete()
					Catch
					End Try
					Globals.ThisAddIn.Application.ScreenUpdating = True
					Globals.ThisAddIn.Application.DisplayAlerts = True
				End Try
				EndProgressBar()
			Catch ex As Exception
				' The outer Catch closes the connection only if it exists and its State is not 0.
				If Con IsNot Nothing AndAlso Con.State <> 0 Then Con.Close()
				EndProgressBar()
			End Try
			
		End If
		' Excel settings are restored whether or not the group query ran.
		Globals.ThisAddIn.Application.ScreenUpdating = True
		Globals.ThisAddIn.Application.DisplayAlerts = True
	End Sub

End Class
