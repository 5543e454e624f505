' Fetches the stock voucher report for one selected stock item over a range of financial years,
' loads the XML reply into the DGV_DisplayInvTransactions grid, and copies that grid onto a new
' Excel worksheet with an opening-balance row and column formatting. Control runs in a fixed
' order: build the request, get the reply, clean the text, parse it, collect one list per field,
' fill the grid, paste the grid into a new sheet, format it, insert the opening balance, then
' rename the sheet. State is shared through GlobalVariable1 fields and form fields such as
' Selected_StockItem, EmptyStatus, Ary_SelectedWorkSheetNames and the OB_ values. A connection or
' parse failure stops the run with a message, and an item with no voucher rows is recorded in
' EmptyStatus and gets no sheet. Most other steps swallow their own errors so the run carries on.
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports System.Net.Http.Headers
Imports PRISAREX_GRD
Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form
#Region "Other Functions"

    ''' <summary>
    ''' Selected_StockItem, gReMinVal and gReMaxVal must be set before this is called, and Excel
    ''' must have an active workbook, because the new sheet is inserted after the active sheet.
    ''' </summary>
    Private Sub StockItems4Vouchers()
#Region " Voucher Generation "


#Region "written code to Stock Item"

        ' Screen updating and alerts are switched off for the many Select calls below. Alerts stay
        ' off so that sheet operations do not stop on a prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is emptied and detached from any data source, so only rows from this item are
        ' later copied to the sheet.
        DGV_DisplayInvTransactions.Rows.Clear()
        DGV_DisplayInvTransactions.DataSource = Nothing
        Try
            GlobalVariable1.STartProgressBar()

            Dim sXML As String
            sXML = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try

                ' Both radio choices build the same export request. If neither is checked,
                ' RequestXML stays Nothing. The date range runs from 1 April of gReMinVal to 31
                ' March of gReMaxVal; for example, 2022 and 2023 give 01/04/2022 to 31/03/2023,
                ' each date wrapped in quote marks.
                If Rb_TallyGateway.Checked = True Then
                    ' SecurityElement.Escape turns characters such as & and < in the item name
                    ' into XML entities, so names like "Nuts & Bolts" do not break the request.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & GlobalVariable1.gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & GlobalVariable1.gReMaxVal & Chr(34) & "</SVTODATE><STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_StockItem) & "</STOCKITEMNAME></STATICVARIABLES><REPORTNAME>Stock Vouchers</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & GlobalVariable1.gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & GlobalVariable1.gReMaxVal & Chr(34) & "</SVTODATE><STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_StockItem) & "</STOCKITEMNAME></STATICVARIABLES><REPORTNAME>Stock Vouchers</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

                End If
                sXML = Nothing
                ' The reply text becomes sXML. If this call throws, the catch below reports a
                ' connection error and leaves.
                sXML = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" is stripped from the reply. A Nothing reply makes Replace throw,
                    ' which is ignored here and handled by the check after the outer Try.
                    sXML = sXML.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' Without reply text, the progress bar is stopped and the routine exits before any
            ' grid or sheet work.
            If sXML = Nothing Then
                Call GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim s As String = sXML
                ' Encoded line breaks and &quot; entities are removed from the raw text, so
                ' multi-line values load as one line. Quote marks inside names and narrations
                ' disappear.
                Dim regexxt As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim subst As String = regexxt.Replace(s, "")
                sXML = subst
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before parsing.
                sXML = sXML.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc As New System.Xml.XmlDocument()
                Try
                    ' Parsing straight from the string is tried first.
                    xmlDoc.Load(New IO.StringReader(sXML))

                Catch ex As Exception
                    ' If that fails, GetNewXMLFile is given the text and test_Db.XML under
                    ' pfFolderPath is loaded instead. If that load also throws, the outer catch
                    ' shows the error and exits. The file is deleted once the sheet is built.
                    GetNewXMLFile(sXML)

                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                Dim sValue As String = ""
                ' Each ArrayList below holds one grid column, kept as text. Entries are matched by
                ' position only, so the m-th date pairs with the m-th account, type and block
                ' values.
                Dim DSPVchDate As New ArrayList

                Dim DSPVchItemAccount As String = ""
                Dim DSPVchItemAccountary As New ArrayList

                Dim DSPVchType As String = ""
                Dim DSPVchTypeary As New ArrayList


                Dim DSPVchinQty As String = ""
                Dim DSPVchinQtyary As New ArrayList

                Dim DSPVchinRate As String = ""
                Dim DSPVchinRateary As New ArrayList

                Dim DSPVchinAmt As String = ""
                Dim DSPVchinAmtary As New ArrayList

                Dim DSPVchoutQty As String = ""
                Dim DSPVchoutQtyary As New ArrayList

                Dim DSPVchoutRate As String = ""
                Dim DSPVchoutRatery As New ArrayList

                Dim DSPVchNetoutAmt As String = ""
                Dim DSPVchNetoutAmtary As New ArrayList

                Dim DSPVchClQty As String = ""
                Dim DSPVchClQtyary As New ArrayList

                Dim DSPVchClRate As String = ""
                Dim DSPVchClRatery As New ArrayList

                Dim DSPVchClAmt As String = ""
                Dim DSPVchClAmtary As New ArrayList

                ' The absolute path only matches a root element named ENVELOPE, so this loop runs
                ' once or not at all.
                Dim xmlNodes As System.Xml.XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each xmlNode As System.Xml.XmlNode In xmlNodes
                    ' Dates are direct children of ENVELOPE. Their count later fixes how many grid
                    ' rows are made.
                    Dim xmlList As System.Xml.XmlNodeList = xmlNode.SelectNodes("DSPVCHDATE")
                    For Each xmlNode1 As System.Xml.XmlNode In xmlList
                        Try
                            sValue = xmlNode1.InnerText
                            DSPVchDate.Add(sValue)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim itemAccountList As System.Xml.XmlNodeList = xmlNode.SelectNodes("DSPVCHITEMACCOUNT")
                    For Each xmlNode1 As System.Xml.XmlNode In itemAccountList
                        Try
                            DSPVchItemAccount = xmlNode1.InnerText
                            DSPVchItemAccountary.Add(DSPVchItemAccount)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim typeList As System.Xml.XmlNodeList = xmlNode.SelectNodes("DSPVCHTYPE")
                    For Each xmlNode1 As System.Xml.XmlNode In typeList
                        Try
                            DSPVchType = xmlNode1.InnerText
                            DSPVchTypeary.Add(DSPVchType)
                        Catch ex As Exception

                        End Try
                    Next
                    ' Each inward block supplies a quantity, rate and amount. If a child element
                    ' is missing, SelectSingleNode returns Nothing, InnerText throws, and that
                    ' value is skipped. Later entries of that list then sit one position earlier
                    ' than their dates.
                    Dim inBlockList As System.Xml.XmlNodeList = xmlNode.SelectNodes("DSPINBLOCK")
                    For Each xmlNode1 As System.Xml.XmlNode In inBlockList

                        Try
                            DSPVchinQty = xmlNode1.SelectSingleNode("DSPVCHINQTY").InnerText
                            DSPVchinQtyary.Add(DSPVchinQty)
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVchinRate = xmlNode1.SelectSingleNode("DSPVCHINRATE").InnerText
                            ' Removing "-" drops the sign, so a rate of "-125.50" is stored as
                            ' "125.50". Quantities keep their text as given.
                            DSPVchinRateary.Add(DSPVchinRate.Replace("-", ""))
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVchinAmt = xmlNode1.SelectSingleNode("DSPVCHINAMT").InnerText
                            DSPVchinAmtary.Add(DSPVchinAmt.Replace("-", ""))
                        Catch ex As Exception

                        End Try
                    Next
                    ' Outward blocks follow the same pattern. The amount is taken from the net
                    ' outward element.
                    Dim outBlockList As System.Xml.XmlNodeList = xmlNode.SelectNodes("DSPOUTBLOCK")
                    For Each xmlNode1 As System.Xml.XmlNode In outBlockList

                        Try
                            DSPVchoutQty = xmlNode1.SelectSingleNode("DSPVCHOUTQTY").InnerText
                            DSPVchoutQtyary.Add(DSPVchoutQty)
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVchoutRate = xmlNode1.SelectSingleNode("DSPVCHOUTRATE").InnerText
                            DSPVchoutRatery.Add(DSPVchoutRate.Replace("-", ""))
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVchNetoutAmt = xmlNode1.SelectSingleNode("DSPVCHNETTOUTAMT").InnerText
                            DSPVchNetoutAmtary.Add(DSPVchNetoutAmt.Replace("-", ""))
                        Catch ex As Exception

                        End Try


                    Next
                    ' Closing blocks give the running closing quantity, rate and amount after each
                    ' voucher.
                    Dim clBlockList As System.Xml.XmlNodeList = xmlNode.SelectNodes("DSPCLBLOCK")
                    For Each xmlNode1 As System.Xml.XmlNode In clBlockList

                        Try
                            DSPVchClQty = xmlNode1.SelectSingleNode("DSPVCHCLQTY").InnerText
                            DSPVchClQtyary.Add(DSPVchClQty)
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVchClRate = xmlNode1.SelectSingleNode("DSPVCHCLRATE").InnerText
                            DSPVchClRatery.Add(DSPVchClRate.Replace("-", ""))
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVchClAmt = xmlNode1.SelectSingleNode("DSPVCHCLAMT").InnerText
                            DSPVchClAmtary.Add(DSPVchClAmt.Replace("-", ""))
                        Catch ex As Exception

                        End Try

                    Next
                    Dim LedgerName As String = Nothing
                    Dim ClosingValue As String = Nothing
                    ' One grid row is added per date. A list shorter than the date list throws on
                    ' ArrayList(m), and the catch leaves that cell blank. For example, 3 dates and
                    ' 2 closing amounts leave column 11 empty on the third row.
                    For m As Integer = 0 To xmlList.Count - 1
                        DGV_DisplayInvTransactions.Rows.Add()
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(0).Value = DSPVchDate(m)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(1).Value = DSPVchItemAccountary(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(2).Value = DSPVchTypeary(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(3).Value = DSPVchinQtyary(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(4).Value = DSPVchinRateary(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(5).Value = DSPVchinAmtary(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(6).Value = DSPVchoutQtyary(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(7).Value = DSPVchoutRatery(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(8).Value = DSPVchNetoutAmtary(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(9).Value = DSPVchClQtyary(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(10).Value = DSPVchClRatery(m)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(11).Value = DSPVchClAmtary(m)
                        Catch ex As Exception

                        End Try
                    Next

                Next

            Catch ex As Exception
                ' A load or traversal error stops the run here with the message, and no sheet is
                ' created.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            GFName = "StockWithCrOrZeroBal"

            ' An item that produced no rows is added to EmptyStatus so the caller can report it,
            ' and no sheet is added.
            If DGV_DisplayInvTransactions.RowCount = 0 Then
                Call EndProgressBar()
                EmptyStatus.Add(Selected_StockItem)

                Exit Sub
            End If

            Dim xlsheet As Object


            ' Worksheets.Add with only the After argument set inserts the new sheet right after
            ' the current active sheet, and the new sheet becomes the active one.
            xlsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
                    (Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), _
                    Type.Missing, Type.Missing)

            Dim gShName = GlobalVariable1.GFName
            Try
                ' The lookup key comes from GFName. If the key is absent, the sheet keeps its
                ' default name until it is renamed after the stock item near the end.
                Dim vchShName As String = GlobalVariable1.ListOfSheetNames(gShName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & vchShName

            Catch

            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            Try
                ' Column A is set to text format before pasting, so pasted dates stay as text
                ' until Fix_Dates runs later.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            ' Row 1 gets the grid's header texts, one per grid column, so sheet columns follow the
            ' grid's column order.
            For a As Integer = 0 To DGV_DisplayInvTransactions.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1) = DGV_DisplayInvTransactions.Columns(a).HeaderText.ToString
            Next
            Dim sheet111 As Object
            Dim sheet1 As Object
            Dim objMissing111 As Object = System.Reflection.Missing.Value
            sheet1 = Globals.ThisAddIn.Application.ActiveSheet
            sheet111 = sheet1
            sheet111.Range("A1", objMissing111).EntireRow.Font.Bold = True
            ' Headers are left out of the copy because row 1 already holds them. The grid text
            ' goes through the system clipboard, which overwrites and then clears whatever the
            ' user had there.
            DGV_DisplayInvTransactions.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayInvTransactions.SelectAll()

            Dim gridTxt As String = TryCast(DGV_DisplayInvTransactions.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(gridTxt, TextDataFormat.UnicodeText)

            ' The paste target starts at A2 and ends on row RowCount + 1 to allow for the header.
            ' For example, 30 grid rows fill rows 2 to 31.
            sheet111.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_DisplayInvTransactions.ColumnCount) & DGV_DisplayInvTransactions.RowCount + 1, objMissing111).Select()
            sheet111.Paste()
            Clipboard.Clear()

            sheet111 = Nothing
            releaseObject1(sheet1)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim i
            ' Each used column is autofitted and then capped at a width of 80. Capped columns get
            ' wrapped text so long narrations stay readable.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.wraptext = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            FreezeHeaderRow()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' The temporary XML file from the parse fallback is removed if it exists. Errors
                ' here are ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()

            Catch ex As Exception

            End Try

            Try
                ' The opening balance fields used next (StartingDate, OB_Qty, OB_Rate, OB_Value)
                ' are read after this call. If it fails, they keep whatever values they already
                ' held.
                GettingOpbalance()

            Catch ex As Exception

            End Try


            Try
                ' A blank row is inserted at row 2, pushing the vouchers down one row. The opening
                ' balance is written to both the inward columns (D to F) and the closing columns
                ' (J to L), because at the start the closing stock equals the opening stock.
                Globals.ThisAddIn.Application.Rows("2:2").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Opening Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = StartingDate
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' Quantities get a " Nos" suffix and values lose their sign. For example, OB_Qty
                ' "40" and OB_Value "-8000" give "40 Nos" and "8000". A Nothing OB_Value makes
                ' Replace throw, so the remaining cells are skipped.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Qty & " Nos"
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Rate
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Value.Replace("-", "")
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Qty & " Nos"
                Globals.ThisAddIn.Application.ActiveSheet.Range("K2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Rate
                Globals.ThisAddIn.Application.ActiveSheet.Range("L2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Value.Replace("-", "")
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try


            Try
                ' Only the "Opening Balance" label cell is reset to left alignment without wrap,
                ' indent or merge.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Dim selected As Object
                selected = Globals.ThisAddIn.Application.Selection
                With selected
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .VerticalAlignment = Excel.Constants.xlBottom
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
            Catch ex As Exception

            End Try

            ' All quantity, rate and amount columns from D to L are right aligned.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:L").Select()
            Dim selected33 As Object
            selected33 = Globals.ThisAddIn.Application.Selection
            With selected33
                .HorizontalAlignment = Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With

            ' The Comma style is applied only to the rate and amount pairs of the inward, outward
            ' and closing groups. The quantity columns D, G and J keep their text values with
            ' units.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Try
                Fix_Dates()
            Catch ex As Exception

            End Try

            Dim one4 = Selected_StockItem
            Try

                ' The sheet is renamed after the stock item, replacing the earlier "Vch_" name. If
                ' Excel rejects the name, for example a duplicate or one over 31 characters, the
                ' current second is appended instead. If that also fails, the outer catch reports
                ' it.
                one4 = REMOVEALPHANUMERIC(one4)
                Globals.ThisAddIn.Application.ActiveSheet.Name = one4
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = one4 & "_" & Now.Second
            End Try

            Dim Wss As String
            Wss = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The final sheet name is recorded in Ary_SelectedWorkSheetNames so later steps can
            ' find each generated sheet.
            Ary_SelectedWorkSheetNames.Add(Wss)
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


        Catch ex As Exception
            ' Any other failure stops the progress bar, restores screen updating and shows the error.
            Call GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try
#End Region

#End Region
    End Sub

#End Region

End Class
