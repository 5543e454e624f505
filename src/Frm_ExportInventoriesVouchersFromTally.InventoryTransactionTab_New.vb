' Builds an XML export request for one stock item's voucher report, sends it through
' GlobalVariable1, and parses the reply into DGV_DisplayInvTransactions, one grid row per voucher
' date. The grid is then copied through the clipboard into a new worksheet placed after the active
' one. That sheet is formatted, given an opening-balance row and renamed after the item. The
' method reads state shared with the rest of the class: Selected_StockItem, the period radio
' buttons and date pickers, and the StartingDate and OB_Qty, OB_Rate and OB_Value fields that the
' opening-balance step uses. Each exit path ends the progress bar, and the error exits also turn
' screen updating back on.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs once per selected stock item. It produces one "Vch_" sheet and adds that sheet's final
    ''' name to Ary_SelectedWorkSheetNames.
    ''' </summary>
    Private Sub InventoryTransactionTab_New()

        ' Turning off redraw and Excel prompts keeps the many select and format steps below from
        ' flickering or stopping for confirmation. The error exits set ScreenUpdating back to
        ' True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Clearing the grid keeps rows from an earlier item out of this sheet. The RowCount = 0
        ' test further down also depends on the grid starting empty.
        DGV_DisplayInvTransactions.Rows.Clear()

        '*************XML Code  Begins*****************************


        Dim xmlString As String

        Try
            ' Every Exit Sub below, and the final success path, calls EndProgressBar, so the bar
            ' started here is always closed.
            GlobalVariable1.STartProgressBar()
            xmlString = Nothing
            GlobalVariable1.RequestXML = Nothing

            Try
                ' For the active-year option the request names only the stock item and sends no
                ' SVFROMDATE or SVTODATE. SecurityElement.Escape turns &, <, >, quotes and
                ' apostrophes in the item name into entities, so a name such as "Nuts & Bolts"
                ' cannot break the envelope.
                If Rb_Inv_ActiveFinYr_New.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_StockItem) & "</STOCKITEMNAME></STATICVARIABLES><REPORTNAME>Stock Vouchers</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Inv_CustomYr_New.Checked = True Then
                    ' Each date is written as day/month/year with no zero padding and wrapped in
                    ' literal double quotes. For example, the fifth day of the third month becomes
                    ' "5/3/" followed by the four-digit year inside quotes.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Inv_New.Value.Day & "/" & Dtp_StartDate_Inv_New.Value.Month & "/" & Dtp_StartDate_Inv_New.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Inv_New.Value.Day & "/" & Dtp_EndDate_Inv_New.Value.Month & "/" & Dtp_EndDate_Inv_New.Value.Year & """</SVTODATE><STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_StockItem) & "</STOCKITEMNAME></STATICVARIABLES><REPORTNAME>Stock Vouchers</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If

                xmlString = Nothing
                ' Response_TallyRequest takes no argument, so the request reaches it only through
                ' GlobalVariable1.RequestXML. That field must be set, as above, before this call.
                xmlString = GlobalVariable1.Response_TallyRequest()
                Try


                    ' Every "?" is stripped from the reply. If the reply is Nothing, Replace
                    ' throws and the empty catch swallows it, which leaves the Nothing check below
                    ' to end the run.
                    xmlString = xmlString.Replace("?", "")
                Catch ex As Exception

                End Try


                Try

                    GlobalVariable1.HttpReplace()


                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' This branch handles a failure while building or sending the request. It reports
                ' the problem as a connection error and leaves before any grid or sheet work
                ' starts.
                GlobalVariable1.EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)


                Exit Sub
            End Try


            Try
                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try

            ' In Visual Basic a String compared with Nothing is also equal to "". So both a
            ' missing reply and an empty reply end the run here, silently.
            If xmlString = Nothing Then

                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim YouString As String = xmlString
                ' Encoded line breaks and &quot; are removed outright, not replaced by spaces.
                ' For example, "A&#13;&#10;B" becomes "AB", and quotes inside names or
                ' narrations disappear.
                Dim MyRegEx As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' The cleanup runs after the "?" removal and before parsing, so the parser never
                ' sees these encoded line breaks or quotes.
                Dim FinalString As String = MyRegEx.Replace(YouString, "")

                xmlString = FinalString

            Catch ex As Exception

            End Try

            Try
                ' Character 5 is a control character that XML 1.0 does not allow. Replacing it
                ' with a space lets XmlDocument accept text that would otherwise be rejected.
                xmlString = xmlString.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try


                '   Load the Xml

                Dim xmlDoc As New XmlDocument()

                Try
                    ' Parsing straight from the string is tried first. Only when it throws is the
                    ' fallback file used.
                    xmlDoc.Load(New StringReader(xmlString))
                Catch ex As Exception


                    ' On a parse failure the raw text is handed to GetNewXMLFile, and the document
                    ' is then read from test_Db.XML under pfFolderPath. If that second load
                    ' throws, the outer catch shows the message and exits. The file is deleted
                    ' once the sheet has been built.
                    GetNewXMLFile(xmlString)


                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try




                ' Each column has its own list. A grid row is assembled by taking the same index
                ' from every list, so entries are paired with vouchers only by their position in
                ' document order.
                Dim VoucherDate As String = ""
                Dim VoucherDate_List As New ArrayList
                Dim GodownName As String = ""
                Dim GodownName_List As New ArrayList
                Dim VoucherType As String = ""
                Dim VoucherType_List As New ArrayList

                Dim InWard_Qty As String = ""
                Dim InWard_Qty_List As New ArrayList
                Dim InWard_Rate As String = ""
                Dim Inward_Rate_List As New ArrayList

                Dim InWard_Value As String = ""
                Dim Inward_Value_List As New ArrayList

                Dim OutWard_Qty As String = ""
                Dim OutWard_Qty_List As New ArrayList
                Dim OutWard_Rate As String = ""
                Dim OutWard_Rate_List As New ArrayList

                Dim OutWard_Value As String = ""
                Dim OutWard_Value_List As New ArrayList

                Dim Closing_Qty As String = ""
                Dim Closing_Qty_List As New ArrayList
                Dim Closing_Rate As String = ""
                Dim Closing_Rate_List As New ArrayList

                Dim Closing_Value As String = ""
                Dim Closing_Value_List As New ArrayList

                Dim Material_Name As String = ""
                Dim Material_Name_List As New ArrayList
                Dim Batch_Name As String = ""
                Dim Batch_Name_List As New ArrayList


                ' The reply is flat. Repeated date, account and type elements and the in, out and
                ' closing blocks sit side by side under ENVELOPE. Each SelectNodes call below
                ' collects one kind of element across all vouchers, in document order.
                Dim root = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each node As XmlNode In root
                    ' The number of DSPVCHDATE elements found here later sets how many grid rows
                    ' are created.
                    Dim TransactionLines = node.SelectNodes("DSPVCHDATE")

                    For Each innernode As XmlNode In TransactionLines

                        Try


                            VoucherDate = innernode.InnerText
                            VoucherDate_List.Add(VoucherDate)
                        Catch ex As Exception

                        End Try

                    Next


                    ' The text of DSPVCHITEMACCOUNT is stored in GodownName_List and fills grid
                    ' column 1.
                    Dim ItemName_Trans_Byval = node.SelectNodes("DSPVCHITEMACCOUNT")

                    For Each innernode As XmlNode In ItemName_Trans_Byval
                        Try
                            GodownName = innernode.InnerText
                            GodownName_List.Add(GodownName)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim VchType = node.SelectNodes("DSPVCHTYPE")

                    For Each innernode As XmlNode In VchType
                        Try
                            VoucherType = innernode.InnerText
                            VoucherType_List.Add(VoucherType)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim Inward = node.SelectNodes("DSPINBLOCK")

                    For Each innernode As XmlNode In Inward
                        Try
                            ' SelectSingleNode returns Nothing when the child tag is missing.
                            ' Reading InnerText then throws, and the catch skips the Add, so that
                            ' list grows by nothing for this block.
                            InWard_Qty = innernode.SelectSingleNode("DSPVCHINQTY").InnerText
                            InWard_Qty_List.Add(InWard_Qty)
                        Catch ex As Exception

                        End Try

                        Try

                            InWard_Rate = innernode.SelectSingleNode("DSPVCHINRATE").InnerText
                            ' Minus signs are removed from rates and amounts so they show as
                            ' magnitudes; for example "-1200.00" becomes "1200.00". Quantities
                            ' keep their text unchanged.
                            Inward_Rate_List.Add(InWard_Rate.Replace("-", ""))
                        Catch ex As Exception

                        End Try

                        Try
                            InWard_Value = innernode.SelectSingleNode("DSPVCHINAMT").InnerText
                            Inward_Value_List.Add(InWard_Value.Replace("-", ""))
                        Catch ex As Exception

                        End Try

                    Next

                    Dim OutWard = node.SelectNodes("DSPOUTBLOCK")

                    For Each innernode As XmlNode In OutWard
                        Try

                            OutWard_Qty = innernode.SelectSingleNode("DSPVCHOUTQTY").InnerText
                            OutWard_Qty_List.Add(OutWard_Qty)

                        Catch ex As Exception

                        End Try

                        Try

                            OutWard_Rate = innernode.SelectSingleNode("DSPVCHOUTRATE").InnerText
                            OutWard_Rate_List.Add(OutWard_Rate.Replace("-", ""))

                        Catch ex As Exception

                        End Try

                        Try

                            ' The outward value is taken from the DSPVCHNETTOUTAMT tag, and its
                            ' minus signs are removed in the same way as the inward amounts.
                            OutWard_Value = innernode.SelectSingleNode("DSPVCHNETTOUTAMT").InnerText
                            OutWard_Value_List.Add(OutWard_Value.Replace("-", ""))

                        Catch ex As Exception

                        End Try

                    Next

                    Dim Closing = node.SelectNodes("DSPCLBLOCK")

                    For Each innernode As XmlNode In Closing
                        Try
                            ' The closing block follows the same pattern: quantity kept as text,
                            ' rate and amount without minus signs.
                            Closing_Qty = innernode.SelectSingleNode("DSPVCHCLQTY").InnerText
                            Closing_Qty_List.Add(Closing_Qty)

                        Catch ex As Exception

                        End Try

                        Try

                            Closing_Rate = innernode.SelectSingleNode("DSPVCHCLRATE").InnerText
                            Closing_Rate_List.Add(Closing_Rate.Replace("-", ""))
                        Catch ex As Exception

                        End Try

                        Try
                            Closing_Value = innernode.SelectSingleNode("DSPVCHCLAMT").InnerText
                            Closing_Value_List.Add(Closing_Value.Replace("-", ""))

                        Catch ex As Exception

                        End Try

                    Next

                    Dim StockItemKey As String = Nothing
                    Dim StockItemUnit As String = Nothing

                    ' One row is added for each DSPVCHDATE element. Cells 0 to 11 hold, in order:
                    ' date, account, voucher type, then quantity, rate and value for inward,
                    ' outward and closing. When a list is shorter than the date list, Item throws
                    ' ArgumentOutOfRangeException, which is caught, and that cell stays blank.
                    For itm = 0 To TransactionLines.Count - 1
                        DGV_DisplayInvTransactions.Rows.Add()

                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(0).Value = VoucherDate_List.Item(itm)
                        Catch ex As Exception

                        End Try
                        Try

                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(1).Value = GodownName_List.Item(itm)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(2).Value = VoucherType_List.Item(itm)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(3).Value = InWard_Qty_List.Item(itm)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(4).Value = Inward_Rate_List.Item(itm)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(5).Value = Inward_Value_List.Item(itm)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(6).Value = OutWard_Qty_List.Item(itm)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(7).Value = OutWard_Rate_List.Item(itm)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(8).Value = OutWard_Value_List.Item(itm)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(9).Value = Closing_Qty_List.Item(itm)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(10).Value = Closing_Rate_List.Item(itm)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(11).Value = Closing_Value_List.Item(itm)
                        Catch ex As Exception

                        End Try

                    Next
                Next


            Catch ex As Exception
                ' A failure while parsing or filling the grid ends the run here, before any
                ' worksheet is added.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try


            ' GFName is the key looked up in ListOfSheetNames for the sheet's first, temporary
            ' name. The sheet is renamed after the stock item near the end.
            GlobalVariable1.GFName = "Inv_ExtractMonthly"


            ' When the reply held no voucher dates, the user is told and the method leaves without
            ' touching the workbook.
            If DGV_DisplayInvTransactions.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()

                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End If
            Dim ObjWs As Object
            ' Passing the active sheet as the After argument puts the new sheet right after it.
            ' Excel makes the new sheet active, which is why every later step can work through
            ' ActiveSheet.
            ObjWs = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                                                       Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim MyFname As String

            MyFname = GlobalVariable1.GFName

            Dim MyListSheetName As String

            Try
                MyListSheetName = GlobalVariable1.ListOfSheetNames(MyFname)
                ' If the lookup or the rename throws, the sheet keeps Excel's default name until
                ' the final rename below.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & MyListSheetName
            Catch

            End Try

            Try

                GlobalVariable1.Delimiters()

            Catch ex As Exception

            End Try


            Try


                ' Column A is set to text format ("@") before the paste, so the date strings from
                ' the grid land as text rather than being converted by Excel. Fix_Dates is called
                ' after the opening row has been added.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try
            For col As Integer = 0 To DGV_DisplayInvTransactions.Columns.Count - 1
                ' Row 1 is filled from the grid's column header texts, one cell per grid column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_DisplayInvTransactions.Columns(col).HeaderText.ToString()
            Next

            Dim oSheet As Object
            oSheet = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With oSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied as tab-separated Unicode text without its headers, so the
                ' paste fills the data area below the header row.
                DGV_DisplayInvTransactions.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayInvTransactions.SelectAll()
                Dim result As String = TryCast(DGV_DisplayInvTransactions.GetClipboardContent().GetData(System.Windows.Forms.DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(result, System.Windows.Forms.TextDataFormat.UnicodeText)

                '****
                .Range("A2" & ":" & ConvertToLetter(DGV_DisplayInvTransactions.ColumnCount) & (DGV_DisplayInvTransactions.RowCount + 1), misValue).Select()
                .Paste()
                ' Clearing the clipboard means whatever the user had copied before this run is not
                ' restored.
                System.Windows.Forms.Clipboard.Clear()
            End With

            ' The oSheet reference is passed to releaseObject1 once the paste is finished. Later
            ' steps reach the sheet again through ActiveSheet.
            releaseObject1(oSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            ' Selecting row 2 before FreezePanes freezes everything above it, so the header row
            ' stays in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' After the autofit, any column wider than 80 characters is capped at 80 and switched
            ' to wrapped text, so long entries grow downward instead of widening the sheet.
            For ColIndex As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1).select()
            Next


            GlobalVariable1.FreezeHeaderRow()


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try

            GlobalVariable1.EndProgressBar()

            Try
                ' test_Db.XML exists only when the direct parse failed. It is removed here, after
                ' its data is already on the sheet.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try


                GlobalVariable1.HormoniseColName()

                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try


            '********************
            Try
                ' The opening-balance row written next reads StartingDate, OB_Qty, OB_Rate and
                ' OB_Value, so this call has to come first.
                GettingOpbalance()
            Catch ex As Exception

            End Try


            '********************

            Try

                Globals.ThisAddIn.Application.Rows("2:2").Select
                ' A blank row is inserted at row 2, which pushes the first voucher down to row 3
                ' under the headers.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Opening Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = StartingDate

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' The opening quantity is written as text with " Nos" added, so "25" becomes "25
                ' Nos". It goes into both the inward (D to F) and closing (J to L) columns, and
                ' both values have minus signs removed like the voucher amounts.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Qty & " Nos"

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Rate

                Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Value.Replace("-", "")

                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Qty & " Nos"

                Globals.ThisAddIn.Application.ActiveSheet.Range("K2").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Rate

                Globals.ThisAddIn.Application.ActiveSheet.Range("L2").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Value.Replace("-", "")

                ' Any failure while writing the opening row is swallowed. That can leave row 2
                ' partly filled or not inserted at all, and the rest of the formatting still runs.
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select

                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                    .MergeCells = False
                End With

            Catch ex As Exception

            End Try
            ' Columns D to L hold the quantity, rate and value columns, which are right-aligned.
            ' The Comma style below is applied only to the rate and value pairs (E:F, H:I, K:L),
            ' so the quantity columns D, G and J keep their text, including the " Nos" suffix.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:L").Select
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

            Try
                ' Fix_Dates runs after the opening row is inserted, so the starting date in A2 is
                ' handled together with the voucher dates.
                Fix_Dates()
            Catch ex As Exception

            End Try


            '*****************************
            Dim SelStockitems As String
            SelStockitems = Selected_StockItem
            Try

                ' Excel refuses a sheet name that is a duplicate, longer than 31 characters or
                ' contains certain characters. When the rename throws, the item part is cut to
                ' 24 characters and "_" and the current second (0 to 59) are added, such as
                ' "Vch_Bolts_37".
                SelStockitems = GlobalVariable1.REMOVEALPHANUMERIC(SelStockitems)
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & SelStockitems
            Catch ex As Exception
                ' Mid(SelStockitems, 1, 24) takes at most the first 24 characters. A shorter name
                ' is used whole before "_" and the seconds are added.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & Mid(SelStockitems, 1, 24) & "_" & Now().Second
            End Try

            Dim MySheetName As String
            MySheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

            ' The final sheet name, whichever rename succeeded, is recorded in the class-level
            ' Ary_SelectedWorkSheetNames list.
            Ary_SelectedWorkSheetNames.Add(MySheetName)

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


        Catch ex As Exception
            ' This outer handler catches anything the inner blocks let through. It is the only
            ' exit that also turns DisplayAlerts back on.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub


End Class
