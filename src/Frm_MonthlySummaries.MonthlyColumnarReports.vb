' Builds monthly reports from Tally replies and writes them into Excel sheets.
' LedgerMonthlyFigures requests a ledger's monthly summary and parses it, with InfoText cleaning
' each amount. MonthlyColumnar calls it for every checked ledger, writes a working sheet, then a
' report sheet, and its four wrappers pick the report kind. Inv_Extract_Monthly_Reports sums an
' item's daily stock report by month into the grid and a sheet. InventoryTrans_Columnar pivots the
' combined inventory sheet named by InvTrans_ShtName. Every request goes through RequestXML and
' Response_TallyRequest, so RequestXML must be set before each call.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

#Region "Monthly Columnar"

    ''' <summary>
    ''' Reads the Ledger Monthly Summary of one ledger for the form's dates and returns its periods
    ''' with the debit, credit and nett transactions of each (debits positive).
    ''' </summary>
    Private Function LedgerMonthlyFigures(ByVal LedName As String) As List(Of Object())
        ' The dates are sent as day/month/year without zero padding, and the ledger name is
        ' XML-escaped so characters such as & or < keep the request well formed.
        RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC>" &
            "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>NO</DSPSHOWOPENING><DSPSHOWNETT>YES</DSPSHOWNETT><DSPSHOWTRANS>YES</DSPSHOWTRANS>" &
            "<SVPERIODICITY>Month</SVPERIODICITY><DSPSHOWMONTHLY>Yes</DSPSHOWMONTHLY>" &
            "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE>" &
            "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE>" &
            "<LEDGERNAME>" & System.Security.SecurityElement.Escape(LedName) & "</LEDGERNAME>" &
            "</STATICVARIABLES><REPORTNAME>Ledger Monthly Summary</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
        ' A failed request throws out of this function to the caller; only HttpReplace errors are
        ' swallowed here.
        Dim Reply As String = Response_TallyRequest()
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        Dim Rows As New List(Of Object())
        ' An empty reply yields an empty list, so the ledger still gets a report row with blank
        ' months.
        If Reply = Nothing Then Return Rows
        ' These encoded characters and Chr(5) become spaces rather than being removed, so words on
        ' either side stay apart.
        Reply = Regex.Replace(Reply, "&#13;&#10;|&#10;|&#13;|&#4;", " ").Replace(Chr(5), " ")
        Dim XD As New XmlDocument
        Try
            XD.Load(New IO.StringReader(Reply))
        Catch ex As Exception
            ' On a parse failure the reply goes through GetNewXMLFile, which drops lines with UDF
            ' tags, and the document is then loaded from test_Db.XML under pfFolderPath.
            GetNewXMLFile(Reply)
            XD.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
        End Try
        Dim Periods As XmlNodeList = XD.DocumentElement.SelectNodes("DSPPERIOD")
        Dim Infos As XmlNodeList = XD.DocumentElement.SelectNodes("DSPACCINFO")
        ' Period and info nodes are paired by position. Math.Min ignores any surplus, e.g. 12
        ' periods with 11 infos give 11 rows.
        For i As Integer = 0 To Math.Min(Periods.Count, Infos.Count) - 1
            ' Abs keeps debit and credit non-negative whatever sign the text carries; a missing
            ' node gives "" and Val turns that into 0.
            Dim Dr As Double = Math.Abs(Val(InfoText(Infos(i), "DSPDRAMT/DSPDRAMTA")))
            Dim Cr As Double = Math.Abs(Val(InfoText(Infos(i), "DSPCRAMT/DSPCRAMTA")))
            ' The nett amount is negated, e.g. text "-1500.00" becomes 1500.
            Dim Nett As Double = -Val(InfoText(Infos(i), "DSPNETTAMT/DSPNETTAMTA"))
            Rows.Add(New Object() {Periods(i).InnerText.Trim(), Dr, Cr, Nett})
        Next
        Return Rows
    End Function

    ''' <summary>
    ''' The text of a child of a report line, digits, sign and point only; empty when absent.
    ''' </summary>
    Private Function InfoText(ByVal Node As XmlNode, ByVal Path As String) As String
        Dim N As XmlNode = Node.SelectSingleNode(Path)
        If N Is Nothing Then Return ""
        ' Commas, letters and spaces are removed, e.g. "1,250.00 Dr" becomes "1250.00", which Val
        ' can read.
        Return Regex.Replace(N.InnerText, "[^0-9\.\-]", "")
    End Function

    ''' <summary>
    ''' Monthly columnar report of all ledgers or of the expense ledgers: the monthly figures of each
    ''' ledger go to a working sheet (named in ShtName2Delete_All or ShtName2Delete_Exp, which the
    ''' caller deletes), and the report sheet shows one row per ledger with its parent and primary
    ''' group, one column per month and the total. Percentage shows each month as a share of the
    ''' ledger's total. Sparklines are added when asked.
    ''' </summary>
    Private Sub MonthlyColumnar(ByVal Expenses As Boolean, ByVal Percentage As Boolean)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        ' The loop below walks only the checked items of Chlb_EM_Ledgers, which is why SelectAll
        ' is called on it after the list is built.
        If Expenses Then MonthlySummaryExpenseLedgersList() Else MonthlySummaryAllLedgersList()
        SelectAll(Chlb_EM_Ledgers)
        Dim Data As New List(Of Object())
        Dim Months As New List(Of String)
        Dim Ledgers As New List(Of String)
        For Each Led As Object In Chlb_EM_Ledgers.CheckedItems
            Dim LedName As String = Led.ToString()
            WINCER_PF.processThread.Show("Extracting """ & LedName & """ Transactions...Please wait.")
            Dim Figures As List(Of Object())
            Try
                ' A failure for any ledger ends the whole run before any sheet is added.
                Figures = LedgerMonthlyFigures(LedName)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' A ledger with no figures is still listed, so it gets a row with blank months and a
            ' total of 0.
            Ledgers.Add(LedName)
            For Each F As Object() In Figures
                ' Months keep first-seen order. A period reported only by a later ledger is
                ' appended after the others and becomes a later column.
                If Not Months.Contains(CStr(F(0))) Then Months.Add(CStr(F(0)))
                Data.Add(New Object() {LedName, F(0), F(1), F(2), F(3)})
            Next
        Next
        If Data.Count = 0 Then
            EndProgressBar()
            Exit Sub
        End If

        ' Working sheet: one row per ledger and month.
        Dim Work(Data.Count, 4) As Object
        ' VB array bounds are inclusive, so Work has Data.Count + 1 rows and 5 columns, with row 0
        ' for headers; 3 ledgers of 12 months give a 37 by 5 block.
        Dim Hdr() As String = {"LedgerName", "Month", "Debit", "Credit", "Nett"}
        For c As Integer = 0 To 4
            Work(0, c) = Hdr(c)
        Next
        For r As Integer = 0 To Data.Count - 1
            For c As Integer = 0 To 4
                Work(r + 1, c) = Data(r)(c)
            Next
        Next
        ' The new sheet is inserted after the active sheet and becomes the active one, which the
        ' following lines rely on.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(If(Expenses, "MonthlyData_Exp", "MonthlyData_All"))
        ' The whole array is written in one assignment, sized to match it.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Resize(Data.Count + 1, 5).Value = Work
        If Expenses Then
            ' The name is kept so the caller can delete the working sheet later.
            ShtName2Delete_Exp = Globals.ThisAddIn.Application.ActiveSheet.Name
        Else
            ShtName2Delete_All = Globals.ThisAddIn.Application.ActiveSheet.Name
        End If

        ' Report sheet: ledgers down, months across.
        Dim ColCnt As Integer = 3 + Months.Count + 1
        ' ColCnt is 3 fixed columns, one per month, plus the total, so 12 months give 16 columns,
        ' indices 0 to 15.
        Dim Rep(Ledgers.Count, ColCnt - 1) As Object
        Rep(0, 0) = "LedgerName" : Rep(0, 1) = "Parent" : Rep(0, 2) = "PrimaryGroup"
        For m As Integer = 0 To Months.Count - 1
            Rep(0, 3 + m) = Months(m)
        Next
        Rep(0, ColCnt - 1) = "Total"
        For l As Integer = 0 To Ledgers.Count - 1
            Rep(l + 1, 0) = Ledgers(l)
            Dim Total As Double = 0
            For Each D As Object() In Data
                If CStr(D(0)) = Ledgers(l) Then
                    ' Each nett amount goes to column 3 plus its month's index; months a ledger
                    ' lacks stay Nothing and show as blank cells.
                    Rep(l + 1, 3 + Months.IndexOf(CStr(D(1)))) = CDbl(D(4))
                    Total += CDbl(D(4))
                End If
            Next
            If Percentage Then
                For m As Integer = 0 To Months.Count - 1
                    Dim v As Double = If(Rep(l + 1, 3 + m) Is Nothing, 0, CDbl(Rep(l + 1, 3 + m)))
                    ' Each month becomes its share of the total, e.g. 500 of 2000 gives 25. A zero
                    ' total makes every month 0 instead of dividing by zero.
                    Rep(l + 1, 3 + m) = If(Total = 0, 0, Math.Round(v / Total * 100, 2))
                Next
                ' The total column reads 100, or 0 when the ledger's total is zero.
                Rep(l + 1, ColCnt - 1) = If(Total = 0, 0, 100)
            Else
                Rep(l + 1, ColCnt - 1) = Total
            End If
        Next
        ' Parent and primary group come from the list of ledgers sheet (name, parent, primary
        ' group), which is deleted at the end of the run, so they are written as values.
        Try
            ' Deleted_ShtName1 names the sheet ListOfLedgers fills. If it is missing, the Catch
            ' leaves Parent and PrimaryGroup blank.
            Dim Lst As Object = Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1)
            ' Names match regardless of case. A name repeated on the sheet keeps the parent and
            ' group of its last row.
            Dim Groups As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)
            For r As Integer = 2 To Lst.UsedRange.Rows.Count
                ' Row 1 is the header, so reading starts at row 2; an empty name cell becomes the
                ' key "".
                Groups(CStr(If(Lst.Cells(r, 1).Value, ""))) = {Lst.Cells(r, 2).Value, Lst.Cells(r, 3).Value}
            Next
            For l As Integer = 0 To Ledgers.Count - 1
                Dim G As Object() = Nothing
                If Groups.TryGetValue(Ledgers(l), G) Then
                    Rep(l + 1, 1) = G(0)
                    Rep(l + 1, 2) = G(1)
                End If
            Next
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        ' For example, nett figures for expense ledgers give "MonthlyColumnar_NettExp".
        Dim RepName As String = "MonthlyColumnar_" & If(Percentage, "Perc", "Nett") & If(Expenses, "Exp", "All")
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(RepName)
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Sht.Range("A1").Resize(Ledgers.Count + 1, ColCnt).Value = Rep
        Sht.Rows(1).Font.Bold = True
        Sht.Tab.ColorIndex = 33
        Try
            ' Only the nett report gets Comma style, from the first month column to the total;
            ' percentages stay unformatted.
            If Not Percentage Then Sht.Range(Sht.Cells(2, 4), Sht.Cells(Ledgers.Count + 1, ColCnt)).Style = "Comma"
        Catch ex As Exception
        End Try

        ' Each of the four report kinds has its own sparkline checkbox.
        Dim Spark As Boolean
        If Percentage Then
            Spark = If(Expenses, Chk_PercExpSparkline.Checked, Chk_PercAllSparkline.Checked)
        Else
            Spark = If(Expenses, Chk_NettExpSparkline.Checked, Chk_NettAllSparkline.Checked)
        End If
        If Spark And Months.Count > 0 Then
            Dim NextCol As Integer = ColCnt + 1
            ' The source covers the month columns only, not the total, one row per ledger, so each
            ' sparkline cell draws its own ledger's row.
            Dim Source As String = Sht.Range(Sht.Cells(2, 4), Sht.Cells(Ledgers.Count + 1, 3 + Months.Count)).Address
            For Each T As Object() In {New Object() {Chk_SL_Line, "Sparkline_Line", Excel.XlSparkType.xlSparkLine},
                                       New Object() {Chk_SL_Column, "Sparkline_Column", Excel.XlSparkType.xlSparkColumn},
                                       New Object() {Chk_SL_WinLoss, "Sparkline_WinLoss", Excel.XlSparkType.xlSparkColumnStacked100}}
                ' Each entry holds a checkbox, a header text and a spark type; an unchecked type
                ' takes no column.
                If Not CType(T(0), CheckBox).Checked Then Continue For
                Sht.Cells(1, NextCol).Value = T(1)
                Try
                    ' If adding fails, the header stays but the column has no sparklines, and the
                    ' next type still moves one column on.
                    Sht.Range(Sht.Cells(2, NextCol), Sht.Cells(Ledgers.Count + 1, NextCol)).SparklineGroups.Add(Type:=T(2), SourceData:=Source)
                Catch ex As Exception
                End Try
                NextCol += 1
            Next
        End If
        Sht.Columns.AutoFit()
        Sht.Range("A1").Select()
        ' Filter buttons are added to the block around A1.
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        ShtArrangement.Add(Sht.Name)
        ' The progress window opened for each ledger is closed once the report is done.
        WINCER_PF.processThread.Close()
    End Sub

    ''' <summary>
    ''' Each of these four wrappers fixes one combination of ledger set and figure kind.
    ''' </summary>
    Private Sub MonthlyColumnar_NettTransAll()
        MonthlyColumnar(False, False)
    End Sub

    Private Sub MonthlyColumnar_PercentageAll()
        MonthlyColumnar(False, True)
    End Sub

    Private Sub MonthlyColumnar_NettTransExp()
        MonthlyColumnar(True, False)
    End Sub

    Private Sub MonthlyColumnar_PercentageExp()
        MonthlyColumnar(True, True)
    End Sub

#End Region

#Region "Inventory Movement"

    ''' <summary>
    ''' Monthly movement of the stock item in Selected_Item for the form's dates: the Item Daily
    ''' report summed by month into DGV_ExtractMonthly_Inv (inwards, outwards and the month-end
    ''' closing, with their rates), written to a sheet named after the item that is added to
    ''' Ary_SelectedWorkSheetNames for CombineAllSheetIntoOne_EM.
    ''' </summary>
    Private Sub Inv_Extract_Monthly_Reports()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is cleared first so rows of a previous item do not mix with this one.
        DGV_ExtractMonthly_Inv.Rows.Clear()
        RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC>" &
            "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWINWARDS>Yes</DSPSHOWINWARDS><DSPSHOWOUTWARDS>Yes</DSPSHOWOUTWARDS>" &
            "<SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY>" &
            "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE>" &
            "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE>" &
            "<STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</STOCKITEMNAME>" &
            "</STATICVARIABLES><REPORTNAME>Item Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
        Dim Reply As String
        Try
            ' Here an HttpReplace failure also aborts the run, since it shares the Try with the
            ' request.
            Reply = Response_TallyRequest()
            HttpReplace()
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' An empty reply leaves the grid empty and adds no sheet.
        If Reply = Nothing Then Exit Sub
        Reply = Regex.Replace(Reply, "&#13;&#10;|&#10;|&#13;|&#4;", " ").Replace(Chr(5), " ")
        Dim XD As New XmlDocument
        Try
            XD.Load(New IO.StringReader(Reply))
        Catch ex As Exception
            GetNewXMLFile(Reply)
            XD.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
        End Try
        Dim Periods As XmlNodeList = XD.DocumentElement.SelectNodes("DSPPERIOD")
        Dim Infos As XmlNodeList = XD.DocumentElement.SelectNodes("DSPSTKINFO")
        ' Month label -> inwards qty, inwards value, outwards qty, outwards value, closing qty, closing value
        Dim Months As New List(Of String)
        Dim Sums As New Dictionary(Of String, Double())
        For i As Integer = 0 To Math.Min(Periods.Count, Infos.Count) - 1
            ' A period text that is not a date is skipped together with its info node.
            If Not IsDate(Periods(i).InnerText.Trim()) Then Continue For
            ' Days are grouped under a month-and-year label, so the same month in two years stays
            ' separate. CDate parses with the current culture.
            Dim Mon As String = CDate(Periods(i).InnerText.Trim()).ToString("MMM-yyyy")
            If Not Sums.ContainsKey(Mon) Then
                Months.Add(Mon)
                Sums(Mon) = New Double(5) {}
            End If
            Dim S As Double() = Sums(Mon)
            ' Inward and outward quantities and values are summed over the month's days.
            S(0) += Math.Abs(Val(InfoText(Infos(i), "DSPSTKIN/DSPINQTY")))
            S(1) += Math.Abs(Val(InfoText(Infos(i), "DSPSTKIN/DSPDRAMTA")))
            S(2) += Math.Abs(Val(InfoText(Infos(i), "DSPSTKOUT/DSPOUTQTY")))
            S(3) += Math.Abs(Val(InfoText(Infos(i), "DSPSTKOUT/DSPNETTCRAMTA")))
            ' Closing figures are overwritten, so the month's last day wins. The closing quantity
            ' keeps its sign, but the closing value is made positive.
            S(4) = Val(InfoText(Infos(i), "DSPSTKCL/DSPCLQTY"))
            S(5) = Math.Abs(Val(InfoText(Infos(i), "DSPSTKCL/DSPCLAMTA")))
        Next
        ' With no dated periods, the method exits without adding a sheet.
        If Months.Count = 0 Then Exit Sub
        For Each Mon As String In Months
            Dim S As Double() = Sums(Mon)
            ' Each rate is value divided by quantity, rounded to 2 places, e.g. 1000 over 40 gives
            ' 25; a zero quantity gives a rate of 0. The ten values must follow the grid's column
            ' order.
            DGV_ExtractMonthly_Inv.Rows.Add(Mon, S(0), If(S(0) = 0, 0, Math.Round(S(1) / S(0), 2)), S(1),
                                            S(2), If(S(2) = 0, 0, Math.Round(S(3) / S(2), 2)), S(3),
                                            S(4), If(S(4) = 0, 0, Math.Round(S(5) / S(4), 2)), S(5))
        Next
        Dim ColCnt As Integer = DGV_ExtractMonthly_Inv.Columns.Count
        ' The sheet copy is taken from the grid, headers included, so the sheet's columns follow
        ' the grid's.
        Dim Arr(Months.Count, ColCnt - 1) As Object
        For c As Integer = 0 To ColCnt - 1
            Arr(0, c) = DGV_ExtractMonthly_Inv.Columns(c).HeaderText
            For r As Integer = 0 To Months.Count - 1
                Arr(r + 1, c) = DGV_ExtractMonthly_Inv.Rows(r).Cells(c).Value
            Next
        Next
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        ' Characters that Excel forbids in sheet names are stripped, and the length is capped at
        ' 28, below Excel's 31-character limit.
        Dim ShtName As String = Regex.Replace(Selected_Item, "[\\/\?\*\[\]:]", "")
        If ShtName.Length > 28 Then ShtName = ShtName.Substring(0, 28)
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ShtName)
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Sht.Range("A1").Resize(Months.Count + 1, ColCnt).Value = Arr
        Sht.Rows(1).Font.Bold = True
        Sht.Columns.AutoFit()
        ' The name is listed for CombineAllSheetIntoOne_EM to merge later.
        Ary_SelectedWorkSheetNames.Add(Sht.Name)
    End Sub

    ''' <summary>
    ''' Columnar view of the combined inventory sheet (InvTrans_ShtName): one row per stock item, one
    ''' column per month, holding the month-end closing quantity or value.
    ''' </summary>
    Private Sub InventoryTrans_Columnar(ByVal Field As String)
        ' Column 1 of the source holds the item name, and the Month and field columns are found by
        ' their header text.
        Dim Src As Object = Globals.ThisAddIn.Application.Sheets(InvTrans_ShtName)
        Dim LastRow As Integer = Src.UsedRange.Rows.Count
        Dim LastCol As Integer = Src.UsedRange.Columns.Count
        Dim MonCol As Integer = 0, ValCol As Integer = 0
        For c As Integer = 1 To LastCol
            Select Case CStr(If(Src.Cells(1, c).Value, ""))
                Case "Month" : MonCol = c
                Case Field : ValCol = c
            End Select
        Next
        ' If either header is missing, nothing is produced.
        If MonCol = 0 Or ValCol = 0 Then Exit Sub
        Dim Items As New List(Of String), Months As New List(Of String)
        Dim Vals As New Dictionary(Of String, Object)
        For r As Integer = 2 To LastRow
            Dim Item As String = CStr(If(Src.Cells(r, 1).Value, ""))
            Dim Mon As String = CStr(If(Src.Cells(r, MonCol).Value, ""))
            ' Rows lacking an item or a month are skipped.
            If Item = "" Or Mon = "" Then Continue For
            If Not Items.Contains(Item) Then Items.Add(Item)
            If Not Months.Contains(Mon) Then Months.Add(Mon)
            ' The tab in the key keeps item "A" with month "BC" apart from "AB" with "C"; a
            ' repeated item and month keeps its last row's value.
            Vals(Item & vbTab & Mon) = Src.Cells(r, ValCol).Value
        Next
        If Items.Count = 0 Then Exit Sub
        ' The grid has one header row plus one row per item, and one name column plus one column
        ' per month.
        Dim Rep(Items.Count, Months.Count) As Object
        Rep(0, 0) = "StockItem"
        For m As Integer = 0 To Months.Count - 1
            Rep(0, m + 1) = Months(m)
        Next
        For i As Integer = 0 To Items.Count - 1
            Rep(i + 1, 0) = Items(i)
            For m As Integer = 0 To Months.Count - 1
                Dim v As Object = Nothing
                If Vals.TryGetValue(Items(i) & vbTab & Months(m), v) Then Rep(i + 1, m + 1) = v
            Next
        Next
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Src)
        ' The underscores are dropped, e.g. "CB_Qty" gives "InvTrans_Columnar_CBQty".
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("InvTrans_Columnar_" & Field.Replace("_", ""))
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Sht.Range("A1").Resize(Items.Count + 1, Months.Count + 1).Value = Rep
        Sht.Rows(1).Font.Bold = True
        Sht.Tab.ColorIndex = 33
        Sht.Columns.AutoFit()
        Sht.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        ShtArrangement.Add(Sht.Name)
    End Sub

    ''' <summary>
    ''' These two wrappers pick the closing quantity or closing value column of the combined sheet.
    ''' </summary>
    Private Sub InventoryTrans_ColumnarCBQty()
        InventoryTrans_Columnar("CB_Qty")
    End Sub

    Private Sub InventoryTrans_ColumnarCBValue()
        InventoryTrans_Columnar("CB_Value")
    End Sub

#End Region

End Class
