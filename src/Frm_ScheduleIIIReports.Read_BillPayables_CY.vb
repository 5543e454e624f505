' Loads the current year's bills payable and bills receivable from a Tally export into the form's
' grid, then copies them into the workbook's BillsOutstanding_CY sheet. Each request is an XML
' envelope carrying the current financial start and end dates, fetched through
' GlobalVariable1.Response_TallyRequest. The response is cleaned with string and regex
' replacements so each BILLFIXED element encloses its closing value and due date, then parsed into
' six-column grid rows tagged with the bill type. The grid goes to a newly added worksheet by way
' of the clipboard, is copied from there into BillsOutstanding_CY, and the temporary sheet is
' deleted. RequestXML, GFName and DeleteShtName2 are state declared outside this method and shared
' with the helpers it calls.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports System.Xml
Imports System.Reflection
Imports System.Drawing
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports System.Windows.Forms
Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Payables are read first and receivables second, both into DGV_BillPayable, so the grid and
    ''' the sheet list all payable rows before any receivable row. Alerts and screen updating are
    ''' turned off first so that the sheet inserts, pastes and the later sheet delete run without
    ''' prompts or redraws.
    ''' </summary>
    Private Sub Read_BillPayables_CY()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The grid is unbound and emptied, so rows from an earlier run are not mixed with this
        ' one; rows are then added by hand rather than through a data source.
        DGV_BillPayable.DataSource = Nothing
        DGV_BillPayable.Rows.Clear()
        Dim TallyResponseString As String = Nothing


        ' RequestXML is assigned and then Response_TallyRequest is called with no arguments, so
        ' the request text must be in place before that call.
        RequestXML = Nothing
        'Bill Payables
        Try
            STartProgressBar()
            ' Asks for the BillsPayable report as XML for the period FinancialCurrentStartDate to
            ' FinancialCurrentEndDate, with opening bill amounts shown.
            RequestXML = "<ENVELOPE>" &
                         "<HEADER>" &
                         "<VERSION>1</VERSION>" &
                         "<TALLYREQUEST>Export</TALLYREQUEST>" &
                         "<TYPE>Data</TYPE>" &
                         "<ID>BillsPayable</ID>" &
                         "</HEADER>" &
                         "<BODY>" &
                         "<DESC>" &
                         "<STATICVARIABLES>" &
                         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                         "<SVFROMDATE>" & FinancialCurrentStartDate & "</SVFROMDATE>" &
                         "<SVTODATE>" & FinancialCurrentEndDate & "</SVTODATE>" &
                         "</STATICVARIABLES>" &
                         "<SHOWOPBILLAMT>Yes</SHOWOPBILLAMT>" &
                         "</DESC>" &
                         "</BODY>" &
                         "</ENVELOPE>"

            TallyResponseString = Nothing
            TallyResponseString = GlobalVariable1.Response_TallyRequest()

            Try
                ' Every question mark is stripped from the response. If the response is Nothing,
                ' Replace throws, the empty catch keeps it Nothing, and the empty check further
                ' down ends the method.
                TallyResponseString = TallyResponseString.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

        Catch ex As Exception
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
            ' This step and the next move each BILLFIXED close tag to just after the following
            ' BILLOVERDUE. For example,
            ' <BILLFIXED><BILLDATE/></BILLFIXED><BILLCL/><BILLDUE/><BILLOVERDUE/> becomes
            ' <BILLFIXED><BILLDATE/><BILLCL/><BILLDUE/><BILLOVERDUE/></BILLFIXED>, which makes
            ' BILLCL and BILLDUE children that SelectSingleNode can find under each bill.
            Dim reg = New Regex("</BILLFIXED>", RegexOptions.Compiled)
            TallyResponseString = reg.Replace(TallyResponseString, "")
        Catch ex As Exception

        End Try

        Try
            Dim reg = New Regex("</BILLOVERDUE>", RegexOptions.Compiled)
            TallyResponseString = reg.Replace(TallyResponseString, "</BILLOVERDUE></BILLFIXED>")
        Catch ex As Exception

        End Try

        ' In Visual Basic, comparing a string to Nothing with = is also true for an empty string,
        ' so both a null and an empty response stop here before any parsing.
        If TallyResponseString = Nothing Or TallyResponseString = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If
        Try
            ' Encoded line breaks and &quot; entities are removed from the raw text before
            ' parsing, so cell values come out without embedded newlines or quote characters.
            Dim reg = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
            TallyResponseString = reg.Replace(TallyResponseString, "")
        Catch ex As Exception

        End Try
        Try
            ' Character code 5 is a control character that XML 1.0 does not allow, and
            ' XmlDocument.Load would reject it; a space is put in its place.
            TallyResponseString = TallyResponseString.Replace(ChrW(5), " ")
        Catch ex As Exception

        End Try


        Try
            Dim xmlDocument As New XmlDocument
            xmlDocument.Load(New StringReader(TallyResponseString))
            ' The absolute path /ENVELOPE matches the root at most once, so the outer loop runs
            ' once for a well-formed response and not at all for any other root name.
            Dim nodeList As XmlNodeList = xmlDocument.DocumentElement.SelectNodes("/ENVELOPE")
            ' These fields are declared outside the loop and cleared for each bill, so a bill that
            ' lacks a child element leaves that column empty.
            Dim BillFixedDate As String = ""
            Dim BillFixedRefNo As String = ""
            Dim BillFixedPartyName As String = ""
            Dim BillFixedClosingValue As String = ""
            Dim BillFixedDueon As String = ""
            Dim BillType As String = ""
            For Each node As XmlNode In nodeList
                Dim Sno As Integer = 0
                Dim BillFixed As XmlNodeList = node.SelectNodes("BILLFIXED")
                For Each BFnode As XmlNode In BillFixed
                    ' The fields are reset for each bill so that values from the previous bill are
                    ' not carried over.
                    BillFixedDate = "" : BillFixedRefNo = "" : BillFixedPartyName = "" : BillFixedClosingValue = "" : BillFixedDueon = ""
                    Try
                        ' SelectSingleNode returns Nothing for a missing child, and reading
                        ' InnerText then throws; the empty catch turns that into an empty column.
                        BillFixedDate = BFnode.SelectSingleNode("BILLDATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        BillFixedRefNo = BFnode.SelectSingleNode("BILLREF").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        BillFixedPartyName = BFnode.SelectSingleNode("BILLPARTY").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        BillFixedClosingValue = BFnode.SelectSingleNode("BILLCL").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        BillFixedDueon = BFnode.SelectSingleNode("BILLDUE").InnerText
                    Catch ex As Exception

                    End Try
                    ' Columns 0 to 5 get the date, reference, party, closing value, due date and
                    ' the type label; column 3 is the one later given the Comma number style in
                    ' Excel.
                    BillType = "Bills Payables"
                    ' Each bill adds one row and fills the row found at RowCount - 1.
                    DGV_BillPayable.Rows.Add()
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(0).Value = BillFixedDate
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(1).Value = BillFixedRefNo
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(2).Value = BillFixedPartyName
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(3).Value = BillFixedClosingValue
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(4).Value = BillFixedDueon
                    DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(5).Value = BillType
                Next
            Next
        Catch ex As Exception
            ' A parse error shows a message but does not stop the method, so the receivables pass
            ' and the workbook output still run with whatever payable rows were added.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        Try
            Try
                STartProgressBar()
                ' The receivables request has the same envelope and dates as the payables request,
                ' with only the report ID changed.
                RequestXML = "<ENVELOPE>" &
                                 "<HEADER>" &
                                 "<VERSION>1</VERSION>" &
                                 "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                 "<TYPE>Data</TYPE>" &
                                 "<ID>BillsReceivable</ID>" &
                                 "</HEADER>" &
                                 "<BODY>" &
                                 "<DESC>" &
                                 "<STATICVARIABLES>" &
                                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                 "<SVFROMDATE>" & FinancialCurrentStartDate & "</SVFROMDATE>" &
                                 "<SVTODATE>" & FinancialCurrentEndDate & "</SVTODATE>" &
                                 "</STATICVARIABLES>" &
                                 "<SHOWOPBILLAMT>Yes</SHOWOPBILLAMT>" &
                                 "</DESC>" &
                                 "</BODY>" &
                                 "</ENVELOPE>"

                TallyResponseString = Nothing
                TallyResponseString = GlobalVariable1.Response_TallyRequest()

                Try
                    TallyResponseString = TallyResponseString.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try


            Catch ex As Exception

                ' As with payables, a failed fetch ends the method; any payable rows already in
                ' the grid are then never written to the workbook.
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
                Dim reg = New Regex("</BILLFIXED>", RegexOptions.Compiled)
                TallyResponseString = reg.Replace(TallyResponseString, "")
            Catch ex As Exception

            End Try

            Try
                Dim reg = New Regex("</BILLOVERDUE>", RegexOptions.Compiled)
                TallyResponseString = reg.Replace(TallyResponseString, "</BILLOVERDUE></BILLFIXED>")
            Catch ex As Exception

            End Try

            ' An empty receivables response adds no rows, and the payables rows already in the
            ' grid are still written.
            If TallyResponseString = Nothing Or TallyResponseString = Nothing Then
                ' An empty envelope parses into an empty node list, so the loops below add nothing
                ' and no message is shown.
                TallyResponseString = "<ENVELOPE></ENVELOPE>"
            End If
            Try
                Dim reg = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                TallyResponseString = reg.Replace(TallyResponseString, "")
            Catch ex As Exception

            End Try
            Try
                TallyResponseString = TallyResponseString.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try


            Try
                Dim xmlDocument As New XmlDocument
                xmlDocument.Load(New StringReader(TallyResponseString))
                Dim nodeList As XmlNodeList = xmlDocument.DocumentElement.SelectNodes("/ENVELOPE")
                Dim BillFixedDate As String = ""
                Dim BillFixedRefNo As String = ""
                Dim BillFixedPartyName As String = ""
                Dim BillFixedClosingValue As String = ""
                Dim BillFixedDueon As String = ""
                Dim BillType As String = ""
                For Each node As XmlNode In nodeList
                    Dim Sno As Integer = 0
                    Dim BillFixed As XmlNodeList = node.SelectNodes("BILLFIXED")
                    For Each BFnode As XmlNode In BillFixed
                        BillFixedDate = "" : BillFixedRefNo = "" : BillFixedPartyName = "" : BillFixedClosingValue = "" : BillFixedDueon = ""
                        Try
                            BillFixedDate = BFnode.SelectSingleNode("BILLDATE").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            BillFixedRefNo = BFnode.SelectSingleNode("BILLREF").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            BillFixedPartyName = BFnode.SelectSingleNode("BILLPARTY").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            BillFixedClosingValue = BFnode.SelectSingleNode("BILLCL").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            BillFixedDueon = BFnode.SelectSingleNode("BILLDUE").InnerText
                        Catch ex As Exception
                        End Try
                        ' Receivable rows share the grid and columns with payable rows and differ
                        ' only in this type label.
                        BillType = "Bills Receivable"
                        DGV_BillPayable.Rows.Add()
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(0).Value = BillFixedDate
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(1).Value = BillFixedRefNo
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(2).Value = BillFixedPartyName
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(3).Value = BillFixedClosingValue
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(4).Value = BillFixedDueon
                        DGV_BillPayable.Rows(DGV_BillPayable.RowCount - 1).Cells(5).Value = BillType
                    Next
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
        End Try
        ' The loop starts at 1, so every column except the first (the date) is right-aligned.
        For i As Integer = 1 To DGV_BillPayable.Columns.Count - 1
            DGV_BillPayable.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        GFName = "BillWise_CY"

        ' With no rows from either pass there is nothing to write, so the workbook is left
        ' untouched.
        If DGV_BillPayable.RowCount = 0 Then
            EndProgressBar()
            Exit Sub
        End If
        Try
            Dim xlWorkSheet1 As Object

            ' The new sheet is added after the currently active sheet, and Excel makes it the
            ' active sheet; every later ActiveSheet reference up to the copy step means this
            ' temporary sheet.
            xlWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim ShtName As String = GFName
            Try
                ' The name from ListOfSheetNames is kept in DeleteShtName2 so that the sheet can
                ' be deleted at the end. If naming fails, DeleteShtName2 keeps its earlier value.
                Dim shtNametochange = ListOfSheetNames(ShtName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = shtNametochange
                DeleteShtName2 = shtNametochange
            Catch ex As Exception
            End Try
            Try
                Delimiters()

            Catch ex As Exception

            End Try

            ' Grid header texts go into row 1 of the sheet, one cell per column, starting at
            ' column A.
            For i = 0 To DGV_BillPayable.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_BillPayable.Columns(i).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim Missingvar As Object = System.Reflection.Missing.Value
            Dim relevel As Object = xlWorkSheet
            relevel.Range("A1", Missingvar).EntireRow.Font.Bold = True

            ' The grid is copied as Unicode text without headers and pasted at A2, under the
            ' header row. The target range runs to row RowCount + 1; for example, 10 grid rows
            ' fill rows 2 through 11.
            DGV_BillPayable.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_BillPayable.SelectAll()
            Dim clipboardString As String = TryCast(DGV_BillPayable.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(clipboardString, TextDataFormat.UnicodeText)
            relevel.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_BillPayable.ColumnCount) & DGV_BillPayable.RowCount + 1, Missingvar).Select()
            relevel.Paste()
            ' The clipboard is cleared straight after the paste, so the grid text does not stay on
            ' the user's clipboard.
            Clipboard.Clear()
            relevel = Nothing
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns().AutoFit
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
            ' UsedRange includes the header in row 1, so its row count is the last data row; with
            ' 10 grid rows that gives A2:F11, the data without its header.
            Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & LastRow & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            ' The data is pasted at A3 of BillsOutstanding_CY, which must already exist in the
            ' workbook; if it is missing, the catch below still deletes the temporary sheet.
            Globals.ThisAddIn.Application.Sheets("BillsOutstanding_CY").Select
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
            Globals.ThisAddIn.Application.ActiveSheet.Paste
            Globals.ThisAddIn.Application.CutCopyMode = False
            Dim LastRow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("H3").Select
            ' H3 is set to "CY", and G3:J3 is then filled down to the last used row of the target
            ' sheet, so every pasted row gets the same label and whatever G3:J3 already holds.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CY"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G3:J3").Select
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G3:J" & LastRow1))
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                TableFormat()
            Catch ex As Exception
            End Try
            ' DisplayAlerts was set to False just above so the delete runs without Excel's
            ' confirmation prompt; BS is then selected so that sheet is left active.
            Globals.ThisAddIn.Application.Sheets(DeleteShtName2 & "").Delete
            Globals.ThisAddIn.Application.Sheets("BS").Select
        Catch ex As Exception
            ' On failure the temporary sheet is still deleted and BS selected, in an inner try so
            ' that a second error there does not hide the first message.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                Globals.ThisAddIn.Application.Sheets(DeleteShtName2 & "").Delete
                Globals.ThisAddIn.Application.Sheets("BS").Select
            Catch ex1 As Exception
            End Try
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' On the normal path the progress bar is ended here, after the copy to
        ' BillsOutstanding_CY.
        EndProgressBar()
    End Sub

End Class
