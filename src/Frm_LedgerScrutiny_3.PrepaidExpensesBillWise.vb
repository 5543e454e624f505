' Builds a bill-wise sheet from an exported receivables report. It sends an XML export request,
' parses the reply into seven parallel lists, and fills Dgv_Display with them, one row per bill
' date. It then copies the grid into a new worksheet through the clipboard and formats it. The
' grid is the only link between the parsing half and the Excel half, so the column order set by
' the cell indexes must match the alignment and number-style ranges applied later. When no data
' arrives, a "No Records Found" sheet is produced instead.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
	Inherits System.Windows.Forms.Form

	Private Sub PrepaidExpensesBillWise()
		' Screen updates are suspended while sheets are added and formatted; only the
		' connection-error path turns them back on here.
		Globals.ThisAddIn.Application.ScreenUpdating = False
		' The grid is unbound and emptied first, so rows from an earlier run never mix with this
		' one.
		Dgv_Display.DataSource = Nothing
		Dgv_Display.Rows.Clear()
		Try
			Dim STR As String = Nothing

			RequestXML = Nothing
			Try
				If Rb_TallyGateway.Checked = True Then
					' The gateway option sends the report request with no date variables; only the
					' opening bill amount flag is set.
					RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE>" & _
						"<ID>Overdue Receivables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
						"</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes""><ADD> SET: ShowOpBillAmt :""Yes""</ADD>" & _
						"</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
				ElseIf Rb_Custom.Checked = True Then
					' The custom option adds SVFROMDATE and SVTODATE as day/month/year without
					' zero padding, so day 5 of month 4 becomes "5/4/" followed by the year.
					RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE>" & _
						"<ID>Overdue Receivables</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
						"</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Overdue Receivables"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" & _
						"<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD> SET: ShowOpBillAmt :""Yes""</ADD>" & _
						"</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
				End If

				' Response_TallyRequest takes no argument, so the request must already be in these
				' shared fields before it is called.
				gReSecFld = RequestXML
				STR = Nothing

				'Generating Response from Request 
				STR = Response_TallyRequest()
				Try
					' Every "?" is removed before parsing. If the response is Nothing, Replace
					' throws, and the empty Catch lets the Nothing check below handle it.
					STR = STR.Replace("?", "")
				Catch ex As Exception
				End Try
				Try
					HttpReplace()
				Catch ex As Exception
				End Try
			Catch ex As Exception
				' A failure anywhere in building or sending the request closes the progress bar,
				' reports the message and leaves the procedure.
				EndProgressBar()
				MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Globals.ThisAddIn.Application.ScreenUpdating = True
				Exit Sub
			End Try
			Try
				HttpReplace()
			Catch ex As Exception
			End Try
			' In VB, comparing a String with Nothing is also true for "", so an empty reply exits
			' here as well.
			If STR = Nothing Then
				EndProgressBar()
				Exit Sub
			End If
			Try
				Dim DocXML As New XmlDocument()
				Try
					' The reply is parsed from memory first. If that fails, GetNewXMLFile is given
					' the text and the file test_Db.XML under pfFolderPath is loaded instead.
					DocXML.Load(New StringReader(STR))
				Catch ex As Exception
					GetNewXMLFile(STR)
					DocXML.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
				End Try
				' The absolute path "/ENVELOPE" matches only the root element, so the loop below
				' runs once or not at all. A root with any other name leaves the grid empty.
				Dim NodeListParent As XmlNodeList = DocXML.DocumentElement.SelectNodes("/ENVELOPE")
				Dim nodelistchild As XmlNodeList
				Dim nodelistchild1 As XmlNodeList
				Dim nodelistchild2 As XmlNodeList
				Dim nodelistchild3 As XmlNodeList
				Dim nodelistchild4 As XmlNodeList
				Dim nodelistchild5 As XmlNodeList
				Dim nodelistchild6 As XmlNodeList
				Dim BOLD As XmlNode
				Dim BOLD1 As XmlNode
				Dim BOLD2 As XmlNode
				Dim BOLD3 As XmlNode
				Dim BOLD4 As XmlNode
				Dim BOLD5 As XmlNode
				Dim BOLD6 As XmlNode
				Dim str1 As String = Nothing
				' Each ArrayList collects one field for every bill. Entries are matched by
				' position, so the Nth date, reference, party and amounts are taken to belong to
				' the same bill.
				Dim str3 As New ArrayList
				Dim str2 As String = Nothing
				Dim str4 As New ArrayList
				Dim str5 As String = Nothing
				Dim str6 As New ArrayList
				Dim str7 As String = Nothing
				Dim str8 As New ArrayList
				Dim Str9 As String = Nothing
				Dim str10 As New ArrayList
				Dim str11 As String = Nothing
				Dim str12 As New ArrayList
				Dim str30 As String = Nothing
				Dim str31 As New ArrayList
				For Each nodeParent As XmlNode In NodeListParent
					' Date, reference and party sit under BILLFIXED, while the amount and due
					' elements are direct children of ENVELOPE.
					nodelistchild = nodeParent.SelectNodes("BILLFIXED/BILLDATE")
					For Each BOLD In nodelistchild
						Try
							str1 = BOLD.InnerText
							str3.Add(str1)
						Catch ex As Exception

						End Try
					Next
					nodelistchild1 = nodeParent.SelectNodes("BILLFIXED/BILLREF")
					For Each BOLD1 In nodelistchild1
						Try
							str2 = BOLD1.InnerText
							str4.Add(str2)
						Catch ex As Exception

						End Try
					Next
					nodelistchild2 = nodeParent.SelectNodes("BILLFIXED/BILLPARTY")
					For Each BOLD2 In nodelistchild2
						Try
							str5 = BOLD2.InnerText
							str6.Add(str5)
						Catch ex As Exception

						End Try
					Next
					nodelistchild3 = nodeParent.SelectNodes("BILLOP")
					For Each BOLD3 In nodelistchild3
						Try
							str7 = BOLD3.InnerText
							str8.Add(str7)
						Catch ex As Exception

						End Try
					Next
					nodelistchild4 = nodeParent.SelectNodes("BILLCL")
					For Each BOLD4 In nodelistchild4
						Try
							Str9 = BOLD4.InnerText
							' Every hyphen is stripped from the closing amount, so "-1,200.00" is
							' stored as "1,200.00".
							Str9 = Str9.Replace("-", "")
							str10.Add(Str9)
						Catch ex As Exception

						End Try
					Next
					nodelistchild5 = nodeParent.SelectNodes("BILLDUE")
					For Each BOLD5 In nodelistchild5
						Try
							str11 = BOLD5.InnerText
							str12.Add(str11)
						Catch ex As Exception

						End Try
					Next
					nodelistchild6 = nodeParent.SelectNodes("BILLOVERDUE")
					For Each BOLD6 In nodelistchild6
						Try
							str30 = BOLD6.InnerText
							str31.Add(str30)
						Catch ex As Exception

						End Try
					Next

					' The row count follows the number of BILLDATE nodes. If another list is
					' shorter, indexing past its end throws, and that cell is left blank by its
					' Catch.
					For i As Integer = 0 To nodelistchild.Count - 1
						Dgv_Display.Rows.Add()
						Try
							Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = str3(i)
						Catch ex As Exception
						End Try
						Try
							Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = str4(i)
						Catch ex As Exception
						End Try
						Try
							Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = str6(i)
						Catch ex As Exception
						End Try
						Try
							Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = str8(i)
						Catch ex As Exception
						End Try
						Try
							Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = str10(i)
						Catch ex As Exception
						End Try
						Try
							Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = str12(i)
						Catch ex As Exception
						End Try
						Try
							Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = str31(i)
						Catch ex As Exception
						End Try
					Next
				Next
			Catch ex As Exception
				EndProgressBar()
			End Try
			' An empty grid still produces a named sheet after the active one, containing only a
			' bold "No Records Found" in A1.
			If Dgv_Display.RowCount = 0 Then
				Dim wsheetN4 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
				Dim sheetNames4 As String = "PrepaidExp_BillWise"
				Try
					Dim wsheetName4 As String = ListOfSheetNames(sheetNames4)
					Globals.ThisAddIn.Application.ActiveSheet.Name = wsheetName4
					Globals.ThisAddIn.Application.Range("A1").Select()
					Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
					Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
					Globals.ThisAddIn.Application.Range("A1").Select()
					Globals.ThisAddIn.Application.Selection.Font.Bold = True
					EndProgressBar()
					Exit Sub
				Catch ex As Exception

				End Try
			Else
				Dim wsheetN4 As Object
				Try
					' Worksheets.Add's second argument places the new sheet after the active
					' sheet. If that fails, the plain Add below puts it before the active sheet.
					wsheetN4 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
				Catch ex As Exception
					wsheetN4 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
				End Try
				Dim sheetNames4 As String = "PrepaidExp_BillWise"
				Try
					' The sheet name comes from ListOfSheetNames applied to the fixed base name,
					' and any naming error is ignored.
					Dim wsheetName4 As String = ListOfSheetNames(sheetNames4)
					Globals.ThisAddIn.Application.ActiveSheet.Name = wsheetName4
				Catch ex As Exception

				End Try
				Try
					Delimiters()
				Catch ex As Exception
				End Try

				For col As Integer = 0 To Dgv_Display.Columns.Count - 1
					' Headers are written to row 1 from the grid's HeaderText, one column per grid
					' column.
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, (col + 1)) = Dgv_Display.Columns(col).HeaderText.ToString
				Next

				Dim Summary As Object = Globals.ThisAddIn.Application.ActiveSheet
				Dim misValue As Object = System.Reflection.Missing.Value
				With Summary
					.Range("A1", misValue).EntireRow.Font.Bold = True

					' Header text is left out of the clipboard copy because row 1 already holds
					' the headers. The tab-separated text then pastes starting at A2.
					Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
					Dgv_Display.SelectAll()
					Dim dataObj As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
					Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)

					' The target spans columns 1 to ColumnCount and rows 2 to RowCount + 1. For
					' example, 7 columns and 10 rows give A2 to row 11 of the column
					' ConvertToLetter returns for 7.
					.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
					.Paste()
					Clipboard.Clear()
				End With
				releaseObject1(Summary)

				With Globals.ThisAddIn.Application.ActiveSheet.Tab
					.ColorIndex = 33
				End With

				Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

				Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
				Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
				Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
				Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
				' Row 2 is selected before freezing panes, so the frozen area is the header row
				' alone.
				Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

				Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter

				Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

				Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

				' Any used column wider than 80 after autofit is capped at 80 and set to wrap, so
				' long party names grow in height rather than width.
				For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select
					If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
						Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
						Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
					End If
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select
				Next
			End If

			Try

				' Column A (dates) and columns D to G (amounts and due figures) are right-aligned,
				' while B and C (reference and party) are left-aligned, matching the cell order
				' used when filling the grid.
				Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

				Globals.ThisAddIn.Application.Selection.entirecolumn.Select
				Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

				Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select

				Globals.ThisAddIn.Application.Selection.entirecolumn.Select
				Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

				Globals.ThisAddIn.Application.ActiveSheet.Range("D2:G2").Select

				Globals.ThisAddIn.Application.Selection.entirecolumn.Select
				Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

				Try
					Globals.ThisAddIn.Application.Range("A1").Select
					' AutoFilter is applied to the region around A1, which covers the header row
					' and the pasted data.
					Globals.ThisAddIn.Application.Selection.AutoFilter()
				Catch ex As Exception

				End Try

				Try
					HormoniseColName()

					HormoniseWorksheetName()

				Catch ex As Exception

				End Try
			Catch ex As Exception

			End Try

			Globals.ThisAddIn.Application.DisplayAlerts = False

			Globals.ThisAddIn.Application.ScreenUpdating = False

			Try
				Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
				Globals.ThisAddIn.Application.Selection.EntireRow.Select
				Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter

				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

			Catch ex As Exception

			End Try
			EndProgressBar()


			Try
				' The Comma style is applied to D and E, which hold the opening and closing
				' amounts from BILLOP and BILLCL.
				Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select

				Globals.ThisAddIn.Application.Selection.Style = "Comma"
			Catch ex As Exception

			End Try

			Try
				' If row 2 is blank in columns A to E, nothing useful was pasted. The whole sheet
				' grid is cleared and replaced with the "No Records Found" message.
				If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
					Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
					Globals.ThisAddIn.Application.Selection.ClearContents()
					Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
					Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
				End If
			Catch ex As Exception

			End Try

			Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
			EndProgressBar()
		Catch ex As Exception
			' Any error not handled above ends the procedure silently after closing the progress
			' bar.
			EndProgressBar()
		End Try
	End Sub
End Class
