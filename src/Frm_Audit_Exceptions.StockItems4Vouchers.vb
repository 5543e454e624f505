' Pulls the stock voucher register for one stock item, Selected_StockItem, over the financial year
' bounded by gReMinVal and gReMaxVal, and lays it out as a new formatted worksheet in the active
' Excel workbook. StockItems4Vouchers builds an XML export request in GlobalVariable1.RequestXML
' and takes the reply from Response_TallyRequest. It cleans the reply, parses it into parallel
' ArrayLists and fills DGV_DisplayInvTransactions, then copies the grid through the clipboard onto
' a sheet inserted after the active one. An opening balance row is then inserted at row 2 from
' StartingDate, OB_Qty, OB_Rate and OB_Value, read after GettingOpbalance runs. Items with no
' vouchers are added to EmptyStatus instead of getting a sheet, and each sheet that is created has
' its name appended to Ary_SelectedWorkSheetNames.
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports Microsoft.Office.Tools.Excel
Imports System.IO
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Web
Imports Newtonsoft.Json
Imports System.Xml
Imports System.Text.RegularExpressions

Imports System.Threading.Thread
Imports System.Management
Imports System.Xml.XmlDocument
Imports System.Security.Cryptography
Imports System.Text.UTF8Encoding
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Security.Permissions
Imports System.Reflection


Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nearly every step after the sheet is added works through
    ''' Globals.ThisAddIn.Application.ActiveSheet, so it relies on that new sheet staying active.
    ''' Most failures are swallowed where they occur. Only connection errors, XML load errors and
    ''' errors outside the inner Try blocks end the run. ScreenUpdating and DisplayAlerts are
    ''' switched off first so the many Select calls do not repaint the screen and Excel prompts do
    ''' not interrupt.
    ''' </summary>
    Private Sub StockItems4Vouchers()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Emptying the grid matters because the zero-row check further down decides whether any
        ' sheet is made; rows left from an earlier item would otherwise be counted and pasted
        ' again.
        DGV_DisplayInvTransactions.Rows.Clear()
        DGV_DisplayInvTransactions.DataSource = Nothing
        Dim str_SelectedStkItems As String
        Dim SelectedText As String
        Dim sh As String

        Try
            GlobalVariable1.STartProgressBar()


            str_SelectedStkItems = Nothing
            GlobalVariable1.RequestXML = Nothing

            Try
                ' Both options build the same envelope. The range runs from 1 April of gReMinVal
                ' to 31 March of gReMaxVal, so gReMinVal = Y and gReMaxVal = Y+1 give 01/04/Y to
                ' 31/03/Y+1. The item name passes through SecurityElement.Escape so characters
                ' such as & or < in it do not break the XML.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER>" & _
"<BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
 "<SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE>" & _
 "<SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE>" & _
 "<STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_StockItem) & "</STOCKITEMNAME></STATICVARIABLES>" & _
 "<REPORTNAME>Stock Vouchers</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER>" & _
"<BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
 "<SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE>" & _
 "<SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE>" & _
 "<STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_StockItem) & "</STOCKITEMNAME></STATICVARIABLES>" & _
 "<REPORTNAME>Stock Vouchers</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If


                str_SelectedStkItems = Nothing

                ' Response_TallyRequest is called only after RequestXML has been set above.
                str_SelectedStkItems = GlobalVariable1.Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws and the empty handler leaves it
                    ' Nothing, so the check further down ends the run.
                    str_SelectedStkItems = str_SelectedStkItems.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failure while requesting ends the run with a message, and screen updating is
                ' restored on this path.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string, so an empty reply ends the run too, with no sheet created.
            If str_SelectedStkItems = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                SelectedText = str_SelectedStkItems
                ' Encoded carriage returns, line feeds and &quot; entities are removed before
                ' parsing, so text values such as account names lose embedded line breaks and
                ' double quotes.
                Dim regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replaced = regex.Replace(SelectedText, "")
                str_SelectedStkItems = replaced
            Catch ex As Exception
            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before the parse.
                str_SelectedStkItems = str_SelectedStkItems.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim root As New XmlDocument
                Try
                    ' If the text cannot be parsed directly, GetNewXMLFile is given the text and
                    ' the document is loaded from test_Db.XML under pfFolderPath instead. If this
                    ' second load also fails, the outer handler shows the error and stops.
                    root.Load(New StringReader(str_SelectedStkItems))
                Catch ex As Exception
                    GetNewXMLFile(str_SelectedStkItems)
                    root.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' Each field gets its own ArrayList, filled in document order. A grid row takes
                ' the same index from every list, so values are matched by position, not by
                ' voucher.
                Dim DSPVCHDATE As String = ""
                Dim arraylist_DSPVCHDATE As New ArrayList
                Dim DSPVCHITEMACCOUNT As String = ""
                Dim arraylist_DSPVCHITEMACCOUNT As New ArrayList

                Dim DSPVCHTYPE As String = ""
                Dim arraylist_DSPVCHTYPE As New ArrayList

                Dim DSPVCHINQTY As String = ""
                Dim arraylist_DSPVCHINQTY As New ArrayList
                Dim DSPVCHINRATE As String = ""
                Dim arraylist_DSPVCHINRATE As New ArrayList
                Dim DSPVCHINAMT As String = ""
                Dim arraylist_DSPVCHINAMT As New ArrayList

                Dim DSPVCHOUTQTY As String = ""
                Dim arraylist_DSPVCHOUTQTY As New ArrayList
                Dim DSPVCHOUTRATE As String = ""
                Dim arraylist_DSPVCHOUTRATE As New ArrayList
                Dim DSPVCHNETTOUTAMT As String = ""
                Dim arraylist_DSPVCHNETTOUTAMT As New ArrayList


                Dim DSPVCHCLQTY As String = ""
                Dim arraylist_DSPVCHCLQTY As New ArrayList
                Dim DSPVCHCLRATE As String = ""
                Dim arraylist_DSPVCHCLRATE As New ArrayList
                Dim DSPVCHCLAMT As String = ""
                Dim arraylist_DSPVCHCLAMT As New ArrayList

                ' The absolute path "/ENVELOPE" matches the document element only when it is named
                ' ENVELOPE, so at most one pass is made. Any other root leaves every list empty
                ' and the item ends up in EmptyStatus.
                Dim DSPSTKITEM_Nodes As XmlNodeList = root.DocumentElement.SelectNodes("/ENVELOPE")
                For Each DSPSTKITEM_Nodes_Node As XmlNode In DSPSTKITEM_Nodes
                    Dim xmlNode_DSPVCHDATE As XmlNodeList = DSPSTKITEM_Nodes_Node.SelectNodes("DSPVCHDATE")

                    For Each AliasNode_DSPVCHDATE As XmlNode In xmlNode_DSPVCHDATE
                        Try
                            DSPVCHDATE = AliasNode_DSPVCHDATE.InnerText
                            arraylist_DSPVCHDATE.Add(DSPVCHDATE)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim XmlNode_DSPVCHITEMACCOUNT As XmlNodeList = DSPSTKITEM_Nodes_Node.SelectNodes("DSPVCHITEMACCOUNT")

                    For Each AliasNode_DSPVCHITEMACCOUNT As XmlNode In XmlNode_DSPVCHITEMACCOUNT
                        Try

                            DSPVCHITEMACCOUNT = AliasNode_DSPVCHITEMACCOUNT.InnerText

                            arraylist_DSPVCHITEMACCOUNT.Add(DSPVCHITEMACCOUNT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim XmlNode_DSPVCHTYPE As XmlNodeList = DSPSTKITEM_Nodes_Node.SelectNodes("DSPVCHTYPE")

                    For Each AliasNode_DSPVCHTYPE As XmlNode In XmlNode_DSPVCHTYPE
                        Try
                            DSPVCHTYPE = AliasNode_DSPVCHTYPE.InnerText
                            arraylist_DSPVCHTYPE.Add(DSPVCHTYPE)
                        Catch ex As Exception

                        End Try
                    Next


                    ' Inward, outward and closing figures sit in DSPINBLOCK, DSPOUTBLOCK and
                    ' DSPCLBLOCK. If a block lacks one child, SelectSingleNode returns Nothing and
                    ' the InnerText call throws. That list then gets no entry, so its later
                    ' entries move up one row.
                    Dim DSPINBLOCK As XmlNodeList = DSPSTKITEM_Nodes_Node.SelectNodes("DSPINBLOCK")
                    For Each DSPINBLOCK_Node As XmlNode In DSPINBLOCK
                        Try
                            DSPVCHINQTY = DSPINBLOCK_Node.SelectSingleNode("DSPVCHINQTY").InnerText
                            arraylist_DSPVCHINQTY.Add(DSPVCHINQTY)
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVCHINRATE = DSPINBLOCK_Node.SelectSingleNode("DSPVCHINRATE").InnerText
                            ' Every hyphen is removed from rates and amounts, so -1,250.00 becomes
                            ' 1,250.00; quantities keep their sign.
                            Dim Temp_DSPVCHINRATE As String = DSPVCHINRATE.Replace("-", "")
                            arraylist_DSPVCHINRATE.Add(Temp_DSPVCHINRATE)
                        Catch ex As Exception

                        End Try

                        Try
                            DSPVCHINAMT = DSPINBLOCK_Node.SelectSingleNode("DSPVCHINAMT").InnerText
                            Dim Temp_DSPVCHINAMT As String = DSPVCHINAMT.Replace("-", "")
                            arraylist_DSPVCHINAMT.Add(Temp_DSPVCHINAMT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPOUTBLOCK As XmlNodeList = DSPSTKITEM_Nodes_Node.SelectNodes("DSPOUTBLOCK")
                    For Each DSPOUTBLOCK_Node As XmlNode In DSPOUTBLOCK
                        Try
                            DSPVCHOUTQTY = DSPOUTBLOCK_Node.SelectSingleNode("DSPVCHOUTQTY").InnerText
                            arraylist_DSPVCHOUTQTY.Add(DSPVCHOUTQTY)
                        Catch ex As Exception

                        End Try

                        Try
                            DSPVCHOUTRATE = DSPOUTBLOCK_Node.SelectSingleNode("DSPVCHOUTRATE").InnerText
                            Dim Temp_DSPVCHOUTRATE As String = DSPVCHOUTRATE.Replace("-", "")
                            arraylist_DSPVCHOUTRATE.Add(Temp_DSPVCHOUTRATE)
                        Catch ex As Exception

                        End Try

                        Try
                            DSPVCHNETTOUTAMT = DSPOUTBLOCK_Node.SelectSingleNode("DSPVCHNETTOUTAMT").InnerText
                            Dim Temp_DSPVCHNETTOUTAMT As String = DSPVCHNETTOUTAMT.Replace("-", "")
                            arraylist_DSPVCHNETTOUTAMT.Add(Temp_DSPVCHNETTOUTAMT)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim DSPCLBLOCK As XmlNodeList = DSPSTKITEM_Nodes_Node.SelectNodes("DSPCLBLOCK")
                    For Each DSPCLBLOCK_Node As XmlNode In DSPCLBLOCK
                        Try
                            DSPVCHCLQTY = DSPCLBLOCK_Node.SelectSingleNode("DSPVCHCLQTY").InnerText
                            arraylist_DSPVCHCLQTY.Add(DSPVCHCLQTY)
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVCHCLRATE = DSPCLBLOCK_Node.SelectSingleNode("DSPVCHCLRATE").InnerText
                            Dim Temp_DSPVCHCLRATE As String = DSPVCHCLRATE.Replace("-", "")
                            arraylist_DSPVCHCLRATE.Add(Temp_DSPVCHCLRATE)
                        Catch ex As Exception

                        End Try

                        Try
                            DSPVCHCLAMT = DSPCLBLOCK_Node.SelectSingleNode("DSPVCHCLAMT").InnerText
                            Dim Temp_DSPVCHCLAMT As String = DSPVCHCLAMT.Replace("-", "")
                            arraylist_DSPVCHCLAMT.Add(Temp_DSPVCHCLAMT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim AliasName As String
                    Dim LicNumber As String
                    AliasName = Nothing
                    LicNumber = Nothing
                    ' The row count comes from the DSPVCHDATE nodes. With 5 dates but only 4
                    ' closing amounts, row index 4 reads past the end of that list, the exception
                    ' is swallowed and the cell stays blank.
                    Dim count As Integer = xmlNode_DSPVCHDATE.Count - 1
                    For i = 0 To count
                        Me.DGV_DisplayInvTransactions.Rows.Add()
                        Try
                            ' Cells 0 to 11 map to sheet columns A to L: date, account and voucher
                            ' type, then quantity, rate and amount for inward, outward and
                            ' closing, in that order. The column formatting further down relies on
                            ' this layout.
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(0).Value = arraylist_DSPVCHDATE(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(1).Value = arraylist_DSPVCHITEMACCOUNT(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(2).Value = arraylist_DSPVCHTYPE(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(3).Value = arraylist_DSPVCHINQTY(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(4).Value = arraylist_DSPVCHINRATE(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(5).Value = arraylist_DSPVCHINAMT(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(6).Value = arraylist_DSPVCHOUTQTY(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(7).Value = arraylist_DSPVCHOUTRATE(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(8).Value = arraylist_DSPVCHNETTOUTAMT(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(9).Value = arraylist_DSPVCHCLQTY(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(10).Value = arraylist_DSPVCHCLRATE(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_DisplayInvTransactions.Rows(DGV_DisplayInvTransactions.RowCount - 1).Cells(11).Value = arraylist_DSPVCHCLAMT(i)
                        Catch ex As Exception

                        End Try



                    Next
                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            GFName = "NegStockCurrYear"
            ' No rows means nothing was parsed for this item, so it is listed in EmptyStatus and
            ' the method returns before any worksheet is added.
            If DGV_DisplayInvTransactions.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                EmptyStatus.Add(Selected_StockItem)

                Exit Sub
            End If
            Dim colNum As Object
            Dim col As Integer
            Dim Cln_XLS, newXLS As Object
            Dim Beg_Cln_XLS As String
            ' The second argument of Worksheets.Add is After, so the new sheet lands right after
            ' the current active sheet and becomes the active sheet that all later calls work on.
            Cln_XLS = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            Beg_Cln_XLS = GFName
            Try
                Dim Sub_Str As String
                ' ListOfSheetNames is given the fixed key set in GFName. If this rename fails, the
                ' sheet keeps Excel's default name, which is replaced again at the end of the
                ' method.
                Sub_Str = GlobalVariable1.ListOfSheetNames(Beg_Cln_XLS)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & Sub_Str

            Catch

            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            Try
                ' Column A is set to Text before the paste so Excel keeps the voucher dates as the
                ' strings received; Fix_Dates is called later in the run.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            ' Header text goes straight into row 1, which is why the grid is copied without its
            ' headers below.
            For col = 0 To Me.DGV_DisplayInvTransactions.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = Me.DGV_DisplayInvTransactions.Columns(col).HeaderText.ToString()
            Next
            newXLS = Globals.ThisAddIn.Application.ActiveSheet
            Dim MissVal As Object = System.Reflection.Missing.Value
            With newXLS
                .Range("A1", MissVal).EntireRow.Font.Bold = True
                Me.DGV_DisplayInvTransactions.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.DGV_DisplayInvTransactions.SelectAll()
                ' GetClipboardContent yields the selected cells as tab-separated Unicode text, one
                ' line per row. Putting that text on the clipboard and pasting lets Excel fill all
                ' cells in one operation instead of cell by cell.
                Dim Dat_Str As String = TryCast(DGV_DisplayInvTransactions.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Dat_Str, TextDataFormat.UnicodeText)

                ' The target starts at row 2, under the headers, and ends at row RowCount + 1.
                ' With 12 grid columns and 5 rows it covers rows 2 to 6, up to the column letter
                ' ConvertToLetter returns for 12.
                .Range("A2:" & ConvertToLetter(Me.DGV_DisplayInvTransactions.ColumnCount) & (Me.DGV_DisplayInvTransactions.RowCount + 1), MissVal).Select()

                .Paste()

                ' The clipboard is cleared once the paste is done so the voucher text does not
                ' stay on it.
                Clipboard.Clear()
            End With

            releaseObject1(newXLS)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, keeping the
            ' header row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Any column wider than 80 after autofit is capped at 80 and set to wrap, so long text
            ' grows downward instead of across.
            For colNum = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNum + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNum + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNum + 1).select()
            Next
            GlobalVariable1.FreezeHeaderRow()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()
            Try
                ' Removes test_Db.XML, the file read by the fallback parse, if it is present.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' Errors from GettingOpbalance are ignored, so the opening row below is filled
                ' from whatever StartingDate and the OB_ values hold at that point.
                GettingOpbalance()
            Catch ex As Exception

            End Try
            Try

                ' Inserting at row 2 moves every voucher down one row to make room for the opening
                ' balance. The inserted row takes its formatting from the header row above.
                Globals.ThisAddIn.Application.Rows("2:2").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                ' The opening figures are written to both the inward block (D to F) and the
                ' closing block (J to L), so the first closing balance on the sheet equals the
                ' opening position. The quantity gets " Nos" appended, and the value loses any
                ' hyphen like the other amounts.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Opening Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = StartingDate
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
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
                ' B2 is reset to left, bottom and unwrapped because the inserted row inherited the
                ' centred header formatting.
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

            ' Fix_Dates is called with A2, the first data cell, selected.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Try
                Fix_Dates()
            Catch ex As Exception

            End Try
            SelectedText = Selected_StockItem
            Try
                ' The sheet is renamed after the item once REMOVEALPHANUMERIC has cleaned the
                ' name. If Excel rejects the name, for example because a sheet with that name
                ' already exists, the current second is appended, giving names such as "_37". If
                ' that name is also rejected, the outer handler ends the run before the name is
                ' recorded.
                SelectedText = GlobalVariable1.REMOVEALPHANUMERIC(SelectedText)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SelectedText
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = SelectedText & "_" & Now.Second
            End Try

            ' The final sheet name, whichever branch set it, is appended to
            ' Ary_SelectedWorkSheetNames.
            sh = Globals.ThisAddIn.Application.ActiveSheet.Name
            Ary_SelectedWorkSheetNames.Add(sh)
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Any error not caught further in only stops the progress bar. No message is shown,
            ' and a sheet that was already added stays in the workbook.
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

End Class
