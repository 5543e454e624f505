' Builds a Sales Vouchers export request, passes it to Response_TallyRequest, and turns the XML
' reply into rows of DGV_Display. The grid is then copied through the clipboard into a new Excel
' worksheet, formatted, reshaped and filtered. RequestXML is assigned before Response_TallyRequest
' is called, and gReSecFld gets a copy of it. The shared fields Result, GFName and pfFolderPath
' are also read or written along the way. The grid is the handoff between parsing and the sheet:
' every value reaches Excel only through DGV_Display, so its column order (0 to 9) fixes the
' sheet's column order.
Imports System.IO
Imports System.Text.RegularExpressions

Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Partial Public Class Frm_SalesRegister4Zen
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Runs in four stages: request, clean and parse the reply, fill the grid, then write and
	''' reshape the sheet. Each failure in the first two stages ends the run with a message box.
	''' Most later steps sit in their own empty Try blocks, so a failing step is skipped and the run
	''' goes on.
	''' </summary>
	Private Sub Code4InventoryDetails()
		DGV_Display.Rows.Clear()
		' Screen updating and alerts are switched off before any sheet work, so adding, renaming
		' and deleting below neither redraws nor prompts. Only the two early error paths turn
		' ScreenUpdating back on.
		Globals.ThisAddIn.Application.ScreenUpdating = False
		Globals.ThisAddIn.Application.DisplayAlerts = False
		Try
			STartProgressBar()
			Dim responce As String = Nothing
			RequestXML = Nothing
			Dim DSPShowGP As String = Nothing
			Dim COLREGWithPartyAddress As String = Nothing
			Dim COLREGWithVchType As String = Nothing
			Dim COLREGWithVchNo As String = Nothing
			Dim COLREGWithBookSlNo As String = Nothing
			Dim COLREGWithBookName As String = Nothing
			Dim COLREGWithVchRef As String = Nothing
			Dim COLREGWithPrtyName As String = Nothing
			Dim COLREGWithSTNo As String = Nothing
			Dim COLREGWithPANNo As String = Nothing
			Dim COLREGWithCSTNo As String = Nothing
			Dim COLREGWithServiceTaxNo As String = Nothing
			Dim COLREGWithExciseRegNo As String = Nothing
			Dim COLREGWithNarr As String = Nothing
			Dim COLREGWithOrders As String = Nothing
			Dim COLREGWithRcptDespatch As String = Nothing
			Dim COLREGWithImportExport As String = Nothing
			Dim COLREGWithQty As String = Nothing
			Dim COLREGWithAltUnit As String = Nothing
			Dim COLREGWithRate As String = Nothing
			Dim COLREGWithAmount As String = Nothing
			' Every register flag is fixed to "Yes", and each is written as-is after "SET: <name>
			' :" in the request. Changing a flag's value changes only that one ADD line.
			DSPShowGP = "Yes"
			COLREGWithPartyAddress = "Yes"
			COLREGWithVchType = "Yes"
			COLREGWithVchNo = "Yes"
			COLREGWithBookSlNo = "Yes"
			COLREGWithBookName = "Yes"
			COLREGWithVchRef = "Yes"
			COLREGWithPrtyName = "Yes"
			COLREGWithSTNo = "Yes"
			COLREGWithServiceTaxNo = "Yes"
			COLREGWithPANNo = "Yes"
			COLREGWithCSTNo = "Yes"
			COLREGWithExciseRegNo = "Yes"
			COLREGWithNarr = "Yes"
			COLREGWithOrders = "Yes"
			COLREGWithRcptDespatch = "Yes"
			COLREGWithImportExport = "Yes"
			COLREGWithQty = "Yes"
			COLREGWithAltUnit = "Yes"
			COLREGWithRate = "Yes"
			COLREGWithAmount = "Yes"
			Try
				' If neither option button is checked, RequestXML stays Nothing from the reset
				' above, and the request is still sent.
				If Rb_TallyGateway_Vch.Checked = True Then
					' Export of the "Sales Vouchers" report in XML, modified through an inline TDL
					' message so it is columnar, carries the GSTIN and the flagged columns, and is
					' exploded. This branch sends no date range.
					RequestXML = "<ENVELOPE>" & _
										   "<HEADER>" & _
										   "<VERSION>1</VERSION>" & _
										   "<TALLYREQUEST>Export</TALLYREQUEST>" & _
										   "<TYPE>Data</TYPE>" & _
										   "<ID>Sales Vouchers</ID>" & _
										   "</HEADER>" & _
										   "<BODY>" & _
										   "<DESC>" & _
										   "<STATICVARIABLES>" & _
										  "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
										   "</STATICVARIABLES>" & _
										   "<TDL>" & _
										   "<TDLMESSAGE>" & _
										  "<REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes"">" & _
										  "<ADD> SET: ColumnarDayBook :""Yes""</ADD>" & _
										  "<ADD> SET: COLREGWithGSTIN :""Yes""</ADD>" & _
										  "<ADD> SET: DSPShowGP :" & DSPShowGP & "</ADD>" & _
										  "<ADD> SET: COLREGWithPartyAddress :" & COLREGWithPartyAddress & "</ADD>" & _
										  "<ADD> SET: COLREGWithVchType :" & COLREGWithVchType & "</ADD>" & _
										  "<ADD> SET: COLREGWithVchNo :" & COLREGWithVchNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithBookSlNo :" & COLREGWithBookSlNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithBookName :" & COLREGWithBookName & "</ADD>" & _
										  "<ADD> SET: COLREGWithVchRef :" & COLREGWithVchRef & "</ADD>" & _
										  "<ADD> SET: COLREGWithPrtyName :" & COLREGWithPrtyName & "</ADD>" & _
										  "<ADD> SET: COLREGWithSTNo :" & COLREGWithSTNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithServiceTaxNo :" & COLREGWithServiceTaxNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithPANNo :" & COLREGWithPANNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithCSTNo :" & COLREGWithCSTNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithExciseRegNo :" & COLREGWithExciseRegNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithNarr :" & COLREGWithNarr & "</ADD>" & _
										  "<ADD> SET: COLREGWithOrders :" & COLREGWithOrders & "</ADD>" & _
										  "<ADD> SET: COLREGWithRcptDespatch :" & COLREGWithRcptDespatch & "</ADD>" & _
										  "<ADD> SET: COLREGWithImportExport :" & COLREGWithImportExport & "</ADD>" & _
										  "<ADD> SET: COLREGWithQty :" & COLREGWithQty & "</ADD>" & _
										  "<ADD> SET: COLREGWithAltUnit :" & COLREGWithAltUnit & "</ADD>" & _
										  "<ADD> SET: COLREGWithRate :" & COLREGWithRate & "</ADD>" & _
										  "<ADD> SET: COLREGWithAmount :" & COLREGWithAmount & "</ADD>" & _
										   "<ADD> SET: ExplodeFlag :""Yes""</ADD>" & _
										   "</REPORT>" & _
										   "</TDLMESSAGE>" & _
										   "</TDL>" & _
										   "</DESC>" & _
										   "</BODY>" & _
										   "</ENVELOPE>"
				ElseIf Rb_Custom_Vch.Checked = True Then
					' Same request as above plus SVFROMDATE and SVTODATE, built as day/month/year
					' with no zero padding. For example, 5 March 2021 becomes "5/3/2021".
					RequestXML = "<ENVELOPE>" & _
										   "<HEADER>" & _
										   "<VERSION>1</VERSION>" & _
										   "<TALLYREQUEST>Export</TALLYREQUEST>" & _
										   "<TYPE>Data</TYPE>" & _
										   "<ID>Sales Vouchers</ID>" & _
										   "</HEADER>" & _
										   "<BODY>" & _
										   "<DESC>" & _
										   "<STATICVARIABLES>" & _
										  "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
										  "<SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Vch.Value.Day & "/" & Dtp_StartDate_Vch.Value.Month & "/" & Dtp_StartDate_Vch.Value.Year & "</SVFROMDATE>" & _
										  "<SVTODATE TYPE=""Date"">" & Dtp_EndDate_Vch.Value.Day & "/" & Dtp_EndDate_Vch.Value.Month & "/" & Dtp_EndDate_Vch.Value.Year & "</SVTODATE>" & _
										   "</STATICVARIABLES>" & _
										   "<TDL>" & _
										   "<TDLMESSAGE>" & _
										  "<REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes"">" & _
										  "<ADD> SET: ColumnarDayBook :""Yes""</ADD>" & _
										  "<ADD> SET: COLREGWithGSTIN :""Yes""</ADD>" & _
										  "<ADD> SET: DSPShowGP :" & DSPShowGP & "</ADD>" & _
										  "<ADD> SET: COLREGWithPartyAddress :" & COLREGWithPartyAddress & "</ADD>" & _
										  "<ADD> SET: COLREGWithVchType :" & COLREGWithVchType & "</ADD>" & _
										  "<ADD> SET: COLREGWithVchNo :" & COLREGWithVchNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithBookSlNo :" & COLREGWithBookSlNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithBookName :" & COLREGWithBookName & "</ADD>" & _
										  "<ADD> SET: COLREGWithVchRef :" & COLREGWithVchRef & "</ADD>" & _
										  "<ADD> SET: COLREGWithPrtyName :" & COLREGWithPrtyName & "</ADD>" & _
										  "<ADD> SET: COLREGWithSTNo :" & COLREGWithSTNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithServiceTaxNo :" & COLREGWithServiceTaxNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithPANNo :" & COLREGWithPANNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithCSTNo :" & COLREGWithCSTNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithExciseRegNo :" & COLREGWithExciseRegNo & "</ADD>" & _
										  "<ADD> SET: COLREGWithNarr :" & COLREGWithNarr & "</ADD>" & _
										  "<ADD> SET: COLREGWithOrders :" & COLREGWithOrders & "</ADD>" & _
										  "<ADD> SET: COLREGWithRcptDespatch :" & COLREGWithRcptDespatch & "</ADD>" & _
										  "<ADD> SET: COLREGWithImportExport :" & COLREGWithImportExport & "</ADD>" & _
										  "<ADD> SET: COLREGWithQty :" & COLREGWithQty & "</ADD>" & _
										  "<ADD> SET: COLREGWithAltUnit :" & COLREGWithAltUnit & "</ADD>" & _
										  "<ADD> SET: COLREGWithRate :" & COLREGWithRate & "</ADD>" & _
										  "<ADD> SET: COLREGWithAmount :" & COLREGWithAmount & "</ADD>" & _
										   "<ADD> SET: ExplodeFlag :""Yes""</ADD>" & _
										   "</REPORT>" & _
										   "</TDLMESSAGE>" & _
										   "</TDL>" & _
										   "</DESC>" & _
										   "</BODY>" & _
										   "</ENVELOPE>"
				End If
				Try
					' Keeps a copy of the request text in the shared field gReSecFld; a failure
					' here is ignored.
					gReSecFld = RequestXML
				Catch ex As Exception
				End Try
				responce = Nothing
				' Every "?" is removed from the reply. If the reply is Nothing, Replace throws,
				' the empty Catch swallows it, and responce stays Nothing for the check below.
				responce = Response_TallyRequest()
				Try
					responce = responce.Replace("?", "")
				Catch ex As Exception
				End Try
				Try
					' HttpReplace runs here and again after this block, both times with errors
					' ignored. It therefore runs twice when the request succeeds.
					HttpReplace()
				Catch ex As Exception

				End Try
			Catch ex As Exception
				' A failure while building or sending the request ends here. The progress bar is
				' closed, screen updating is restored and the message is shown before leaving.
				EndProgressBar()
				Globals.ThisAddIn.Application.ScreenUpdating = True
				MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			End Try
			Try
				HttpReplace()
			Catch ex As Exception
			End Try
			' A String compared with "=" to Nothing is also True for "", so both a missing and an
			' empty reply end the run here without a message.
			If responce = Nothing Then
				EndProgressBar()
				Exit Sub
			End If
			Try 'Rep_New_2nov20
				Dim rx As String = responce 'Rep_New_2nov20
				' Removes encoded CR/LF pairs, lone LF or CR, and &quot; entities, so they never
				' reach the cell text. For example, "Main&#13;&#10;Road" becomes "MainRoad" and
				' "&quot;A&quot;" becomes "A".
				Dim Regex1 As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled) 'Rep_New_2nov20
				Dim stp4 As String = Regex1.Replace(rx, "") 'Rep_New_2nov20
				responce = stp4 'Rep_New_2nov20
			Catch ex As Exception 'Rep_New_2nov20
			End Try 'Rep_New_2nov20

			Try 'critical charafter
				' Chr(5) is a control character that XML 1.0 does not allow, so one left in the
				' text would make the Load below fail. It is replaced by a space.
				responce = responce.Replace(Chr(5), " ")
			Catch ex As Exception 'critical charafter
			End Try 'critical charafter

			Try
				Dim doc As New Xml.XmlDocument
				Try
					' Parses the cleaned text directly. If that throws, GetNewXMLFile is given the
					' text and the document is loaded from test_Db.XML under pfFolderPath. That
					' same path is deleted after the sheet is built.
					doc.Load(New StringReader(responce))
				Catch ex As Exception
					GetNewXMLFile(responce)
					doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
				End Try


				Dim customers As Xml.XmlNodeList
				' "/ENVELOPE" is an absolute path that matches only the document element, so this
				' loop runs once, or not at all if the root has another name.
				customers = doc.DocumentElement.SelectNodes("/ENVELOPE")
				For Each Book As Xml.XmlNode In customers

					Dim VChDate As Xml.XmlNodeList
					' Each field is read into its own list, in document order. The lists are later
					' paired by index, so the i-th entry of each list is treated as one voucher
					' row.
					VChDate = Book.SelectNodes("DBCFIXED/DBCDATE")
					Dim DBCDATE As String = Nothing
					Dim ArDBCDATE As New ArrayList
					For Each cust As Xml.XmlNode In VChDate
						Try

							' An empty date repeats the last non-empty one, so dates "1-Apr", "",
							' "" give three rows dated "1-Apr". An empty first date adds Nothing.
							' The two Result assignments leave the shared field holding the
							' carried value.
							If cust.InnerText <> "" Then
								DBCDATE = cust.InnerText
							Else
								Result = cust.InnerText
								Result = DBCDATE
							End If
							ArDBCDATE.Add(DBCDATE)
						Catch ex As Exception

						End Try
					Next

					Dim VchType As Xml.XmlNodeList
					VchType = Book.SelectNodes("DBCVCHTYPE")
					Dim DBCVCHTYPE As String = Nothing
					Dim ArDBCVCHTYPE As New ArrayList
					For Each cust As Xml.XmlNode In VchType
						Try

							' Same carry-forward as the dates: an empty voucher type takes the
							' previous row's type.
							If cust.InnerText <> "" Then
								DBCVCHTYPE = cust.InnerText
							Else
								Result = cust.InnerText
								Result = DBCVCHTYPE
							End If
							ArDBCVCHTYPE.Add(DBCVCHTYPE)
						Catch ex As Exception

						End Try
					Next


					Dim VChNo As Xml.XmlNodeList
					VChNo = Book.SelectNodes("DBCVCHNO")
					Dim DBCVCHNO As String = Nothing
					Dim ArDBCVCHNO As New ArrayList
					For Each cust As Xml.XmlNode In VChNo
						Try

							' Same carry-forward again: an empty voucher number repeats the
							' previous number.
							If cust.InnerText <> "" Then
								DBCVCHNO = cust.InnerText
							Else
								Result = cust.InnerText
								Result = DBCVCHNO
							End If
							ArDBCVCHNO.Add(DBCVCHNO)
						Catch ex As Exception

						End Try
					Next

					Dim PartyGSTIN As Xml.XmlNodeList
					PartyGSTIN = Book.SelectNodes("DBCGSTSHIPPINGNO")
					Dim DBCGSTSHIPPINGNO As String = Nothing
					Dim ArDBCGSTSHIPPINGNO As New ArrayList
					For Each cust As Xml.XmlNode In PartyGSTIN
						Try
							' From here on there is no carry-forward. An empty node adds an empty
							' string, which keeps the list aligned with the dates by index.
							DBCGSTSHIPPINGNO = cust.InnerText
							ArDBCGSTSHIPPINGNO.Add(DBCGSTSHIPPINGNO)
						Catch ex As Exception

						End Try
					Next

					Dim PartyState As Xml.XmlNodeList
					PartyState = Book.SelectNodes("DBCGSTSHIPPINGDATE")
					Dim DBCGSTSHIPPINGDATE As String = Nothing
					Dim ArDBCGSTSHIPPINGDATE As New ArrayList
					For Each cust As Xml.XmlNode In PartyState
						Try
							DBCGSTSHIPPINGDATE = cust.InnerText
							ArDBCGSTSHIPPINGDATE.Add(DBCGSTSHIPPINGDATE)
						Catch ex As Exception

						End Try
					Next

					Dim POS As Xml.XmlNodeList
					POS = Book.SelectNodes("DBCGSTPORTCODE")
					Dim DBCGSTPORTCODE As String = Nothing
					Dim ArDBCGSTPORTCODE As New ArrayList
					For Each cust As Xml.XmlNode In POS
						Try
							DBCGSTPORTCODE = cust.InnerText
							ArDBCGSTPORTCODE.Add(DBCGSTPORTCODE)
						Catch ex As Exception

						End Try
					Next

					Dim TotalQty As Xml.XmlNodeList
					TotalQty = Book.SelectNodes("DBCQTY")
					Dim DBCQTY As String = Nothing
					Dim ArDBCQTY As New ArrayList
					For Each cust As Xml.XmlNode In TotalQty
						Try
							DBCQTY = cust.InnerText
							ArDBCQTY.Add(DBCQTY)
						Catch ex As Exception

						End Try
					Next

					Dim TotalAltQty As Xml.XmlNodeList
					TotalAltQty = Book.SelectNodes("DBCALTUNITS")
					Dim DBCALTUNITS As String = Nothing
					Dim ArDBCALTUNITS As New ArrayList
					For Each cust As Xml.XmlNode In TotalAltQty
						Try
							DBCALTUNITS = cust.InnerText
							ArDBCALTUNITS.Add(DBCALTUNITS)
						Catch ex As Exception

						End Try
					Next

					Dim Rate As Xml.XmlNodeList
					Rate = Book.SelectNodes("DBCRATE")
					Dim DBCRATE As String = Nothing
					Dim ArDBCRATE As New ArrayList
					For Each cust As Xml.XmlNode In Rate
						Try
							DBCRATE = cust.InnerText
							ArDBCRATE.Add(DBCRATE)
						Catch ex As Exception

						End Try
					Next

					Dim Amount As Xml.XmlNodeList
					Amount = Book.SelectNodes("DBCAMOUNT")
					Dim DBCAMOUNT As String = Nothing
					Dim ArDBCAMOUNT As New ArrayList
					For Each cust As Xml.XmlNode In Amount
						Try
							DBCAMOUNT = cust.InnerText
							ArDBCAMOUNT.Add(DBCAMOUNT)
						Catch ex As Exception

						End Try
					Next

					' The number of rows comes only from the date count. If another list is
					' shorter, indexing past its end throws, and that cell's own Try leaves it
					' blank. Extra entries in a longer list are ignored.
					For i As Integer = 0 To VChDate.Count - 1
						DGV_Display.Rows.Add()
						Try

							' Each value goes to the grid row just added, which is RowCount - 1.
							' Cells 0 to 9 follow the order in which the lists were read.
							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ArDBCDATE(i)
						Catch ex As Exception

						End Try
						Try

							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ArDBCVCHTYPE(i)
						Catch ex As Exception

						End Try

						Try

							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = ArDBCVCHNO(i)
						Catch ex As Exception

						End Try
						Try
							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = ArDBCGSTSHIPPINGNO(i)
						Catch ex As Exception

						End Try
						Try
							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ArDBCGSTSHIPPINGDATE(i)
						Catch ex As Exception

						End Try

						Try
							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ArDBCGSTPORTCODE(i)

						Catch ex As Exception

						End Try
						Try

							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ArDBCQTY(i)

						Catch ex As Exception

						End Try
						Try
							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = ArDBCALTUNITS(i)

						Catch ex As Exception

						End Try
						Try
							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = ArDBCRATE(i)

						Catch ex As Exception

						End Try
						Try
							DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = ArDBCAMOUNT(i)

						Catch ex As Exception

						End Try


					Next
				Next

			Catch ex As Exception
				' A parse or grid error ends the run here. The progress bar is closed, the message
				' is shown and screen updating is restored; no sheet has been added yet at this
				' point.
				EndProgressBar()
				MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Globals.ThisAddIn.Application.ScreenUpdating = True
				Exit Sub
			End Try
			' GFName is the key passed to ListOfSheetNames to get the new sheet's name.
			GFName = "SalesRegCol"

			' Both branches add a sheet after the active one and rename it. If renaming throws,
			' for example because the name is a duplicate, the default name is kept. Only the Else
			' branch writes data.
			If DGV_Display.RowCount = 0 Then
				Dim Ds As Object
				Ds = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
				(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
				Dim xval As String = GFName
				Try
					Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(xval)
				Catch
				End Try
			Else
				Dim Ds As Object
				Ds = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
				(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
				Dim xval As String = GFName
				Try
					Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(xval)
				Catch
				End Try
				Try
					Delimiters()
				Catch ex As Exception
				End Try
				For colIndex As Integer = 0 To DGV_Display.Columns.Count - 1
					' The headers are written into row 1 from the grid's HeaderText, so the paste
					' below must start at row 2.
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1) = DGV_Display.Columns(colIndex).HeaderText.ToString()
				Next
				Dim objRange As Object
				objRange = Globals.ThisAddIn.Application.ActiveSheet
				Dim missing As Object = Type.Missing
				With objRange
					.Range("A1", missing).EntireRow.Font.Bold = True
					' Copying without header text keeps headers out of the clipboard block, since
					' row 1 already has them. SelectAll then GetClipboardContent gives
					' tab-separated Unicode text, which is put on the clipboard.
					DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
					DGV_Display.SelectAll()
					Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
					Dim ClipboardCont As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
					Clipboard.SetText(ClipboardCont, TextDataFormat.UnicodeText)
					' The paste target is sized to the grid. For example, 10 columns and 25 rows
					' give "A2:J26".
					.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, missing).Select()
					.Paste()
					Clipboard.Clear()
				End With
				' The sheet reference is handed to releaseObject1 once the paste is done.
				releaseObject1(objRange)
				Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
				Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
				Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
				Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
				Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
				Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
				Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
				With Globals.ThisAddIn.Application.ActiveSheet
					.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
				End With
				With Globals.ThisAddIn.Application.ActiveSheet
					.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
				End With
				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
				Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
				Dim columnCount As Object
				For columnCount = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnCount + 1).entirecolumn.select()
					' After autofit, any column wider than 80 is capped at 80 and wrapped, so long
					' texts such as addresses do not stretch the sheet.
					If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
						Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

						Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnCount + 1).entirecolumn.WrapText = True

					End If
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnCount + 1).select()
				Next
			End If
			' FreezeHeaderRow runs for both branches, including the empty sheet.
			FreezeHeaderRow()
			Try
				Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
				Globals.ThisAddIn.Application.Selection.EntireRow.Select()
				Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
			Catch ex As Exception
			End Try
			EndProgressBar()
			Try
				' Removes the fallback parse file if it exists, so a later run cannot load a stale
				' copy.
				If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
			Catch ex As Exception
			End Try
			Try
				Globals.ThisAddIn.Application.Range("A1").Select()
				' Turns on AutoFilter for the block that starts at A1, using row 1 as the filter
				' header.
				Globals.ThisAddIn.Application.Selection.AutoFilter()
			Catch ex As Exception
			End Try
			Try
				' Column names and the sheet name are adjusted before the columns are merged
				' below.
				HormoniseColName()
				HormoniseWorksheetName()

			Catch ex As Exception

			End Try
			' Column B gets the formula A & " - " & C, which overwrites B's own values. The
			' formula is filled down, turned into values, and then columns C and A are deleted.
			' For example, A "1-Apr-21" and C "15" leave "1-Apr-21 - 15" in column A.
			If DGV_Display.RowCount > 0 Then
			Try
				' UsedRange.Rows.Count is taken as the last row, which assumes the used range
				' starts at row 1. With 25 data rows plus the header it is 26, so the fill is
				' B2:B26.
				Dim LastRowNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
				Globals.ThisAddIn.Application.DisplayAlerts = False
				Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
				Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CONCATENATE(RC[-1],"" - "",RC[1])"
				Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
				Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & LastRowNo))
				Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & LastRowNo).Select()
				Globals.ThisAddIn.Application.Selection.Copy()
				Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
				' Pasting values replaces the formulas, so deleting A and C next does not break B.
				Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

				' Clears Excel's copy mode after the paste.
				Globals.ThisAddIn.Application.CutCopyMode = Nothing

				' C is deleted before A because deleting A first would shift the old C to column
				' B, and the wrong column would be removed.
				Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
				Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Delete()
			Catch ex As Exception
			End Try
			End If
			Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
			Try

				' ========================= FOR WHEN NO RECORD FOUND ===================================

				If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
					Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
					Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
					Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
					Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

					' This range is the whole 16384 by 1048576 sheet grid, so everything is
					' cleared before the notice is written.
					Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
					Globals.ThisAddIn.Application.Selection.ClearContents()
					Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
					Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
					Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
					Globals.ThisAddIn.Application.Selection.Font.Bold = True

				End If
			Catch ex As Exception
			End Try
			' The progress bar is closed on normal completion. The outer Catch also closes it,
			' twice, before and after its message box.
			EndProgressBar()
			Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
		Catch ex As Exception
			' Any exception not handled by the inner blocks, including failures in the sheet
			' formatting steps, ends up here.
			EndProgressBar()
			MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
			EndProgressBar()
		End Try
	End Sub
End Class
