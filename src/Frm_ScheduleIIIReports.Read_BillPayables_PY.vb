' Reads bill-wise outstanding records for the previous financial year and copies them into the
' BillsOutstanding_PY sheet. It does this in two passes, payables first and then receivables. Each
' pass builds an XML export request for the period from FinancialPreviousStartDate to
' FinancialPreviousEndDate, gets the reply from Response_TallyRequest, repairs and cleans the text
' with regex passes, and adds one DGV_BillPayable row per BILLFIXED element. Both passes append to
' the same grid, and column 5 records which kind each row is. If any rows result, they are pasted
' through the clipboard onto a temporary worksheet, copied from there into BillsOutstanding_PY at
' A3, and the temporary sheet is then deleted.
Imports System.Xml
Imports System.Xml.Serialization
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Web
Imports System.Net.Http
Imports System.Text.Json
Imports Newtonsoft.Json
Imports System.Linq
Imports System.Security.Principal
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports PRISAREX_TAB.CustomTabControl
Imports Microsoft.Office.Interop
Imports System.Deployment.Application
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

    Private Sub Read_BillPayables_PY()

        ' Zero converts to False. Alerts and screen redraw stay off until the caller,
        ' Btn_PreviousFinancialYear_Click, restores them at its end.
        Globals.ThisAddIn.Application.DisplayAlerts = 0
        Globals.ThisAddIn.Application.ScreenUpdating = 0
        ' The data source is detached before Rows.Clear, because a DataGridView throws when its
        ' rows are cleared while it is bound.
        DGV_BillPayable.DataSource = Nothing
        DGV_BillPayable.Rows.Clear()
        Dim ReturnString As String = Nothing


        ' RequestXML is assigned before Response_TallyRequest is called without arguments, so this
        ' order must be kept.
        RequestXML = Nothing
        Try
            STartProgressBar()

            ' Exports the BillsPayable report in XML, limited to the previous-year dates, with
            ' opening bill amounts requested.
            RequestXML = "<ENVELOPE>" & _
                    "<HEADER>" & _
                        "<VERSION>1</VERSION>" & _
                        "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                        "<TYPE>Data</TYPE>" & _
                        "<ID>BillsPayable</ID>" & _
                    "</HEADER>" & _
                    "<BODY>" & _
                        "<DESC>" & _
                        "<STATICVARIABLES>" & _
                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                        "<SVFROMDATE>" & FinancialPreviousStartDate & "</SVFROMDATE>" & _
                        "<SVTODATE>" & FinancialPreviousEndDate & "</SVTODATE>" & _
                        "</STATICVARIABLES>" & _
                              "<SHOWOPBILLAMT>Yes</SHOWOPBILLAMT>" & _
                        "</DESC>" & _
                        "</BODY>" & _
                        "</ENVELOPE>"

            ReturnString = Nothing
            ReturnString = Response_TallyRequest()
            Try
                ' Every question mark in the reply is removed. If the reply is Nothing, the
                ' NullReferenceException is swallowed and the empty check further down ends the
                ' method.
                ReturnString = ReturnString.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception

            ' A failed request ends the whole method, so no receivables are read and nothing
            ' reaches the workbook.
            HttpReplace()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try

        Try
            Dim input = ReturnString
            ' Every closing BILLFIXED tag is removed here, and one is put back after each
            ' BILLOVERDUE in the next step. Each BILLFIXED element then encloses the sibling
            ' fields up to BILLOVERDUE, which the child lookups on BILLDATE, BILLREF, BILLPARTY,
            ' BILLCL and BILLDUE rely on. The removal must run first, or it would also strip the
            ' inserted tags. A response with BILLFIXED but no BILLOVERDUE is left with unclosed
            ' elements, so the load fails and adds no rows.
            Dim pattern = "</BILLFIXED>"
            Dim replacement = ""
            Dim rgx = New Regex(pattern, RegexOptions.Compiled)
            Dim result = rgx.Replace(input, replacement)
            ReturnString = result
        Catch ex As Exception

        End Try


        Try

            Dim input = ReturnString
            Dim pattern = "</BILLOVERDUE>"
            ' Worked example: the text
            ' <BILLFIXED><BILLDATE>d</BILLDATE></BILLFIXED><BILLDUE>x</BILLDUE><BILLOVERDUE>o</BILLOVERDUE>
            ' becomes
            ' <BILLFIXED><BILLDATE>d</BILLDATE><BILLDUE>x</BILLDUE><BILLOVERDUE>o</BILLOVERDUE></BILLFIXED>,
            ' so BILLDUE becomes a child of BILLFIXED.
            Dim replacement = "</BILLOVERDUE></BILLFIXED>"
            Dim rgx = New Regex(pattern, RegexOptions.Compiled)
            Dim result = rgx.Replace(input, replacement)
            ReturnString = result
        Catch ex As Exception

        End Try
        ' In VB a String compared with Nothing is also equal to an empty string, so both a null
        ' reply and an empty reply end here. The receivables pass is then skipped as well.
        If ReturnString = Nothing Or ReturnString = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If
        Try

            Dim input = ReturnString
            ' Encoded line breaks and quote marks are removed before parsing, so field values hold
            ' neither when they are later sent to the clipboard as tab-separated text.
            Dim pattern = "&#13;&#10;|&#10;|&#13;|&quot;"
            Dim replacement = ""
            Dim rgx = New Regex(pattern, RegexOptions.Compiled)

            Dim result = rgx.Replace(input, replacement)

            ReturnString = result
        Catch ex As Exception

        End Try

        Try
            ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into a
            ' space before Load. Otherwise the parse would throw.
            ReturnString = ReturnString.Replace(Chr(5), " ")
        Catch ex As Exception

        End Try

        Try


            Dim xmlReader2 As XmlDocument = New XmlDocument()
            ' If parsing fails, the catch at the end of this block shows the message and the
            ' receivables pass still runs.
            xmlReader2.Load(New StringReader(ReturnString))

            Dim root8 As XmlElement = xmlReader2.DocumentElement
            ' An absolute path returns at most the document element, so the outer loop runs once,
            ' or not at all when the root is not ENVELOPE.
            Dim ReceiptList8 As XmlNodeList = root8.SelectNodes("/ENVELOPE")

            ' These are declared outside the loop and cleared for each bill. When a bill lacks a
            ' field, the lookup throws, the empty catch swallows it, and the row leaves that
            ' field empty.
            Dim Date_XML As String = ""
            Dim Rec_Pay_XML As String = ""
            Dim Particulars_XML As String = ""
            Dim Voucher_Type_XML As String = ""
            Dim AmountXML As String = ""
            Dim TypeXML As String = ""
            For Each ReceiptNode8 As XmlNode In ReceiptList8
                Dim count10 As Integer = 0
                ' Only BILLFIXED elements that sit directly under ENVELOPE are read. Each one
                ' becomes one grid row.
                Dim ReceiptList9 As XmlNodeList = ReceiptNode8.SelectNodes("BILLFIXED")
                For Each ReceiptNode9 As XmlNode In ReceiptList9
                    Date_XML = ""
                    Rec_Pay_XML = ""
                    Particulars_XML = ""
                    Voucher_Type_XML = ""
                    AmountXML = ""
                    Try
                        ' SelectSingleNode takes the first matching child, so any repeated field
                        ' within a bill is ignored.
                        Date_XML = ReceiptNode9.SelectSingleNode("BILLDATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        Rec_Pay_XML = ReceiptNode9.SelectSingleNode("BILLREF").InnerText
                    Catch ex As Exception
                    End Try
                    Try

                        Particulars_XML = ReceiptNode9.SelectSingleNode("BILLPARTY").InnerText

                    Catch ex As Exception
                    End Try
                    Try

                        Voucher_Type_XML = ReceiptNode9.SelectSingleNode("BILLCL").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        AmountXML = ReceiptNode9.SelectSingleNode("BILLDUE").InnerText
                    Catch ex As Exception
                    End Try
                    ' Column 5 tells payable rows from receivable rows, because both passes write
                    ' into the same grid.
                    TypeXML = "Bills Payables"
                    ' The grid needs at least six columns, or Cells(5) throws and the catch ends
                    ' this pass. RowCount - 1 points to the row just added only while the grid
                    ' shows no new-row placeholder at the end.
                    DGV_BillPayable.Rows.Add()
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(0).Value = Date_XML
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(1).Value = Rec_Pay_XML
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(2).Value = Particulars_XML
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(3).Value = Voucher_Type_XML
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(4).Value = AmountXML
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(5).Value = TypeXML

                Next
            Next
        Catch ex As Exception
            ' The error is reported, but the method goes on to the receivables pass with whatever
            ' payable rows were added.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        'Read Data for Bill Receivables
        Try

            Try
                STartProgressBar()

                ' Same request as the payables pass with ID BillsReceivable. The rows it produces
                ' are appended after the payable rows, because the grid is not cleared again.
                RequestXML = "<ENVELOPE>" & _
                        "<HEADER>" & _
                            "<VERSION>1</VERSION>" & _
                            "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                            "<TYPE>Data</TYPE>" & _
                            "<ID>BillsReceivable</ID>" & _
                        "</HEADER>" & _
                        "<BODY>" & _
                            "<DESC>" & _
                            "<STATICVARIABLES>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                            "<SVFROMDATE>" & FinancialPreviousStartDate & "</SVFROMDATE>" & _
                            "<SVTODATE>" & FinancialPreviousEndDate & "</SVTODATE>" & _
                            "</STATICVARIABLES>" & _
                                  "<SHOWOPBILLAMT>Yes</SHOWOPBILLAMT>" & _
                            "</DESC>" & _
                            "</BODY>" & _
                            "</ENVELOPE>"

                ReturnString = Nothing
                ReturnString = Response_TallyRequest()
                Try
                    ' As in the payables pass, a null reply makes this throw. The empty check
                    ' below then substitutes an empty ENVELOPE.
                    ReturnString = ReturnString.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception

                ' A failure here ends the method. Payable rows stay in the grid but are never
                ' written to the workbook.
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Try
                Dim input = ReturnString
                ' The same BILLFIXED repair as the payables pass. The closing tags must be removed
                ' before they are re-inserted.
                Dim pattern = "</BILLFIXED>"
                Dim replacement = ""
                Dim rgx = New Regex(pattern, RegexOptions.Compiled)
                Dim result = rgx.Replace(input, replacement)
                ReturnString = result
            Catch ex As Exception

            End Try


            Try

                Dim input = ReturnString
                Dim pattern = "</BILLOVERDUE>"
                Dim replacement = "</BILLOVERDUE></BILLFIXED>"
                Dim rgx = New Regex(pattern, RegexOptions.Compiled)
                Dim result = rgx.Replace(input, replacement)
                ReturnString = result
            Catch ex As Exception

            End Try
            ' An empty receivables response adds no rows, and the payable rows already in the
            ' grid are still written.
            If ReturnString = Nothing Or ReturnString = Nothing Then
                ReturnString = "<ENVELOPE></ENVELOPE>"
            End If
            Try

                Dim input = ReturnString
                Dim pattern = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement = ""
                Dim rgx = New Regex(pattern, RegexOptions.Compiled)

                Dim result = rgx.Replace(input, replacement)

                ReturnString = result
            Catch ex As Exception

            End Try

            Try
                ' Removes the same disallowed control character as the payables pass, so Load can
                ' parse the text.
                ReturnString = ReturnString.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try


                Dim xmlReader2 As XmlDocument = New XmlDocument()
                xmlReader2.Load(New StringReader(ReturnString))

                Dim root8 As XmlElement = xmlReader2.DocumentElement
                Dim ReceiptList8 As XmlNodeList = root8.SelectNodes("/ENVELOPE")

                Dim Date_XML As String = ""
                Dim Rec_Pay_XML As String = ""
                Dim Particulars_XML As String = ""
                Dim Voucher_Type_XML As String = ""
                Dim AmountXML As String = ""
                Dim TypeXML As String = ""
                For Each ReceiptNode8 As XmlNode In ReceiptList8
                    Dim count10 As Integer = 0
                    ' Only top-level BILLFIXED elements are read, as in the payables pass.
                    Dim ReceiptList9 As XmlNodeList = ReceiptNode8.SelectNodes("BILLFIXED")
                    For Each ReceiptNode9 As XmlNode In ReceiptList9
                        Date_XML = ""
                        Rec_Pay_XML = ""
                        Particulars_XML = ""
                        Voucher_Type_XML = ""
                        AmountXML = ""
                        Try
                            Date_XML = ReceiptNode9.SelectSingleNode("BILLDATE").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            Rec_Pay_XML = ReceiptNode9.SelectSingleNode("BILLREF").InnerText
                        Catch ex As Exception
                        End Try
                        Try

                            Particulars_XML = ReceiptNode9.SelectSingleNode("BILLPARTY").InnerText

                        Catch ex As Exception
                        End Try
                        Try

                            Voucher_Type_XML = ReceiptNode9.SelectSingleNode("BILLCL").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            AmountXML = ReceiptNode9.SelectSingleNode("BILLDUE").InnerText
                        Catch ex As Exception
                        End Try
                        ' Labels these rows so they can be told apart from the payable rows above
                        ' them.
                        TypeXML = "Bills Receivable"

                        DGV_BillPayable.Rows.Add()
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(0).Value = Date_XML
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(1).Value = Rec_Pay_XML
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(2).Value = Particulars_XML
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(3).Value = Voucher_Type_XML
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(4).Value = AmountXML
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(5).Value = TypeXML
                    Next
                Next
            Catch ex As Exception
                ' A parse or grid error in the receivables pass is shown here, and the payable
                ' rows are still written to the sheet.
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
        End Try

        ' Aligned Column 
        Dim iLoop As Integer
        ' The loop starts at 1, so column 0 (the bill date) keeps its default alignment and every
        ' other column is right-aligned.
        For iLoop = 1 To DGV_BillPayable.Columns.Count - 1
            DGV_BillPayable.Columns(iLoop).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        ' GFName is the base name passed to ListOfSheetNames for the temporary sheet.
        GFName = "BillWise_PY"
        ' With no rows from either pass, the method returns without touching the workbook.
        If DGV_BillPayable.RowCount = 0 Then
            EndProgressBar()
            Exit Sub
        End If
        Try

            ' The first argument of Worksheets.Add is Before, so the new sheet goes before the
            ' current one and becomes active. The following ActiveSheet calls depend on that.
            Dim NewSheetBS As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim ShtNameBS As String = GFName
            Try
                ' The chosen name is kept in DeleteShtName3 so both exit paths can delete this
                ' sheet. If naming throws, DeleteShtName3 keeps whatever value it held before.
                Dim SheetNameVarBS As String = ListOfSheetNames(ShtNameBS)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetNameVarBS
                DeleteShtName3 = SheetNameVarBS
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Labeling Header of Excel Sheet
            For i = 0 To DGV_BillPayable.Columns.Count - 1
                ' Excel cells are 1-based, so grid column i goes to sheet column i + 1 in row 1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_BillPayable.Columns(i).HeaderText.ToString()
            Next


            Dim ExcelBS As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim excelrangeBS As Object = Missing.Value
            With ExcelBS
                .Range("A1", excelrangeBS).EntireRow.Font.Bold = True
            End With


            ' The headers are already in row 1, so the copy leaves them out. SelectAll is needed
            ' because GetClipboardContent copies only selected cells.
            DGV_BillPayable.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_BillPayable.SelectAll()

            Dim mclipboardBS As String
            ' The selection is taken as tab-separated Unicode text and put on the system clipboard
            ' for the paste below.
            mclipboardBS = TryCast(DGV_BillPayable.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            System.Windows.Forms.Clipboard.SetText(mclipboardBS, TextDataFormat.UnicodeText)

            With ExcelBS
                ' Worked example: with 40 grid rows, the target is row 2 through row 41, from
                ' column A to the letter ConvertToLetter returns for the column count.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_BillPayable.ColumnCount) & DGV_BillPayable.RowCount + 1, excelrangeBS).Select()
            End With
            ExcelBS.Paste()

            ' Clearing the clipboard after the paste discards whatever the user had copied before
            ' this method ran.
            Clipboard.Clear()
            releaseObject1(ExcelBS)
            ' Column D receives grid column 3 and is given Excel's Comma number style.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Try
            ' Row 1 holds the headers, so the used-range row count is the last data row. For
            ' example, 40 bills give 41, and A2:F41 is copied.
            Dim LastRow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":F" & LastRow1 & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()

            ' If BillsOutstanding_PY is missing, this throws. The catch below then deletes the
            ' temporary sheet, returns to BS and shows the error.
            Globals.ThisAddIn.Application.Sheets("BillsOutstanding_PY").Select()
            ' The paste starts at A3, so rows 1 and 2 of BillsOutstanding_PY are not overwritten.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Globals.ThisAddIn.Application.CutCopyMode = 0
            ' LastRow2 is measured on BillsOutstanding_PY after the paste, so it includes any rows
            ' that sheet already had below the pasted block.
            Dim LastRow2 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("H3").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PY"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G3" & ":J3").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G3:J" & LastRow2))
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            ' Alerts are turned off so that deleting the temporary sheet below runs without a
            ' confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try

                ' Errors from TableFormat are ignored, so the temporary sheet is still deleted.
                TableFormat()
            Catch ex As Exception

            End Try
            ' Removes the temporary sheet created above, then returns to the BS sheet.
            Globals.ThisAddIn.Application.Sheets(DeleteShtName3 & "").Delete()
            Globals.ThisAddIn.Application.Sheets("BS").Select()
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                ' The cleanup has its own try block so that a second failure here still lets the
                ' progress bar stop and the original error be shown.
                Globals.ThisAddIn.Application.Sheets(DeleteShtName3 & "").Delete()
                Globals.ThisAddIn.Application.Sheets("BS").Select()
            Catch ex1 As Exception
            End Try
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This runs on both the success path and the error path of the copy step.
        EndProgressBar()

    End Sub
End Class
