' Fetches the "Stock Vouchers" report for the item in Selected_StockItem, parses the XML reply
' into DGV_DisplayInvTransactions, and then turns that grid into a new formatted worksheet in the
' active Excel workbook. Control runs in a fixed order: build RequestXML, get the reply from
' Response_TallyRequest, clean the text, load it as XML, gather each field into its own parallel
' list, fill grid rows by index, paste the grid through the clipboard, format, add an
' opening-balance row and rename the sheet. The method shares form-level state with its helpers:
' it reads gReMinVal, gReMaxVal and the OB_ fields and StartingDate filled by GettingOpbalance,
' and it records results in EmptyStatus and Ary_SelectedWorkSheetNames. Most steps sit in their
' own Try block that swallows errors, so one failed step does not stop the steps after it.
Imports System
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Directory
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.Collections
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Strings
Imports Path = System.IO.Path
Imports System.Management
Imports WINCER_GRD.CustomFlexCell
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Text.RegularExpressions.Regex


Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    Private Sub StockItems4Vouchers()
        ' Screen updating and alerts are switched off before the many Select calls below, so Excel
        ' neither redraws after each call nor stops on a prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is emptied and unbound because rows are added one by one below, and rows left
        ' from an earlier item would otherwise mix with the new ones.
        DGV_DisplayInvTransactions.Rows.Clear()
        DGV_DisplayInvTransactions.DataSource = Nothing
        Try
            STartProgressBar()
            Dim Response_Xml As String = Nothing
            RequestXML = Nothing
            ''From RequestXML to Sending Requst to Tally and read Response

            Try
                ' Both options build the same envelope: a date range from 1 April of gReMinVal to
                ' 31 March of gReMaxVal, with each date wrapped in quote characters.
                ' SecurityElement.Escape turns an item name such as A&B into A&amp;B so it cannot
                ' break the request XML. If neither option is checked, RequestXML stays Nothing
                ' when the request is sent.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" & "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE><STOCKITEMNAME>" + System.Security.SecurityElement.Escape(Selected_StockItem) + "</STOCKITEMNAME></STATICVARIABLES><REPORTNAME>" + "Stock Vouchers" + "</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" & "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE><STOCKITEMNAME>" + System.Security.SecurityElement.Escape(Selected_StockItem) + "</STOCKITEMNAME></STATICVARIABLES><REPORTNAME>" + "Stock Vouchers" + "</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If
                Response_Xml = Nothing
                ' Any exception raised while getting the reply lands in the handler below, which
                ' shows the message and leaves the method before any parsing.
                Response_Xml = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the reply. If the reply is Nothing,
                    ' Replace throws and the empty Catch leaves Response_Xml as Nothing.
                    Response_Xml = Response_Xml.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB a string compared with Nothing is also equal when it is "", so an empty reply
            ' ends the method here, just as a missing one does.
            If Response_Xml = Nothing Then
                EndProgressBar()
                Return
            End If
            Try
                Dim input As String = Response_Xml


                Dim pattern As String

                ' This removes encoded CR/LF pairs, lone CR and lone LF, and &quot;. Quote
                ' characters are dropped from the values rather than decoded.
                pattern = "&#13;&#10;" & "|" & "&#10;" & "|" & "&#13;" & "|" & ("&quot;")

                Dim rgx As New System.Text.RegularExpressions.Regex(pattern, RegularExpressions.RegexOptions.Compiled)

                ' As a traced example, &quot;Box&quot;&#13;&#10;Lid becomes BoxLid, because each
                ' match is replaced with nothing.
                Dim result As String = rgx.Replace(input, "")
                Response_Xml = result
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before loading.
                Response_Xml = Response_Xml.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim XMLDoc As New System.Xml.XmlDocument

                Try
                    ' The first attempt parses the cleaned string directly from memory.
                    XMLDoc.Load(New StringReader(Response_Xml))

                Catch ex As Exception
                    ' If parsing fails, the XML is loaded from a fixed file under pfFolderPath
                    ' instead. That same path is deleted near the end of the method. If this
                    ' second load also fails, the outer handler shows the error and returns.
                    GetNewXMLFile(Response_Xml)
                    XMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim Allledgers As XmlNodeList
                Dim DSPCLDATE As String = ""
                Dim AryDSPCLDATE = New ArrayList
                Dim DSPVCHNO As String = ""
                Dim AryDSPVCHNO = New ArrayList
                Dim DSPVCHTYPE As String = ""
                Dim AryDSPVCHTYPE = New ArrayList
                Dim DSPINQTY As String = ""
                Dim ArayDSPINQTY = New ArrayList
                Dim DSPINRATE As String = ""
                Dim aryDSPINRATE = New ArrayList
                Dim DSPINVALUE As String = ""
                Dim ArayDSPINVALUE = New ArrayList
                Dim DSPOUTQTY As String = ""
                Dim ArayDSPOUTQTY = New ArrayList
                Dim DSPOUTRate As String = ""
                Dim ArayDSPOUTRATE = New ArrayList
                Dim DSPOUTNETTvalue As String = ""
                Dim arayDSPOUTNETTvalue = New ArrayList
                Dim DSPClQTY As String = ""
                Dim arayDSPClQTY = New ArrayList
                Dim DSPClRATE As String = ""
                Dim arayDSPClRATE = New ArrayList
                Dim DSPCLVALUE As String = ""
                Dim ArayDSPCLVALUE = New ArrayList
                ' The XPath is absolute, so it is evaluated from the document root. It returns the
                ' ENVELOPE root element alone, or nothing, which means this loop runs at most
                ' once.
                Allledgers = XMLDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each Curnode As Xml.XmlNode In Allledgers
                    ' Each field of the report is a direct child of ENVELOPE. Each field is
                    ' collected into its own list, and entry i of each list is taken to belong to
                    ' the same voucher.
                    Dim DSPCldate1 As XmlNodeList = Curnode.SelectNodes("DSPVCHDATE")
                    For Each CurCol As Xml.XmlNode In DSPCldate1

                        Try
                            DSPCLDATE = CurCol.InnerText

                            AryDSPCLDATE.Add(DSPCLDATE)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The DSPVCHITEMACCOUNT text is kept in AryDSPVCHNO and ends up in grid column
                    ' 1.
                    Dim DSPVCHNOList As XmlNodeList = Curnode.SelectNodes("DSPVCHITEMACCOUNT")
                    For Each CurCol As Xml.XmlNode In DSPVCHNOList

                        Try
                            DSPVCHNO = CurCol.InnerText
                            AryDSPVCHNO.Add(DSPVCHNO)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim DSPVCHTYPEList As XmlNodeList = Curnode.SelectNodes("DSPVCHTYPE")
                    For Each CurCol As Xml.XmlNode In DSPVCHTYPEList

                        Try
                            DSPVCHTYPE = CurCol.InnerText
                            AryDSPVCHTYPE.Add(DSPVCHTYPE)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Each DSPINBLOCK holds the inward quantity, rate and amount. If a block lacks
                    ' one of these children, SelectSingleNode returns Nothing and InnerText
                    ' throws. That value is then skipped, and the list becomes shorter than the
                    ' date list.
                    Dim DSPINBLOCKLIST As XmlNodeList = Curnode.SelectNodes("DSPINBLOCK")
                    For Each CurCol As Xml.XmlNode In DSPINBLOCKLIST

                        Try
                            DSPINQTY = CurCol.SelectSingleNode("DSPVCHINQTY").InnerText
                            ArayDSPINQTY.Add(DSPINQTY)
                        Catch ex As Exception
                        End Try
                        Try
                            DSPINRATE = CurCol.SelectSingleNode("DSPVCHINRATE").InnerText
                            ' Minus signs are stripped from rates and amounts, so "-1,250.00" is
                            ' stored as "1,250.00". Quantities keep their sign.
                            aryDSPINRATE.Add(DSPINRATE.Replace("-", ""))
                        Catch ex As Exception
                        End Try
                        Try
                            DSPINVALUE = CurCol.SelectSingleNode("DSPVCHINAMT").InnerText
                            ArayDSPINVALUE.Add(DSPINVALUE.Replace("-", ""))
                        Catch ex As Exception
                        End Try
                    Next
                    'DSPOUTBLOCK
                    Dim DSPOUTBLOCKLIST As XmlNodeList = Curnode.SelectNodes("DSPOUTBLOCK")
                    ' Outward blocks follow the same pattern, with the net outward amount used as
                    ' the value.
                    For Each CurCol As Xml.XmlNode In DSPOUTBLOCKLIST

                        Try
                            DSPOUTQTY = CurCol.SelectSingleNode("DSPVCHOUTQTY").InnerText
                            ArayDSPOUTQTY.Add(DSPOUTQTY)

                        Catch ex As Exception
                        End Try
                        Try
                            DSPOUTRate = CurCol.SelectSingleNode("DSPVCHOUTRATE").InnerText
                            ArayDSPOUTRATE.Add(DSPOUTRate.Replace("-", ""))
                        Catch ex As Exception
                        End Try
                        Try
                            DSPOUTNETTvalue = CurCol.SelectSingleNode("DSPVCHNETTOUTAMT").InnerText
                            arayDSPOUTNETTvalue.Add(DSPOUTNETTvalue.Replace("-", ""))
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DSPCLBLOCKLIST As XmlNodeList = Curnode.SelectNodes("DSPCLBLOCK")
                    ' Closing blocks give the running closing quantity, rate and amount for each
                    ' voucher.
                    For Each CurCol As Xml.XmlNode In DSPCLBLOCKLIST

                        Try
                            DSPClQTY = CurCol.SelectSingleNode("DSPVCHCLQTY").InnerText
                            arayDSPClQTY.Add(DSPClQTY)
                        Catch ex As Exception
                        End Try
                        Try
                            DSPClRATE = CurCol.SelectSingleNode("DSPVCHCLRATE").InnerText
                            arayDSPClRATE.Add(DSPClRATE.Replace("-", ""))
                        Catch ex As Exception
                        End Try
                        Try
                            DSPCLVALUE = CurCol.SelectSingleNode("DSPVCHCLAMT").InnerText
                            ArayDSPCLVALUE.Add(DSPCLVALUE.Replace("-", ""))
                        Catch ex As Exception
                        End Try
                    Next


                    ' The number of DSPVCHDATE nodes decides how many rows are added. If any other
                    ' list is shorter, indexing past its end throws, and the cell is left empty.
                    For i As Integer = 0 To DSPCldate1.Count - 1
                        DGV_DisplayInvTransactions.Rows.Add()
                        Try
                            ' Columns 0 to 11 are date, item account, voucher type, then quantity,
                            ' rate and value for inward, outward and closing, in that order. Each
                            ' cell has its own Try so that one missing value does not blank the
                            ' rest of the row.
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(0).Value = AryDSPCLDATE(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(1).Value = AryDSPVCHNO(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(2).Value = AryDSPVCHTYPE(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(3).Value = ArayDSPINQTY(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(4).Value = aryDSPINRATE(i)

                        Catch ex As Exception
                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(5).Value = ArayDSPINVALUE(i)
                        Catch ex As Exception
                        End Try
                        Try

                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(6).Value = ArayDSPOUTQTY(i)
                        Catch ex As Exception
                        End Try
                        Try

                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(7).Value = ArayDSPOUTRATE(i)
                        Catch ex As Exception
                        End Try
                        Try

                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(8).Value = arayDSPOUTNETTvalue(i)
                        Catch ex As Exception
                        End Try

                        Try

                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(9).Value = arayDSPClQTY(i)
                        Catch ex As Exception
                        End Try
                        Try

                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(10).Value = arayDSPClRATE(i)
                        Catch ex As Exception
                        End Try

                        Try

                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(11).Value = ArayDSPCLVALUE(i)
                        Catch ex As Exception
                        End Try
                    Next

                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            ' GFName is the base name handed to ListOfSheetNames for the temporary sheet name.
            GFName = "NegStock"
            ' An item with no voucher rows gets no sheet. Its name is recorded in EmptyStatus
            ' instead.
            If DGV_DisplayInvTransactions.RowCount = 0 Then
                EndProgressBar()
                EmptyStatus.Add(Selected_StockItem)
                Return
            End If
            ' Worksheets.Add with only the After argument places the new sheet right after the
            ' active one and makes it active, which every ActiveSheet call below relies on.
            Dim xlObj As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim STRSheetName As String
            Dim s As String
            STRSheetName = GFName
            Try
                s = ListOfSheetNames(STRSheetName)
                ' The sheet first gets a "Vch_" name. It is renamed again after the stock item
                ' near the end.
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + s
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Try
                ' Column A is set to text format before the paste so that pasted date strings are
                ' kept as typed and not converted by Excel. Fix_Dates deals with them later.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            For ICount = 0 To (DGV_DisplayInvTransactions.Columns.Count - 1)
                ' Row 1 receives the grid's column header texts, one per column.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ICount + 1) = DGV_DisplayInvTransactions.Columns(ICount).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim xlWorkSheet As Object = xlSheet

            xlWorkSheet.Range("A1", misValue).EntireRow.Font.Bold = True

            ' The copy leaves out the headers because row 1 already holds them.
            ' GetClipboardContent gives tab-separated text, and Excel splits that into cells when
            ' it is pasted.
            DGV_DisplayInvTransactions.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayInvTransactions.SelectAll()
            Dim data As String = TryCast(DGV_DisplayInvTransactions.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' This replaces whatever text the user had on the clipboard. The clipboard is cleared
            ' after the paste.
            Clipboard.SetText(data, TextDataFormat.UnicodeText)

            ' The paste range starts at A2 and ends at row RowCount + 1, because row 1 is the
            ' header. For example, 40 grid rows fill rows 2 to 41.
            xlWorkSheet.Range("A2:" & ConvertToLetter(DGV_DisplayInvTransactions.ColumnCount) & DGV_DisplayInvTransactions.RowCount + 1, misValue).Select()
            xlWorkSheet.Paste()
            Clipboard.Clear()
            xlWorkSheet = Nothing
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' Autofit runs before the width cap below, so the cap acts on widths that already fit
            ' the content.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment =
          Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment =
                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment =
                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment =
             Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment =
                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit



            ' Any column that autofits wider than 80 is cut back to 80 with wrapping turned on.
            ' For example, a width of 120 becomes 80, and long item accounts wrap inside the cell.
            For J = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, J + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, J + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, J + 1).select()

            Next
            FreezeHeaderRow()


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment =
              Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            EndProgressBar()

            Try
                ' The fallback XML file is removed whether or not it was used for this item.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                ' Both calls share one Try, so if HormoniseColName throws, HormoniseWorksheetName
                ' is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                ' GettingOpbalance must run before the insertion below, because it supplies
                ' OB_Qty, OB_Rate, OB_Value and StartingDate. If it throws, the row is written
                ' with whatever those hold already.
                GettingOpbalance()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Rows("2:2").Select()

                ' A blank row is inserted at row 2 and every voucher row moves down by one. The
                ' opening balance then sits between the header and the first voucher.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown,
                                                           CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Opening Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = StartingDate

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                ' The opening quantity, with " Nos" added, is written to both the inward quantity
                ' column D and the closing quantity column J. Rate and value are also mirrored, so
                ' the opening row reads as a balance that is both received and carried.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Qty + " " + "Nos"

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Rate

                Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                ' OB_Value loses its minus signs here, the same way the voucher values did. If it
                ' is Nothing, Replace throws, and J2 to L2 and the autofit are skipped.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Value.Replace("-", "")

                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = OB_Qty + " " + "Nos"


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
                ' B2 is reset to plain left alignment so that the "Opening Balance" label does not
                ' pick up the centred format copied from the header row by the insert.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()

                With Globals.ThisAddIn.Application.Selection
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

            ' All the quantity, rate and value columns D to L are right-aligned.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:L").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

            Try
                ' Date fixing runs last, after the opening-balance row is in place, so it also
                ' covers A2.
                Fix_Dates()
            Catch ex As Exception
            End Try


            Dim Str_StockItem As String = Selected_StockItem
            Try
                ' If Excel rejects the name, for example because a sheet with that name already
                ' exists, the current second is appended instead, giving a name such as Name_37. A
                ' failure there too falls through to the outer handler.
                Str_StockItem = REMOVEALPHANUMERIC(Str_StockItem)
                Globals.ThisAddIn.Application.ActiveSheet.Name = Str_StockItem
            Catch ex As Exception

                Globals.ThisAddIn.Application.ActiveSheet.Name = Str_StockItem & "_" & Now.Second
            End Try
            Dim Str_WorkSheetNames As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The final sheet name is recorded so that later code can find the sheets created for
            ' the selected items.
            Ary_SelectedWorkSheetNames.Add(Str_WorkSheetNames)
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' The outer handler only stops the progress bar. No message is shown for errors that
            ' reach it.
            EndProgressBar()
        End Try
    End Sub


End Class
