' Pulls sales voucher amounts from an XML export service, shows them in the form's grid and then
' copies the grid onto a new Excel worksheet. Old_SalesregisterExtract builds a request in the
' shared RequestXML field from the form's radio buttons and date pickers, calls
' Response_TallyRequest, cleans the reply and parses it. Each account name is paired with the
' amount entry at the same position. Rows go into DGV_Display_Ext, an activity log entry is
' recorded unless a rerun is in progress, and the grid is pasted below a header row before the
' sheet is formatted. The grid must be filled before the sheet is built, because the copy reads
' the grid through the clipboard.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Data.OleDb

Partial Public Class Frm_SalesRegType2
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Runs one extract from start to finish. Most steps are wrapped in their own empty Try blocks,
	''' so a failing step is skipped and the rest still run. Only a connection failure, a parse
	''' failure or an outer exception stops the run with a message.
	''' </summary>
	Private Sub Old_SalesregisterExtract()
		Try
			STartProgressBar()
			' The progress bar is already running, so it is ended before returning when the start
			' date falls after the end date.
			If Dtp_StartDate_Ext.Value.Date > Dtp_EndDate_Ext.Value.Date Then
				EndProgressBar()
				MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			End If
			Dim strResponse As String = Nothing
			RequestXML = Nothing
			' Rb_TallyGateway_Ext sends no SVFROMDATE or SVTODATE, so the request carries no
			' period. Rb_Custom_Ext adds both dates. In each pair of requests, the only difference
			' between Details and Summary is ExplodeFlag: Yes for Details and No for Summary.
			If Rb_TallyGateway_Ext.Checked = True Then
				If Rb_Details_Ext.Checked = True Then
					RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""><ADD> SET: ExtractMode :""Yes""</ADD><ADD> SET: ExplodeFlag :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
				End If
				If Rb_Summary_Ext.Checked = True Then
					RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""><ADD> SET: ExtractMode :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
				End If
			ElseIf Rb_Custom_Ext.Checked = True Then

				If Rb_Details_Ext.Checked = True Then
					' Dates are written as Day/Month/Year from the integer parts of each picker,
					' with no zero padding.
					RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""><ADD> SET: ExtractMode :""Yes""</ADD><ADD> SET: ExplodeFlag :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
				End If
				If Rb_Summary_Ext.Checked = True Then
					RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""><ADD> SET: ExtractMode :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
				End If
			End If
			Try
				' The request text is kept in gReSecFld so it can be copied into ALgReSecFld for
				' the activity log further down.
				gReSecFld = RequestXML
			Catch ex As Exception

			End Try


			Try
				strResponse = Nothing
				' A failure in this call is the only exception that reports a connection error. It
				' also restores ScreenUpdating before leaving.
				strResponse = Response_TallyRequest()
				Try
					' Every question mark is removed from the reply before it is parsed.
					strResponse = strResponse.Replace("?", "")
				Catch ex As Exception

				End Try
				Try
					HttpReplace()
				Catch ex As Exception

				End Try
			Catch ex As Exception
				EndProgressBar()
				Globals.ThisAddIn.Application.ScreenUpdating = True
				MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			End Try
			Try
				HttpReplace()
			Catch ex As Exception

			End Try
			' An empty reply ends the run silently, with no sheet and no message.
			If strResponse = Nothing Then
				EndProgressBar()
				Exit Sub
			End If

			Try
				Dim actual As String
				Dim pattern As String
				Dim replacement As String
				Dim rgx As Regex
				actual = strResponse
				' Encoded carriage returns, line feeds and &quot; entities are removed. The CR+LF
				' pair is listed first, so it is removed as one match.
				pattern = "&#13;&#10;|&#10;|&#13;|&quot;"
				replacement = ""
				rgx = New Regex(pattern, RegexOptions.Compiled)
				Dim result As String = rgx.Replace(actual, replacement)
				strResponse = result
			Catch ex As Exception

			End Try
			Try
				Dim OXML As New XmlDocument()
				Dim CNL As XmlNodeList
				Dim CN As XmlNode
				Try
					' If the cleaned text will not parse directly, the response is given to
					' GetNewXMLFile and test_Db.XML under pfFolderPath is loaded instead. That
					' file is deleted after the sheet is built.
					OXML.Load(New StringReader(strResponse))
				Catch ex As Exception
					GetNewXMLFile(strResponse)
					OXML.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
				End Try
				' The path is absolute, so only a root ENVELOPE element matches.
				CNL = OXML.DocumentElement.SelectNodes("/ENVELOPE")
				Dim CH As String = ""
				For Each CN In CNL
					Dim Colcount As Integer = 0
					' DSPACCNAME and EXTRACTAMOUNT are sibling lists under the same ENVELOPE.
					' Colcount counts names and CCount counts amounts, and a row is written only
					' when both positions match. With names A and B and amounts x and y, A gets x
					' and B gets y. A name with no amount at its position gets no row.
					Dim CNL1 As XmlNodeList = CN.SelectNodes("DSPACCNAME")
					For Each CN1 As XmlNode In CNL1
						Try
							' If DSPDISPNAME is missing, the exception is swallowed and CH keeps
							' the name read for the previous account.
							CH = CN1.SelectSingleNode("DSPDISPNAME").InnerText
						Catch ex As Exception

						End Try
						Dim CCount As Integer = 0
						Try
							Dim CNL2 As XmlNodeList = CN.SelectNodes("EXTRACTAMOUNT")
							For Each CN2 As XmlNode In CNL2
								If Colcount <> CCount Then
								Else
									Dim D1 As String = Nothing
									Dim C1 As String = Nothing
									Try
										' A missing debit or credit child leaves D1 or C1 as
										' Nothing, and that cell is left empty.
										D1 = CN2.SelectSingleNode("EXTRACTDRAMT").InnerText
									Catch ex As Exception

									End Try
									Try
										C1 = CN2.SelectSingleNode("EXTRACTCRAMT").InnerText
									Catch ex As Exception

									End Try
									If Rb_Details_Ext.Checked = True Then
										' GFName names both the new worksheet and the activity log
										' entry, so it follows whichever radio button produced the
										' rows.
										GFName = "Tally_SalesExtract_Details"
										Try
											DGV_Display_Ext.Rows.Add()
											DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = CH
											' The minus sign is stripped from debits. If
											' EXTRACTDRAMT was missing, D1 is Nothing and the
											' debit cell is left empty.
											DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = If(D1 Is Nothing, Nothing, D1.Replace("-", ""))
											DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = C1
										Catch ex As Exception

										End Try
									Else
										If Rb_Summary_Ext.Checked = True Then
											GFName = "Tally_SalesExtract_Summary"
											Try
												DGV_Display_Ext.Rows.Add()
												DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = CH
												DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = If(D1 Is Nothing, Nothing, D1.Replace("-", ""))
												DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = C1
											Catch ex As Exception

											End Try
											' The Summary path increments CCount here and then
											' skips the shared increment below it. The Details
											' path reaches the shared increment instead, so each
											' amount is counted once on either path.
											CCount = CCount + 1
										End If
										Continue For
									End If
								End If
								CCount = CCount + 1

							Next
						Catch ex As Exception

						End Try
						Colcount = Colcount + 1
					Next
				Next
			Catch ex As Exception
				' A parse or navigation failure stops the run before any sheet is created.
				EndProgressBar()
				MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Globals.ThisAddIn.Application.ScreenUpdating = True
				Exit Sub
			End Try

			Try
				' When TCAAT_Rerun_Status is "Yes", the whole activity log block is skipped.
				If TCAAT_Rerun_Status = "Yes" Then
					Exit Try
				End If
				Try
					GetCompanyName()
				Catch ex As Exception

				End Try
				ALgReActualFuncName = GFName
				ALgReFirstFld = gReFirstFld
				ALgReSecFld = gReSecFld
				Try
					ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
				Catch ex As Exception

				End Try
				Try
					ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
				Catch ex As Exception

				End Try
				Try
					ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
				Catch ex As Exception

				End Try
				ALgReintFld = "Sales - Extract"

				' The ALg fields set above are shared state read by TCAAT_AddTo_Table. They must
				' be assigned before this call.
				TCAAT_AddTo_Table(1)
			Catch ex As Exception

			End Try
			If DGV_Display_Ext.RowCount = 0 Then
				' Worksheets.Add with only the After argument inserts the new sheet right after
				' the current active sheet, which then becomes active. Both branches add and
				' rename a sheet, so an empty grid still yields a named, empty sheet.
				Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
				Dim strSheetName As String
				strSheetName = GFName
				Try
					Dim VarSheetName As String
					VarSheetName = ListOfSheetNames(strSheetName)
					Globals.ThisAddIn.Application.ActiveSheet.Name = VarSheetName
				Catch
				End Try
			Else
				Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
				Dim strSheetName As String
				strSheetName = GFName
				Try
					Dim VarSheetName As String
					VarSheetName = ListOfSheetNames(strSheetName)
					Globals.ThisAddIn.Application.ActiveSheet.Name = VarSheetName
				Catch
				End Try

				Try
					Delimiters()
				Catch ex As Exception

				End Try
				For i As Integer = 0 To DGV_Display_Ext.Columns.Count - 1
					' Headers are written into row 1 from the grid's column header text, one cell
					' per column.
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display_Ext.Columns(i).HeaderText.ToString()
				Next
				With Globals.ThisAddIn.Application.ActiveSheet
					.Range("A1").EntireRow.Font.Bold = True
				End With

				' Header text is excluded from the copy because row 1 already holds the headers.
				' The system clipboard is overwritten here and cleared after the paste.
				DGV_Display_Ext.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
				DGV_Display_Ext.SelectAll()

				Dim dataObj As DataObject = DGV_Display_Ext.GetClipboardContent()
				Dim copiedText As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
				Clipboard.SetText(copiedText, TextDataFormat.UnicodeText)
				With Globals.ThisAddIn.Application.ActiveSheet
					' The target range runs from A2 down to row RowCount + 1, so 10 grid rows fill
					' sheet rows 2 to 11.
					.Range("A2:" + ConvertToLetter(DGV_Display_Ext.ColumnCount) + CStr(DGV_Display_Ext.RowCount + 1)).Select()
					.Paste()
				End With
				Clipboard.Clear()
				releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
				Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
				Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
				Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
				Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
				Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
				Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
				' Selecting row 2 before freezing keeps the header row visible while scrolling.
				Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
				With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
					.Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
					.EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
					.EntireRow.font.bold = True
				End With
				Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
				For i As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
					' Columns that autofit wider than 80 are capped at 80 and set to wrap text.
					If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
						Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
						Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
					End If
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
				Next
			End If

			Try

				' Columns B and C hold the debit and credit amounts, so both get the Comma number
				' style.
				Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
				Globals.ThisAddIn.Application.Selection.Style = "Comma"
			Catch ex As Exception

			End Try
			Try
				Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
				Globals.ThisAddIn.Application.Selection.Style = "Comma"
			Catch ex As Exception

			End Try
			Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

			Try
				Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
				Globals.ThisAddIn.Application.Selection.entirecolumn.select()
				Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
				' Columns B to Z are right-aligned for amounts. The header row is then set back to
				' left alignment below.
				Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
				Globals.ThisAddIn.Application.Selection.entirecolumn.select()
				Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
			Catch ex As Exception

			End Try
			Try
				Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
				Globals.ThisAddIn.Application.Selection.EntireRow.Select()
				Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
			Catch ex As Exception

			End Try

			Try
				EmpCol()
			Catch ex As Exception

			End Try
			Try
				EmpRow()
			Catch ex As Exception

			End Try
			EndProgressBar()
			Try
				' Removes the fallback XML file if parsing had to use it.
				If File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") = True Then
					File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
				End If
			Catch ex As Exception

			End Try
			Try
				Globals.ThisAddIn.Application.Range("A1").Select()
				Globals.ThisAddIn.Application.Selection.AutoFilter()
			Catch ex As Exception

			End Try
			Try
				HormoniseColName()
				HormoniseWorksheetName()
			Catch ex As Exception

			End Try
			Try
				' If the first five cells of row 2 are all empty, the whole sheet is cleared and
				' replaced with a single "No Records Found" message.
				If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
					Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
					Globals.ThisAddIn.Application.Selection.ClearContents()
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
					Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit()
				End If
			Catch ex As Exception

			End Try
			Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
			' The form closes first, and Excel alerts and screen updating are then restored for
			' the user.
			Me.Close()
			Globals.ThisAddIn.Application.DisplayAlerts = True
			Globals.ThisAddIn.Application.ScreenUpdating = True
		Catch ex As Exception
			' Any other failure restores alerts and screen updating before showing the message, so
			' Excel is not left frozen.
			EndProgressBar()
			Globals.ThisAddIn.Application.DisplayAlerts = True
			Globals.ThisAddIn.Application.ScreenUpdating = True
			MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
			EndProgressBar()
		End Try

	End Sub


End Class
