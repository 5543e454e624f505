' Handles the OK button by fetching purchase-order vouchers through two XML export requests and
' laying them out on a new Excel worksheet. The first request asks for the Voucher Register
' filtered to Purchase Order. Each voucher is parsed and yields one DataGridView row per inventory
' entry. The grid is then pasted through the clipboard onto a sheet added after the active one,
' and formatted. A second request, to the Purchase Orders report, supplies DORDUEON and
' ORDERDUEDAYS values that are written into columns H and I, matched by row position. Excel screen
' updating and alerts are switched off for the run and switched back on at each way out.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_PurchaseRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A date-order problem, a failed first connection, an empty first response or a failed first
    ''' parse each end with Exit Sub, leaving the form open. The normal path, and any exception
    ''' rethrown to the outer handler, reach Me.Close at the end.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Both flags are switched off before any work starts, so each early exit below must switch
        ' them back on itself, as the date check, the connection handler, the empty-response check
        ' and the parse handler do.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Try
                ' Only the date parts are compared, so the same day with different times passes.
                If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                    MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If

                ' The grid is cleared so rows from an earlier click on this form are not pasted
                ' again.
                STartProgressBar()
                DGV_DisplayAllOrders.Rows.Clear()

                Dim xmlStringFromTally As String = Nothing

                ' RequestXML is reset so that, if neither radio button is checked, it stays
                ' Nothing rather than holding the previous request.
                RequestXML = Nothing

                Try

                    ' RequestXML is assigned before the parameterless Response_TallyRequest call;
                    ' nothing passes it as an argument.
                    If Rb_TallyGateway.Checked = True Then

                        ' Gateway mode sends no SVFROMDATE or SVTODATE, so the pickers only take
                        ' part in the start-before-end check.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Voucher Register</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><VOUCHERTYPENAME>Purchase Order</VOUCHERTYPENAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Orders"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Custom.Checked = True Then

                        ' Dates are built as day/month/year with no zero padding, so day 5 of
                        ' month 3 is sent as "5/3/" followed by the four-digit year.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Voucher Register</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" &
                                          CStr(Dtp_StartDate.Value.Day) & "/" & CStr(Dtp_StartDate.Value.Month) & "/" & CStr(Dtp_StartDate.Value.Year) & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & CStr(Dtp_EndDate.Value.Day) & "/" & CStr(Dtp_EndDate.Value.Month) & "/" & CStr(Dtp_EndDate.Value.Year) & "</SVTODATE><VOUCHERTYPENAME>Purchase Order</VOUCHERTYPENAME></STATICVARIABLES><TDL><TDLMESSAGE>" _
                                        & "<REPORT NAME=""Purchase Orders"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    End If

                    Try

                        ' The request text is kept in gReSecFld, which is copied into ALgReSecFld
                        ' for the activity log further down.
                        gReSecFld = RequestXML

                    Catch ex As Exception

                    End Try
                    xmlStringFromTally = Nothing
                    ' Every "?" is stripped from the reply. If the reply is Nothing, Replace
                    ' throws and the empty catch lets Nothing reach the check below.
                    xmlStringFromTally = Response_TallyRequest()
                    Try
                        xmlStringFromTally = xmlStringFromTally.Replace("?", "")
                    Catch ex As Exception

                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Errors from building or sending the first request land here. Nothing has
                    ' been added to the workbook yet, so the handler only restores Excel, reports
                    ' and leaves.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True


                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try




                ' In Visual Basic a String compared with Nothing by "=" also matches "", so an
                ' empty reply exits here too, with no message.
                If xmlStringFromTally = Nothing Then
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub

                End If
                Try ''''Comparing With Special Characters
                    Dim htmlstring As String = xmlStringFromTally
                    ' Encoded line breaks and &quot; entities are removed before parsing, so
                    ' "A&#13;&#10;B" becomes "AB" and quote marks inside values disappear.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim r2 As New Regex(pattern, RegexOptions.Compiled)
                    Dim newString As String = r2.Replace(htmlstring, "")
                    xmlStringFromTally = newString
                Catch ex As Exception

                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned
                    ' into a space before Load.
                    xmlStringFromTally = xmlStringFromTally.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try

                    Dim xmlDOC1 As New XmlDocument()
                    Try
                        ' When the text does not parse, GetNewXMLFile is given it and the document
                        ' is reloaded from test_Db.XML under pfFolderPath. If that second load
                        ' also fails, the outer handler below reports the error and exits. The
                        ' file is deleted near the end of the handler.
                        xmlDOC1.Load(New StringReader(xmlStringFromTally)) ''''Checking Invalid Tally XML

                    Catch ex As Exception
                        GetNewXMLFile(xmlStringFromTally)

                        xmlDOC1.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try

                    ' The absolute path selects only VOUCHER elements nested exactly under
                    ' ENVELOPE/BODY/DATA/TALLYMESSAGE.
                    Dim nodeLst2 = xmlDOC1.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")


                    For Each node2 As XmlNode In nodeLst2

                        ' These locals are declared inside the voucher loop, so each voucher
                        ' starts with all of them Nothing.
                        Dim Voucher_Dt As String = Nothing



                        Dim Date3 As String = Nothing
                        Dim DeliveryDate As String = Nothing

                        Dim OrNo As String = Nothing
                        Dim BlQty As String = Nothing
                        Dim AcQty As String = Nothing
                        Dim Rate As String = Nothing
                        Dim Amt As String = Nothing
                        Dim PName As String = Nothing
                        Dim Perun As String = Nothing
                        Dim Prtyname As String = Nothing
                        Dim VType As String = Nothing
                        Dim VNo As String = Nothing




                        ' SelectSingleNode returns Nothing for a missing child, and reading
                        ' InnerText then throws. The empty catch turns a missing DATE into Date3 =
                        ' Nothing. The same pattern is used for every field below.
                        Try

                            Date3 = node2.SelectSingleNode("DATE").InnerText


                        Catch ex As Exception

                        End Try

                        Try

                            ' A Nothing or empty DATE skips formatting.
                            If Date3 IsNot Nothing AndAlso Date3.Length >= 8 Then
                                ' DATE is read as YYYYMMDD. Characters 6–7 are the day, 4–5 the
                                ' month and 0–3 the year. The CDate result is overwritten on the
                                ' next line. For DD = "15" and MM = "03", the display text becomes
                                ' "15 " & getMonthName("03") & " " & YYYY.
                                Voucher_Dt = CDate(Date3.Substring(6, 2) & "/" & Date3.Substring(4, 2) & "/" & Date3.Substring(0, 4))
                                Voucher_Dt = Date3.Substring(6, 2) & " " & getMonthName(Date3.Substring(4, 2)) & " " & Date3.Substring(0, 4)
                            End If
                        Catch ex As Exception

                            ' If CDate cannot read the text, the same display string is built here
                            ' without it.
                            Voucher_Dt = Date3.Substring(6, 2) & " " & getMonthName(Date3.Substring(4, 2)) & " " & Date3.Substring(0, 4)
                        End Try

                        Try

                            VType = node2.SelectSingleNode("VOUCHERTYPENAME").InnerText

                        Catch ex As Exception

                        End Try
                        Try

                            VNo = node2.SelectSingleNode("VOUCHERNUMBER").InnerText

                        Catch ex As Exception

                        End Try

                        Try

                            Prtyname = node2.SelectSingleNode("PARTYNAME").InnerText

                        Catch ex As Exception

                        End Try

                        ' vc counts inventory entries within one voucher. Both branches below add
                        ' one row and fill the same twelve cells, so each entry yields one grid
                        ' row repeating the voucher's date, party, type and number.
                        Dim vc As Integer = 0
                        Try
                            ' A voucher with no ALLINVENTORYENTRIES.LIST children adds no row at
                            ' all.
                            Dim nodeLst = node2.SelectNodes("ALLINVENTORYENTRIES.LIST")


                            For Each node As XmlNode In nodeLst

                                ' Per-entry fields are reset so that an entry missing a field
                                ' shows blank instead of the previous entry's value.
                                PName = Nothing
                                Rate = Nothing
                                Amt = Nothing
                                AcQty = Nothing
                                BlQty = Nothing
                                OrNo = Nothing
                                DeliveryDate = Nothing
                                Try

                                    PName = node.SelectSingleNode("STOCKITEMNAME").InnerText
                                Catch ex As Exception
                                End Try


                                Try
                                    Rate = node.SelectSingleNode("RATE").InnerText

                                    ' Only the "/Nos" suffix is dropped, so "250.00/Nos" becomes
                                    ' "250.00" while a rate with any other unit keeps its suffix.
                                    Rate = Rate.Replace("/Nos", "")
                                Catch ex As Exception
                                End Try

                                Try
                                    Amt = node.SelectSingleNode("AMOUNT").InnerText

                                    ' Every minus sign is removed, so "-5000.00" is shown as
                                    ' "5000.00".
                                    Amt = Amt.Replace("-", "")

                                Catch ex As Exception
                                End Try

                                Try

                                    AcQty = node.SelectSingleNode("ACTUALQTY").InnerText

                                Catch ex As Exception
                                End Try

                                Try

                                    BlQty = node.SelectSingleNode("BILLEDQTY").InnerText

                                Catch ex As Exception
                                End Try

                                Try

                                    ' SelectSingleNode takes the first BATCHALLOCATIONS.LIST only.
                                    ' Order number and due date come from that allocation even
                                    ' when an entry has several.
                                    OrNo = node.SelectSingleNode("BATCHALLOCATIONS.LIST/ORDERNO").InnerText

                                Catch ex As Exception
                                End Try

                                Try

                                    DeliveryDate = node.SelectSingleNode("BATCHALLOCATIONS.LIST/ORDERDUEDATE").InnerText

                                Catch ex As Exception
                                End Try


                                If vc = 0 Then

                                    DGV_DisplayAllOrders.Rows.Add()
                                    ' Cell indexes 0 to 11 become sheet columns A to L after the
                                    ' paste. Cell 7 (column H) holds the due date and cell 8
                                    ' (column I) is left blank. Both may be overwritten later by
                                    ' the second request's values.
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(0).Value = Voucher_Dt
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(1).Value = OrNo
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(2).Value = PName
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(3).Value = AcQty
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(4).Value = BlQty
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(5).Value = Rate
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(6).Value = Amt
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(7).Value = DeliveryDate
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(8).Value = ""
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(9).Value = Prtyname
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(10).Value = VType
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(11).Value = VNo
                                Else
                                    DGV_DisplayAllOrders.Rows.Add()


                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(0).Value = Voucher_Dt
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(1).Value = OrNo
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(2).Value = PName
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(3).Value = AcQty
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(4).Value = BlQty
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(5).Value = Rate
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(6).Value = Amt
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(7).Value = DeliveryDate
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(8).Value = ""
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(9).Value = Prtyname
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(10).Value = VType
                                    DGV_DisplayAllOrders.Rows.Item(DGV_DisplayAllOrders.RowCount - 1).Cells(11).Value = VNo

                                End If
                                ' Any exception escaping an entry ends this voucher's remaining
                                ' entries, because the empty catch sits outside the entry loop.
                                vc = vc + 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception
                    ' A parse failure after the fallback load ends the run here, before any sheet
                    ' is added.
                    EndProgressBar()

                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    Exit Sub


                End Try
                'Activity Log Usage Count


                GFName = "PurchaseOrders"

                ' Activity-log globals are filled before TCAAT_AddTo_Table(1), and each Excel read
                ' is wrapped separately so that a missing workbook or sheet leaves the old value
                ' in place. Any failure in this block is ignored and the export carries on.
                Try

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
                    ALgReintFld = "Purchase Orders"

                    TCAAT_AddTo_Table(1)

                Catch ex As Exception
                End Try

                ' A sheet is added even when no rows were found, so the "No Records Found" text
                ' written later has a fresh sheet to go on.
                If DGV_DisplayAllOrders.RowCount = 0 Then
                    ' Worksheets.Add makes the new sheet active, and every later ActiveSheet call
                    ' works on it. If the rename fails, the sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & ListOfSheetNames(GFName)
                    Catch
                    End Try
                Else

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & ListOfSheetNames(GFName)
                    Catch
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    ''''''Adding Column Header
                    For i As Integer = 0 To DGV_DisplayAllOrders.Columns.Count - 1
                        ' Row 1 takes the grid's header texts in column order, so header N matches
                        ' grid column N.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayAllOrders.Columns(i).HeaderText.ToString
                    Next

                    Dim WrkSht As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With WrkSht
                        .Range("A1", misValue).EntireRow.Font.Bold = True

                        ' The grid is copied as tab-separated Unicode text without headers, so
                        ' pasting at A2 places each grid row under the header row.
                        DGV_DisplayAllOrders.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        DGV_DisplayAllOrders.SelectAll()
                        Dim clipboardData As String = TryCast(DGV_DisplayAllOrders.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                        Clipboard.SetText(clipboardData, TextDataFormat.UnicodeText)

                        ' The target range spans A2 to the column from
                        ' ConvertToLetter(ColumnCount) on row RowCount + 1. For example, 12
                        ' columns and 30 rows give "A2:" & ConvertToLetter(12) & "31".
                        .Range("A2:" & ConvertToLetter(DGV_DisplayAllOrders.ColumnCount) & DGV_DisplayAllOrders.RowCount + 1, misValue).Select()
                        .Paste()

                        ' The clipboard is only used to move the rows across and is emptied once
                        ' the paste is done.
                        Clipboard.Clear()
                    End With

                    releaseObject1(WrkSht)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' Row 2 is selected before FreezePanes so that the split falls under the
                    ' header row, keeping row 1 visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so
                    ' long names grow the row height instead of the width.
                    For ColObj As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColObj + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColObj + 1).entirecolumn.WrapText = True
                        End If

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColObj + 1).select()
                    Next

                    Try
                        ' Columns F and G hold Rate and Amt (grid cells 5 and 6), so only those
                        ' columns get the Comma number style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()

                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
                    Try
                        ' Dates, rate, amount, due date and voucher number (A, F:H and L) are
                        ' right-aligned. Order number, item, quantities, the blank column, party
                        ' and voucher type are left-aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:H").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("L").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:E").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:K").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Catch ex As Exception
                    End Try

                End If
                ' FreezeHeaderRow is called whether or not rows were found.
                FreezeHeaderRow() ' Freeze Header Row if there is any changes of tally column name.

                'Activate 1st Cell
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Try


                    xmlStringFromTally = Nothing
                    RequestXML = Nothing
                    Try
                        If Rb_TallyGateway.Checked = True Then
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Orders</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Orders"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        ElseIf Rb_Custom.Checked = True Then


                            ' Unlike the first request, the dates here are wrapped in literal
                            ' double quotes, so the element text reads "5/3/YYYY" with the quote
                            ' marks included.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Orders</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" &
                                             CStr(Dtp_StartDate.Value.Day) & "/" & CStr(Dtp_StartDate.Value.Month) & "/" & CStr(Dtp_StartDate.Value.Year) & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & CStr(Dtp_EndDate.Value.Day) & "/" & CStr(Dtp_EndDate.Value.Month) & "/" & CStr(Dtp_EndDate.Value.Year) & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE>" _
                                              & "<REPORT NAME=""Purchase Orders"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                        End If

                        xmlStringFromTally = Nothing
                        xmlStringFromTally = Response_TallyRequest()
                        Try
                            xmlStringFromTally = xmlStringFromTally.Replace("?", "")
                        Catch ex As Exception

                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        ' This failure is only reported. The run continues, and the empty-reply
                        ' check that follows leaves the block.
                        MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    If xmlStringFromTally = Nothing Then
                        Exit Try
                    End If
                    Try ''''Comparing With Special Characters
                        Dim htmlstring As String = xmlStringFromTally
                        Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                        Dim r2 As New Regex(pattern, RegexOptions.Compiled)
                        Dim newString As String = r2.Replace(htmlstring, "")
                        xmlStringFromTally = newString
                    Catch ex As Exception

                    End Try
                    Try
                        xmlStringFromTally = xmlStringFromTally.Replace(Chr(5), " ")
                    Catch ex As Exception

                    End Try
                    Dim RetDays As String = ""
                    Dim RetDaysList As New ArrayList
                    Dim DueDays As String = ""
                    Dim DueDaysList As New ArrayList
                    Try

                        Dim xmlDOC1 As New XmlDocument()
                        Try
                            xmlDOC1.Load(New StringReader(xmlStringFromTally)) ''''Checking Invalid Tally XML

                        Catch ex As Exception
                            GetNewXMLFile(xmlStringFromTally)

                            xmlDOC1.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                        End Try

                        ' The selection returns the root ENVELOPE, and only its direct DORDUEON
                        ' and ORDERDUEDAYS children are collected, in document order.
                        Dim nodeLst2 = xmlDOC1.DocumentElement.SelectNodes("/ENVELOPE")
                        For Each node2 As XmlNode In nodeLst2
                            For Each node As XmlNode In node2.SelectNodes("DORDUEON")
                                Try
                                    RetDays = node.InnerText
                                    RetDaysList.Add(RetDays)

                                Catch ex As Exception
                                End Try

                            Next
                            For Each node As XmlNode In node2.SelectNodes("ORDERDUEDAYS")
                                Try
                                    DueDays = node.InnerText
                                    DueDaysList.Add(DueDays)
                                Catch ex As Exception
                                End Try
                            Next
                        Next

                    Catch ex As Exception
                    End Try
                    ' Values are matched to rows by position: list item e1 goes to sheet row e1 +
                    ' 2. The lists therefore have to come back in the same order as the grid rows.
                    ' Rows whose column A is blank are skipped.
                    For e1 As Integer = 0 To RetDaysList.Count - 1
                        Try

                            If Globals.ThisAddIn.Application.ActiveSheet.Range("A" & e1 + 2 & "").Value = "" Then

                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Range("H" & e1 + 2 & "").Value = RetDaysList(e1)
                                Globals.ThisAddIn.Application.ActiveSheet.Range("I" & e1 + 2 & "").Value = DueDaysList(e1)


                            End If
                        Catch ex As Exception
                            ' If the write fails again in this catch, the exception reaches the
                            ' enclosing handler and the remaining rows are left unfilled.
                            If Globals.ThisAddIn.Application.ActiveSheet.Range("A" & e1 + 2 & "").Value = Nothing Then

                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Range("H" & e1 + 2 & "").Value = RetDaysList(e1)
                                Globals.ThisAddIn.Application.ActiveSheet.Range("I" & e1 + 2 & "").Value = DueDaysList(e1)
                            End If

                        End Try

                    Next
                Catch ex As Exception

                End Try
                Try
                    ' The fallback XML file is removed whether or not a parse fallback created it
                    ' during this run.
                    If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                        File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter is applied to the region around A1, which covers the header and
                    ' the pasted rows.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                Catch ex As Exception
                End Try
                Try
                    HormoniseColName()

                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' A1:L1 matches the twelve grid columns, and the header is reset to centred,
                    ' unwrapped, unmerged cells after the harmonising calls.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.Constants.xlCenter
                        .VerticalAlignment = Excel.Constants.xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Excel.Constants.xlContext
                        .MergeCells = False
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    ' With no grid rows, whatever is on the new sheet is cleared and only the "No
                    ' Records Found" message remains.
                    If DGV_DisplayAllOrders.RowCount = 0 Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()

                    End If
                Catch ex As Exception

                End Try
                Del_EmpCol()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
                ' Throw rethrows with the original stack into the outer handler, which restores
                ' Excel and reports the message. Execution then continues to the lines below, so
                ' the form still closes.
                Throw
            End Try
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True


            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
        ' EndProgressBar and the flag restores are reached after normal completion and after the
        ' outer handler, so they may run twice in the error case.
        EndProgressBar()
        ' The form is closed before the Excel flags are restored, and the restores are the last
        ' steps of the handler.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
