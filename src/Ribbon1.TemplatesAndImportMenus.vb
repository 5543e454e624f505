' Ribbon click handlers that open the template, conversion, Schedule III and import dialogs, plus
' the checks that gate the import dialogs. Every handler works through shared flags:
' e2TallySoftPro_Status and e2TPro_Click are set from the clicked button's Id and reset to
' False/"No" after the dialog closes. The import handlers run their gates in a fixed order:
' OneDrive or multiple instance, then read-only, then empty workbook, then CrushTally, and only
' then open their form. After a dialog closes, each handler calls e2TSoft_UpdateMostUsedFunctions
' and queues GlobalFunctions.Add_MixPanel with the button, group and menu labels on a background
' task.
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualBasic.Devices
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Security.Policy
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Text
Imports Microsoft
Imports Microsoft.Office.Tools
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Drawing.Imaging
Imports System.Globalization.CultureInfo
Imports Mixpanel
Imports System.Threading.Tasks
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data
Imports WINCER_PF

Partial Public Class Ribbon1
	Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

	''' <summary>
	''' Alerts and screen updating are switched off for the whole handler and switched back on after
	''' the Try. That happens whether or not an exception reached the outer Catch, which also
	''' restores them.
	''' </summary>
	Private Sub Mnu_ScheduleIII_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ScheduleIII.Click
		Globals.ThisAddIn.Application.DisplayAlerts = False
		Globals.ThisAddIn.Application.ScreenUpdating = False
		Try
			' TallyCrush sets the shared CrushTally; when it comes back "Yes" the report dialog is
			' skipped, but the restore and telemetry steps below still run.
			TallyCrush()
			If CrushTally = "Yes" Then
			Else
				Try
					Dim ScheduleI As New Frm_ScheduleIIIReports
					ScheduleI.ShowDialog()
				Catch ex As Exception
					MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
				End Try
			End If
		Catch ex As Exception
			Globals.ThisAddIn.Application.DisplayAlerts = True
			Globals.ThisAddIn.Application.ScreenUpdating = True
		End Try
		Globals.ThisAddIn.Application.DisplayAlerts = True
		Globals.ThisAddIn.Application.ScreenUpdating = True
		Try
			' The telemetry call runs on a thread-pool task and is not awaited, so the ribbon
			' returns without waiting for it; this Catch only sees errors raised while starting
			' the task.
			Task.Run(Function() GlobalFunctions.Add_MixPanel(Mnu_TCAAT_ScheduleIII.Label, Grp_TCAAT_ExportFromTally.Label, ""))
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Writes its answer into the shared File_ReadOnlyStatus instead of returning it, so callers
	''' must read that field right after the call. Any exception, such as there being no active
	''' workbook, leaves it at "No".
	''' </summary>
	Public Shared Sub VerifyWhetherExcelReadOnly()
		File_ReadOnlyStatus = "No"
		Try
			If Globals.ThisAddIn.Application.ActiveWorkbook.ReadOnly = True Then
				File_ReadOnlyStatus = "Yes"
				MessageBox.Show("This function cannot be performed on Read-only files. Please save the file with a separate name to perform the funciton.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			Else
				File_ReadOnlyStatus = "No"
			End If
		Catch ex As Exception
			File_ReadOnlyStatus = "No"
		End Try
	End Sub
	''' <summary>
	''' Tests the active sheet's name against a fixed set of punctuation characters. If one is found
	''' and the user agrees, the sheet is duplicated and the duplicate is renamed; the original
	''' sheet keeps its name.
	''' </summary>
	Private Sub IdentifyAndRemove_SpecialCharactersFromWorkSheet()
		Globals.ThisAddIn.Application.DisplayAlerts = False
		Dim WorkSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
		' A name containing only characters outside this list, such as a space, does not trigger
		' the prompt, even though the regex below would remove it.
		If WorkSheetName.Contains("'") = True Or WorkSheetName.Contains("-") = True Or WorkSheetName.Contains(".") = True Or WorkSheetName.Contains(",") = True _
			Or WorkSheetName.Contains("@") = True Or WorkSheetName.Contains("!") = True Or WorkSheetName.Contains("#") = True Or WorkSheetName.Contains("$") = True _
			Or WorkSheetName.Contains("%") = True Or WorkSheetName.Contains("^") = True Or WorkSheetName.Contains("&") = True Or WorkSheetName.Contains("*") = True _
			Or WorkSheetName.Contains("`") = True Or WorkSheetName.Contains("@") = True Or WorkSheetName.Contains("!") = True Or WorkSheetName.Contains("#") = True _
			Or WorkSheetName.Contains("$") = True Or WorkSheetName.Contains("%") = True Or WorkSheetName.Contains("^") = True Or WorkSheetName.Contains("&") = True _
			Or WorkSheetName.Contains("*") = True Or WorkSheetName.Contains("`") = True Then

			Dim RemoveSpecCharWorksheet = MessageBox.Show("Active worksheet is having special characters. Do you want to remove special characters?" &
									vbNewLine & "Click Yes to create copy of worksheet & remove special character." & vbNewLine & "Click No to cancel.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
			If RemoveSpecCharWorksheet = DialogResult.Yes Then
				processThread.Show("Harmonising worksheet name...Please Wait")
				Try
					Globals.ThisAddIn.Application.Sheets(If(WorkSheetName, "")).Select
					' The copy is placed after the active sheet and becomes the active sheet,
					' which is why the next lines rename and save ActiveSheet rather than the
					' original.
					Globals.ThisAddIn.Application.Sheets(If(WorkSheetName, "")).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
					Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName & "_Copy"
					Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
					Globals.ThisAddIn.Application.ActiveWorkbook.Save()
				Catch ex As Exception

				End Try
				Try
					Globals.ThisAddIn.Application.DisplayAlerts = False
					Dim WorkSheetName_aread As String = Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Name.ToString
					' Everything except ASCII letters, digits and underscore is dropped. For
					' example, "Sales-24" is copied as "Sales-24_Copy" and then renamed
					' "Sales24_Copy".
					Dim SheetName_WithoutSpecialChar As String = System.Text.RegularExpressions.Regex.Replace(WorkSheetName_aread, "[^A-Za-z0-9_]", "")
					Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Name = SheetName_WithoutSpecialChar
					Globals.ThisAddIn.Application.ActiveWorkbook.Save()
				Catch ex As Exception

				End Try
				' The progress window closes after both Try blocks, so it closes even if the copy
				' or the rename failed silently.
				processThread.Close()
			ElseIf RemoveSpecCharWorksheet = DialogResult.No Then
				Exit Sub
			End If
		End If
	End Sub
	''' <summary>
	''' The Pro flags are set only for the "Mnu_TemplatesMasters_Pro" Id; for any other Id they keep
	''' whatever value they already had until the resets after the dialog.
	''' </summary>
	Private Sub Mnu_TemplatesMasters_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_MastersTemplate.Click
		Dim btnClick As RibbonButton = TryCast(sender, RibbonButton)
		If btnClick.Id = "Mnu_TemplatesMasters_Pro" Then
			e2TallySoftPro_Status = True
			e2TPro_Click = "Yes"
		End If
		Try
			Try
				' Must run before the AppActivate below, because HideFileExtension decides whether
				' ".xlsx" is appended to openfilenametoactivate to match the workbook name Excel
				' knows.
				CheckHideFileExtOption()
			Catch ex As Exception

			End Try
			' The shared TypeOfTemplates is set before the dialog opens; the same form is reused
			' for Vouchers with a different value.
			TypeOfTemplates = "Masters"
			Dim Obj_Masters As New Frm_SelectIntegrated
			Obj_Masters.Text = "Masters"
			' The update option is shown for Masters only; the Vouchers handler hides it on the
			' same form.
			Obj_Masters.rb_Update.Visible = True
			Obj_Masters.ShowDialog()
			Try
				' Brings Excel back to the front by the caption of the workbook named in
				' openfilenametoactivate; a wrong name only raises an exception, which is ignored.
				AppActivate(Globals.ThisAddIn.Application.Workbooks(openfilenametoactivate & HideFileExtension).Application.Caption)
			Catch ex As Exception

			End Try
		Catch ex As Exception

		End Try
		e2TSoft_UpdateMostUsedFunctions("Masters", "", "Templates")
		' Resetting both flags here means the next click starts as non-Pro unless its own button
		' Id sets them again.
		e2TallySoftPro_Status = False
		e2TPro_Click = "No"
		Try
			Task.Run(Function() GlobalFunctions.Add_MixPanel(Mnu_TCAAT_MastersTemplate.Label, Group_TCAAT_ImportToTally.Label, Mnu_TCAAT_SampleTemplates.Label))
		Catch ex As Exception

		End Try
	End Sub
	Private Sub Mnu_TemplatesVouchers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_VouchersTemplate.Click
		Dim btnClick As RibbonButton = TryCast(sender, RibbonButton)
		' Unlike the Masters handler, a plain button Id clears the flags explicitly here.
		If btnClick.Id = "Mnu_TemplatesVouchers" Then
			e2TallySoftPro_Status = False
			e2TPro_Click = "No"
		ElseIf btnClick.Id = "Mnu_TemplatesVouchers_Pro" Then
			e2TallySoftPro_Status = True
			e2TPro_Click = "Yes"
		End If
		Try

			TypeOfTemplates = "Vouchers"
			Dim ObjVouchers As New Frm_SelectIntegrated
			ObjVouchers.Text = "Vouchers"
			ObjVouchers.rb_Update.Visible = False
			ObjVouchers.ShowDialog()
			Try
				' No CheckHideFileExtOption call comes first in this handler, so the suffix is
				' whatever an earlier call left in HideFileExtension, or "" if it has never run.
				AppActivate(Globals.ThisAddIn.Application.Workbooks(openfilenametoactivate & HideFileExtension).Application.Caption)
			Catch ex As Exception

			End Try
		Catch ex As Exception

		End Try
		e2TSoft_UpdateMostUsedFunctions("Vouchers", "", "Templates")
		e2TallySoftPro_Status = False
		e2TPro_Click = "No"
		Try
			Task.Run(Function() GlobalFunctions.Add_MixPanel(Mnu_TCAAT_VouchersTemplate.Label, Group_TCAAT_ImportToTally.Label, Mnu_TCAAT_SampleTemplates.Label))
		Catch ex As Exception

		End Try
	End Sub
	Private Sub Btn_TemplateForConvertData_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_DataConversion.Click
		Dim btnClick As RibbonButton = TryCast(sender, RibbonButton)
		If btnClick.Id = "btn_TemplateForConvertData_Pro" Then
			e2TallySoftPro_Status = True
			e2TPro_Click = "Yes"
		End If
		Dim ObjTemplateForConvertData As New Frm_TemplateForConvertData
		ObjTemplateForConvertData.ShowDialog()
		Try
			' Reactivates by the active workbook's caption instead of openfilenametoactivate, so
			' HideFileExtension is not involved here.
			AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
		Catch ex As Exception

		End Try
		e2TSoft_UpdateMostUsedFunctions("Formats", "", "Convert2Vouchers")
		e2TallySoftPro_Status = False
		e2TPro_Click = "No"
		Try
			Task.Run(Function() GlobalFunctions.Add_MixPanel(Mnu_TCAAT_DataConversion.Label, Group_TCAAT_ImportToTally.Label, Mnu_TCAAT_SampleTemplates.Label))
		Catch ex As Exception

		End Try
	End Sub
	Private Sub Mnu_E2T_ImportMasters_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ImportMasters.Click
		Dim btnClick As RibbonButton = TryCast(sender, RibbonButton)
		If btnClick.Id = "Mnu_Import2Tally_Masters" Then
			e2TallySoftPro_Status = False
		ElseIf btnClick.Id = "Mnu_Import2Tally_Masters_Pro" Then
			e2TallySoftPro_Status = True
			e2TPro_Click = "Yes"
		End If
		Try
			' Verify_WhetherFileSavedInOneDrive sets the shared File_StoredInOneDrive; either that
			' or Multiple_InstanceStatus being "Yes" stops the import before any workbook checks.
			Verify_WhetherFileSavedInOneDrive()
			If File_StoredInOneDrive = "Yes" Or Multiple_InstanceStatus = "Yes" Then
				e2TallySoftPro_Status = False
				e2TPro_Click = "No"
				Exit Sub
			End If
		Catch ex As Exception

		End Try
		' Called outside the Try so its message box is shown first, then its File_ReadOnlyStatus
		' result is checked.
		VerifyWhetherExcelReadOnly()
		Try
			If File_ReadOnlyStatus = "Yes" Then
				e2TallySoftPro_Status = False
				e2TPro_Click = "No"
				Exit Sub
			End If
		Catch ex As Exception

		End Try

		ValidateWorkbookIsNotEmpty()
		' In the empty-workbook case only the message is shown; the Pro flags, usage update and
		' telemetry below are skipped.
		If (Not NotEmpty) Then
			MessageBox.Show("The current workbook is empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
		Else
			Try
				TallyCrush()
				If CrushTally = "Yes" Then
				Else
					' The sheet active at the click is remembered, because
					' load_Sheets_with_Masters runs first, and the sheet is reselected before and
					' after the dialog so the user returns to it.
					Dim ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
					ValidateOrImport = "Import"
					Dim importMasters As New Frm_importIntegratedMasters
					importMasters.load_Sheets_with_Masters()
					Try
						importMasters.CheckIfTemplateForAlterOption()
					Catch ex As Exception

					End Try
					' sheetNamescontainingMasters is filled by load_Sheets_with_Masters; an empty
					' list ends the handler with alerts and screen updating restored and the Pro
					' flags cleared.
					If importMasters.sheetNamescontainingMasters.Count = 0 Then
						MessageBox.Show("Current workbook does not contain Masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
						Try
							AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
						Catch ex As Exception

						End Try
						Globals.ThisAddIn.Application.DisplayAlerts = True
						Globals.ThisAddIn.Application.ScreenUpdating = True
						e2TallySoftPro_Status = False
						e2TPro_Click = "No"
						Exit Sub
					End If
					Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Select
					importMasters.Text = "Masters"
					importMasters.ShowDialog()
					Try
						AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
					Catch ex As Exception

					End Try
					Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Select
				End If
			Catch ex As Exception
				MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
			e2TSoft_UpdateMostUsedFunctions("Masters", "", "Import2Tally")
			e2TallySoftPro_Status = False
			e2TPro_Click = "No"
			Globals.ThisAddIn.Application.DisplayAlerts = True
			Globals.ThisAddIn.Application.ScreenUpdating = True
			Try
				Task.Run(Function() GlobalFunctions.Add_MixPanel(Mnu_TCAAT_ImportMasters.Label, Group_TCAAT_ImportToTally.Label, ""))
			Catch ex As Exception

			End Try
		End If
	End Sub
	Private Sub Mnu_E2T_ImportVouchers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ImportVouchers.Click
		Dim btnClick As RibbonButton = TryCast(sender, RibbonButton)
		If btnClick.Id = "Mnu_Import2Tally_Vouchers" Then
			e2TallySoftPro_Status = False
		ElseIf btnClick.Id = "Mnu_Import2Tally_Vouchers_Pro" Then
			e2TallySoftPro_Status = True
			e2TPro_Click = "Yes"
		End If
		Try
			Verify_WhetherFileSavedInOneDrive()
			If File_StoredInOneDrive = "Yes" Or Multiple_InstanceStatus = "Yes" Then
				e2TallySoftPro_Status = False
				e2TPro_Click = "No"
				Exit Sub
			End If
		Catch ex As Exception

		End Try
		VerifyWhetherExcelReadOnly()
		Try
			If File_ReadOnlyStatus = "Yes" Then
				e2TallySoftPro_Status = False
				e2TPro_Click = "No"
				Exit Sub
			End If
		Catch ex As Exception

		End Try
		' The ActLog fields are cleared for each voucher import, and Activesheetselected keeps the
		' starting sheet so it can be reselected after the dialog.
		ActLogWorkbookName = ""
		ActLogWorkSheetName = ""
		ActLogFilePath = ""
		Activesheetselected = Globals.ThisAddIn.Application.ActiveSheet.Name
		ValidateWorkbookIsNotEmpty()
		If (Not NotEmpty) Then
			MessageBox.Show("The current workbook is empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
		Else
			Try

				TallyCrush()
				If CrushTally = "Yes" Then
				Else
					ValidateOrImport = "Import"
					Dim ImportVouchers As New Frm_ImportIntegratedVouchers
					ImportVouchers.Text = "Vouchers"
					Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Select
					' The check reads row 1 of the active sheet, so the remembered sheet is
					' selected just before it.
					Dim ValidIfVouchersExist As Boolean = ValidateIfVouchersSelected()
					If ValidIfVouchersExist = True Then
						ImportVouchers.ShowDialog()
						Try
							AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
						Catch ex As Exception

						End Try
					Else
						' This early exit restores alerts and screen updating itself, because the
						' shared restore lines below are never reached.
						Globals.ThisAddIn.Application.ScreenUpdating = True
						Globals.ThisAddIn.Application.DisplayAlerts = True
						MessageBox.Show("The current worksheet does not contain vouchers.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
						Try
							AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
						Catch ex As Exception

						End Try
						e2TallySoftPro_Status = False
						e2TPro_Click = "No"
						Exit Sub
					End If
				End If
				Globals.ThisAddIn.Application.Worksheets(Activesheetselected).Select
			Catch ex As Exception

			End Try
			e2TSoft_UpdateMostUsedFunctions("Vouchers", "", "Import2Tally")
			e2TallySoftPro_Status = False
			e2TPro_Click = "No"
			Globals.ThisAddIn.Application.DisplayAlerts = True
			Globals.ThisAddIn.Application.ScreenUpdating = True
			Try
				Task.Run(Function() GlobalFunctions.Add_MixPanel(Mnu_TCAAT_ImportVouchers.Label, Group_TCAAT_ImportToTally.Label, ""))
			Catch ex As Exception

			End Try
		End If
	End Sub
	''' <summary>Set while a conversion runs from a Pro button; cleared when its dialog closes.</summary>
	Private syviTorPro_Status As Boolean
	''' <summary>"" when Windows hides known file extensions, else ".xlsx": what a workbook's caption name needs.</summary>
	Private HideFileExtension As String = ""
	''' <summary>
	''' Written only by ValidateWorkbookIsNotEmpty and read by both import handlers immediately
	''' after that call.
	''' </summary>
	Private NotEmpty As Boolean

	Private Sub CheckHideFileExtOption()
		' GetValue returns the default 1 when the HideFileExt value is absent, and Nothing when
		' the key itself is missing; both end as "" below.
		Dim hide As Object = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced", "HideFileExt", 1)
		' Example: a registry value of 0 gives ".xlsx", so a workbook opened as "Book1" is looked
		' up as "Book1.xlsx"; a value of 1 keeps the bare "Book1".
		HideFileExtension = If(hide IsNot Nothing AndAlso CInt(hide) = 0, ".xlsx", "")
	End Sub

	''' <summary>Sets NotEmpty: True when any sheet of the active workbook holds a value.</summary>
	Private Sub ValidateWorkbookIsNotEmpty()
		NotEmpty = False
		For Each sh As Object In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
			' CountA counts any non-empty cell, formulas included, and the loop stops at the first
			' sheet with a count above zero. With three sheets where only the second holds data,
			' the third is never scanned.
			If Globals.ThisAddIn.Application.WorksheetFunction.CountA(sh.Cells) <> 0 Then NotEmpty = True : Exit For
		Next
	End Sub

	''' <summary>True when row 1 of the active sheet has the vouchers' "Trans Id" heading.</summary>
	Private Function ValidateIfVouchersSelected() As Boolean
		' Value on a multi-cell range gives a two-dimensional array, and For Each walks all 26
		' cells; blank cells come back as Nothing and are skipped.
		For Each heading As Object In Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Z1").Value
			' The match is exact and case-sensitive: "Trans Id" in Z1 is found, but "Trans ID", or
			' a heading in AA1, is not.
			If heading IsNot Nothing AndAlso heading.ToString = "Trans Id" Then Return True
		Next
		Return False
	End Function
End Class
