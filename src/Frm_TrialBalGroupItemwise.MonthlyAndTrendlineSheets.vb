' Builds a twelve-month trial balance sheet from one XML reply, and builds trend-line sheets from
' any period-wise sheet a breakup has produced. MonthlyPeriodEnds supplies the month-end labels
' for two things: the headers Monthly writes, and the header lookups the trend-line code makes.
' Both must therefore get the same labels for the columns to be found. Monthly fills a
' two-dimensional array with one row per account and six columns per month, and writes it to a new
' sheet in one assignment. It then calls MonthlyAcc, which, like the other period wrappers, runs
' PeriodWiseAcc to add parent and group columns. TL_PeriodWise takes the name of a built sheet
' and, following the sparkline options, makes either a combined trend sheet or a debit-and-credit
' trend sheet, which may then be split into two.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Month ends of the financial year beginning in April of Txt_StartYear, as the period columns
    ''' name them ("30Apr" ... "31Mar"). February follows Leap, which OK sets for that February.
    ''' </summary>
    Private Function MonthlyPeriodEnds() As String()
        Dim Ends As New List(Of String)
        For m As Integer = 0 To 11
            ' The year 2000 only serves to step month by month from April, and only the month of
            ' FirstDay is used, so m = 10 gives February and m = 11 gives March.
            Dim FirstDay As Date = New Date(2000, 4, 1).AddMonths(m)
            ' 2001 is not a leap year, so February gives 28 here and only the Leap test below can
            ' make it 29; for April (m = 0) the result is 30.
            Dim LastDay As Integer = Date.DaysInMonth(2001, FirstDay.Month)
            If FirstDay.Month = 2 And Leap = "LeapYear" Then LastDay = 29
            ' The day number comes first, then getMonthName's text for the two-digit month ("04"
            ' for April). Monthly later reads the first two characters back as the day, which
            ' works because every month end has two digits.
            Ends.Add(LastDay & getMonthName(FirstDay.ToString("MM")))
        Next
        Return Ends.ToArray()
    End Function

    ''' <summary>Text of a node below an account's DSPACCINFO, or "" when the reply has none.</summary>
    Private Function TB_NodeText(Node As XmlNode, Path As String) As String
        ' Path is relative to Node; for example, "DSPOPAMT/DSPOPAMTA" finds that element inside
        ' the DSPACCINFO passed in.
        Dim Found As XmlNode = Node.SelectSingleNode(Path)
        ' Returning "" rather than Nothing lets callers use Contains and Replace on the result
        ' without a null check.
        If Found Is Nothing Then Return ""
        Return Found.InnerText
    End Function

    ''' <summary>An amount without its sign as a number for the sheet, or Nothing when empty.</summary>
    Private Function TB_Amount(Amt As String) As Object
        ' Every hyphen is removed, not only a leading one, so callers must read the sign before
        ' this call, as Monthly does; "-1500.00" gives 1500.
        Amt = Amt.Replace("-", "").Trim
        ' Nothing leaves the cell empty when the array is written to the sheet, rather than
        ' writing a 0.
        If Amt = "" Or Not IsNumeric(Amt) Then Return Nothing
        ' CDbl parses the text with the current culture's number format.
        Return CDbl(Amt)
    End Function

#Region "Monthly"
    ''' <summary>
    ''' The twelve-period trial balance of the financial year typed in Txt_StartYear, one REPEATSET
    ''' per month, laid out as Half Yearly and Quarterly do: Particulars, then Op Dr/Op Cr,
    ''' Trans Dr/Trans Cr and Cls Dr/Cls Cr for every month end, on a new TB_*_Monthly sheet.
    ''' </summary>
    Private Sub Monthly()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            STartProgressBar()

            Dim SOP As String = If(Chk_ShowOpBal.Checked, "Yes", "No")
            Dim SCL As String = If(Chk_ShowClBal.Checked, "Yes", "No")
            Dim STR As String = If(Chk_ShowTrans.Checked, "Yes", "No")
            Dim SNT As String = If(Chk_ShowNetTrans.Checked, "Yes", "No")
            Dim SA As String = If(Chk_ShowAllAcs.Checked, "Yes", "No")
            ' Explode and LedgerWise are the two TDL flags. Item-wise sends Yes/Yes and grouped
            ' detail sends Yes/No; every other choice falls to the summary case with No/No.
            Dim Explode As String = "Yes"
            Dim LedgerWise As String = "Yes"
            If Rb_ItemWise.Checked = True Then
                GFName = "TB_Led_Monthly"
            ElseIf Rb_Grouped.Checked = True And Rb_Details.Checked = True Then
                GFName = "TB_GrpDet_Monthly"
                LedgerWise = "No"
            Else
                ' The Else also takes the case where neither Rb_ItemWise nor the grouped-detail
                ' pair is checked, so some request is always built.
                GFName = "TB_GrpSum_Monthly"
                Explode = "No"
                LedgerWise = "No"
            End If

            ' CInt throws on non-numeric text; the outer Catch shows that message, and the form
            ' then closes.
            Dim CurrentYear As Integer = CInt(Txt_StartYear.Text)
            Dim PeriodEnds As String() = MonthlyPeriodEnds()
            Dim RepeatSets As String = Nothing
            For m As Integer = 0 To 11
                ' Each set starts on the first of its month in CurrentYear's financial year, so
                ' with 2023 the sets run from 1-Apr-2023 to 31-Mar-2024, and the last three fall
                ' in the next calendar year.
                Dim FirstDay As Date = New Date(CurrentYear, 4, 1).AddMonths(m)
                ' The month abbreviation uses the invariant culture, so it is the English "Apr",
                ' "May" and so on whatever the machine's locale. The end day is taken from
                ' PeriodEnds(m), so February's last day follows Leap rather than CurrentYear.
                RepeatSets &= "<REPEATSET><SVFROMDATE>1-" & FirstDay.ToString("MMM", Globalization.CultureInfo.InvariantCulture) & "-" & FirstDay.Year & "</SVFROMDATE>" &
                    "<SVTODATE>" & PeriodEnds(m).Substring(0, 2) & "-" & FirstDay.ToString("MMM", Globalization.CultureInfo.InvariantCulture) & "-" & FirstDay.Year & "</SVTODATE></REPEATSET>"
            Next

            Dim ResponseString As String = Nothing
            Try
                ' The twelve REPEATSETs are in month order, and the parsing below relies on that
                ' order to put each DSPACCINFO in its own month's columns.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & SOP & "</DSPShowOpening><DSPShowClosing>" & SCL & "</DSPShowClosing><DSPShowTrans>" & STR & "</DSPShowTrans><DSPShowNett>" & SNT & "</DSPShowNett><DSPShowAllAccounts>" & SA & "</DSPShowAllAccounts></STATICVARIABLES>" &
                    "<REPEATVARIABLES>" & RepeatSets & "</REPEATVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""" & Explode & """</ADD><ADD> SET: IsLedgerWise :""" & LedgerWise & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ' Kept for the activity-log fields that are set further down.
                gReSecFld = RequestXML
                ResponseString = Response_TallyRequest()
                Try
                    ' A Nothing reply makes Replace throw; that error is swallowed so the empty
                    ' check after this Try deals with it.
                    ResponseString = ResponseString.Replace("?", "")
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
            ' For a String, = Nothing is also true for "", so an empty reply ends the run with no
            ' message, and the form stays open because Me.Close is skipped.
            If ResponseString = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' For example, "Cash&#10;Book" becomes "CashBook" before parsing.
            ResponseString = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled).Replace(ResponseString, "")
            ResponseString = ResponseString.Replace(Chr(5), " ")

            ' Row 0 holds the headers; every account takes one row, and its twelve DSPACCINFO
            ' entries (one per REPEATSET, in month order) fill the six columns of each month.
            Dim Names As New List(Of String)
            Dim Infos As XmlNodeList
            Try
                Dim XmlDoc1 As New XmlDocument
                ' With no resolver, loading does not fetch external resources, such as a DTD the
                ' reply might point to.
                XmlDoc1.XmlResolver = Nothing
                Try
                    XmlDoc1.Load(New StringReader(ResponseString))
                Catch ex As Exception
                    ' If the in-memory parse fails, GetNewXMLFile is given the text and
                    ' test_Db.XML is loaded instead; that file is deleted near the end of a run
                    ' that gets that far.
                    GetNewXMLFile(ResponseString)
                    XmlDoc1.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' Unlike the quarterly parse, an account without DSPDISPNAME adds "" instead of
                ' being skipped, so each name stays on the row of its own DSPACCNAME.
                For Each NameNode As XmlNode In XmlDoc1.SelectNodes("/ENVELOPE/DSPACCNAME")
                    Names.Add(TB_NodeText(NameNode, "DSPDISPNAME"))
                Next
                ' Infos holds every DSPACCINFO in document order, and each account is expected to
                ' contribute twelve adjacent nodes.
                Infos = XmlDoc1.SelectNodes("/ENVELOPE/DSPACCINFO")
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' VB upper bounds are inclusive, so the array has Names.Count + 1 rows (the header
            ' plus the accounts) and 73 columns (Particulars plus 6 × 12).
            Dim Data(Names.Count, 72) As Object
            Data(0, 0) = "Particulars"
            For m As Integer = 0 To 11
                ' Month m owns columns 1 + 6m to 6 + 6m; for m = 11 (March) that is 67 to 72, the
                ' last column of the array.
                Data(0, 1 + 6 * m) = "Op Dr_" & PeriodEnds(m)
                Data(0, 2 + 6 * m) = "Op Cr_" & PeriodEnds(m)
                Data(0, 3 + 6 * m) = "Trans Dr_" & PeriodEnds(m)
                Data(0, 4 + 6 * m) = "Trans Cr_" & PeriodEnds(m)
                Data(0, 5 + 6 * m) = "Cls Dr_" & PeriodEnds(m)
                Data(0, 6 + 6 * m) = "Cls Cr_" & PeriodEnds(m)
            Next
            For i As Integer = 0 To Names.Count - 1
                Data(i + 1, 0) = Names(i)
            Next
            ' The limit keeps the loop inside the array's last row when the reply has more than
            ' twelve nodes per name.
            For nDataCnt As Integer = 0 To Math.Min(Infos.Count, 12 * Names.Count) - 1
                Dim Info As XmlNode = Infos(nDataCnt)
                ' Node 25 gives row 25 \ 12 + 1 = 3 (the third account) and column 1 + 6 × (25 Mod
                ' 12) = 7, the first column of the May block.
                Dim Row As Integer = nDataCnt \ 12 + 1
                Dim Col As Integer = 1 + 6 * (nDataCnt Mod 12)
                If Chk_ShowTrans.Checked = True Then
                    ' Opening, transactions and closing come as signed amounts: a "-" is a debit.
                    Dim OpAmt As String = TB_NodeText(Info, "DSPOPAMT/DSPOPAMTA")
                    Dim ClAmt As String = TB_NodeText(Info, "DSPCLAMT/DSPCLAMTA")
                    ' The sign picks Op Dr (Col) or Op Cr (Col + 1). An empty opening goes to Op
                    ' Cr as a blank, since "" contains no "-".
                    Data(Row, Col + If(OpAmt.Contains("-"), 0, 1)) = TB_Amount(OpAmt)
                    If Chk_ShowNetTrans.Checked = True Then
                        Dim NettAmt As String = TB_NodeText(Info, "DSPNETTAMT/DSPNETTAMTA")
                        ' Net transactions go to Trans Dr (Col + 2) when they carry a "-" and to
                        ' Trans Cr (Col + 3) otherwise, so only one of the pair is filled.
                        Data(Row, Col + If(NettAmt.Contains("-"), 2, 3)) = TB_Amount(NettAmt)
                    Else
                        ' Without net, debit and credit come from separate elements, so both Trans
                        ' columns can be filled and no sign test is needed.
                        Data(Row, Col + 2) = TB_Amount(TB_NodeText(Info, "DSPDRAMT/DSPDRAMTA"))
                        Data(Row, Col + 3) = TB_Amount(TB_NodeText(Info, "DSPCRAMT/DSPCRAMTA"))
                    End If
                    ' Closing follows the same rule: "-820.50" puts 820.5 in Cls Dr (Col + 4).
                    Data(Row, Col + If(ClAmt.Contains("-"), 4, 5)) = TB_Amount(ClAmt)
                Else
                    ' With transactions off, the four balance sides come from separate elements,
                    ' and the Trans Dr and Trans Cr columns of every month stay blank.
                    Data(Row, Col) = TB_Amount(TB_NodeText(Info, "DSPOPDRAMT/DSPOPDRAMTA"))
                    Data(Row, Col + 1) = TB_Amount(TB_NodeText(Info, "DSPOPCRAMT/DSPOPCRAMTA"))
                    Data(Row, Col + 4) = TB_Amount(TB_NodeText(Info, "DSPCLDRAMT/DSPCLDRAMTA"))
                    Data(Row, Col + 5) = TB_Amount(TB_NodeText(Info, "DSPCLCRAMT/DSPCLCRAMTA"))
                End If
            Next

            'Activity Log
            Try
                ' Errors from GetCompanyName are ignored, and the log entry is still written.
                GetCompanyName()
            Catch ex As Exception
            End Try
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            Try
                ' These names describe the workbook and sheet that were active before the output
                ' sheet is added below.
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try
            ALgReintFld = "Period-wise"
            ' The entry is written even when no accounts came back, because the empty check comes
            ' after it.
            TCAAT_AddTo_Table(1)
            ' Stopping here means no blank sheet is created, and the form stays open because
            ' Me.Close is skipped.
            If Names.Count = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' The new sheet goes right after the active one and becomes active, so every
            ' ActiveSheet reference below, and the one in MonthlyAcc, means this sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                ' If naming fails, the sheet keeps Excel's default name; TL_PeriodWise only works
                ' on sheet names that begin with "TB_".
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(GFName)
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' A single assignment writes the whole array. The range runs to column
            ' ConvertToLetter(73) and row Names.Count + 1, matching the array's bounds, and
            ' amounts arrive as numbers.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & ConvertToLetter(73) & (Names.Count + 1)).Value = Data
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            For value As Integer = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count
                If Globals.ThisAddIn.Application.ActiveSheet.cells(1, value).entirecolumn.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, value).entirecolumn.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, value).entirecolumn.WrapText = True
                End If
            Next
            FreezeHeaderRow()
            Try
                EmpCol()
            Catch ex As Exception
            End Try
            Try
                ' MonthlyAcc runs PeriodWiseAcc, which starts by recording the active sheet's
                ' name, so the output sheet must still be active at this point.
                MonthlyAcc()
            Catch ex As Exception
            End Try
            Try
                ' Names (and the parent and group columns) to the left, amounts to the right, and
                ' the header row left-aligned last.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:C").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D:" & ConvertToLetter(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count + 1)).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Catch ex As Exception
            End Try
            EndProgressBar()
            Try
                ' The fallback file is removed only when the run gets this far.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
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
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This line is also reached after the outer Catch, but not after an early Exit Sub.
        Me.Close()
    End Sub
#End Region

#Region "Parent and Primary Group"
    ''' <summary>
    ''' Gives the accounts of the period-wise sheet just built their Parent and PrimaryGroup in
    ''' columns B and C, looked up in a List of Ledgers sheet that is deleted again afterwards.
    ''' </summary>
    Private Sub PeriodWiseAcc()
        ' Saved so that this sheet can be selected again after ListOfLedgers and at the end.
        Dim PeriodShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' Reset so that only a value set during this call lets the lookup run; a name left over
        ' from an earlier run would otherwise pass the check below.
        Deleted_ShtName1 = Nothing
        ListOfLedgers()
        Globals.ThisAddIn.Application.Sheets(PeriodShtName).Select()
        ' When no list sheet is named, nothing is looked up and nothing is deleted.
        If Deleted_ShtName1 = Nothing Then Exit Sub
        Try
            Add_ParentAndPrimaryGroup4PeriodWise()
        Catch ex As Exception
        End Try
        Try
            ' Alerts are turned off so that Excel deletes the list sheet without asking for
            ' confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1).Delete()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.Sheets(PeriodShtName).Select()
    End Sub

    ''' <summary>
    ''' Each breakup calls its own wrapper, and all four wrappers run the same PeriodWiseAcc.
    ''' </summary>
    Private Sub YearlyAcc()
        PeriodWiseAcc()
    End Sub

    Private Sub HalfYearlyAcc()
        PeriodWiseAcc()
    End Sub

    Private Sub QuarterlyAcc()
        PeriodWiseAcc()
    End Sub

    Private Sub MonthlyAcc()
        PeriodWiseAcc()
    End Sub
#End Region

#Region "Trendlines"
    ''' <summary>
    ''' Copies the closing balances of a period-wise sheet to a new sheet for trend lines. Columns
    ''' A:C take Particulars, Parent and PrimaryGroup; then comes a sparkline column followed by
    ''' the debit balance of every period, then a sparkline column followed by the credit
    ''' balances (so A:M for four quarters, A:AC for twelve months). With Combine, one sparkline
    ''' column is followed by a single balance per period: debit less credit, or credit less
    ''' debit when the sparkline options ask for it. Returns the new sheet's name.
    ''' </summary>
    Private Function TL_ClosingBalanceSheet(OrgShtName As String, SheetName As String, Periods As String(), Combine As Boolean) As String
        Dim OrgSht As Object = Globals.ThisAddIn.Application.Sheets(OrgShtName)
        ' UsedRange.Value gives a two-dimensional array when the range covers more than one cell.
        ' r0 and c0 turn its lower bounds into offsets, so r and c below count from 1.
        Dim Src As Object = OrgSht.UsedRange.Value
        Dim r0 As Integer = Src.GetLowerBound(0) - 1
        Dim c0 As Integer = Src.GetLowerBound(1) - 1
        Dim nRows As Integer = Src.GetLength(0)
        Dim nCols As Integer = Src.GetLength(1)
        ' Headers are compared without spaces, since HormoniseColName strips them from the sheet.
        Dim FindCol = Function(Header As String) As Integer
                          ' Returns the first matching column, or 0 when no header matches.
                          For c As Integer = 1 To nCols
                              If CStr(Src(r0 + 1, c0 + c) & "").Replace(" ", "") = Header.Replace(" ", "") Then Return c
                          Next
                          Return 0
                      End Function
        Dim Num = Function(r As Integer, c As Integer) As Double
                      ' A missing column (0), an empty cell or non-numeric text all count as 0, so
                      ' an absent period leaves blanks instead of failing.
                      If c = 0 Then Return 0
                      Dim v As Object = Src(r0 + r, c0 + c)
                      If v Is Nothing OrElse Not IsNumeric(v) Then Return 0
                      Return CDbl(v)
                  End Function
        Dim n As Integer = Periods.Length
        ' For the two half-year periods, Combine gives 6 columns and the separate layout gives 9.
        Dim OutCols As Integer = If(Combine, 4 + n, 5 + 2 * n)
        Dim Out(nRows - 1, OutCols - 1) As Object
        ' Particulars is always taken from column 1. Parent and PrimaryGroup are found by header,
        ' and a result of 0 leaves that output column blank.
        Dim FixedCols As Integer() = {1, FindCol("Parent"), FindCol("PrimaryGroup")}
        Out(0, 0) = "Particulars" : Out(0, 1) = "Parent" : Out(0, 2) = "PrimaryGroup"
        Out(0, 3) = If(Combine, "Trend", "Dr Trend")
        If Not Combine Then Out(0, 4 + n) = "Cr Trend"
        ' Source row r goes to output index r - 1, which keeps the header and data rows aligned.
        For r As Integer = 2 To nRows
            For f As Integer = 0 To 2
                If FixedCols(f) > 0 Then Out(r - 1, f) = Src(r0 + r, c0 + FixedCols(f))
            Next
        Next
        For k As Integer = 0 To n - 1
            ' The headers must end with the same text Periods carries, for example "Cls Dr_30Sep";
            ' a mismatch gives column 0 and a blank period.
            Dim DrCol As Integer = FindCol("Cls Dr_" & Periods(k))
            Dim CrCol As Integer = FindCol("Cls Cr_" & Periods(k))
            If Combine Then
                Out(0, 4 + k) = "Cls_" & Periods(k)
            Else
                Out(0, 4 + k) = "Cls Dr_" & Periods(k)
                Out(0, 5 + n + k) = "Cls Cr_" & Periods(k)
            End If
            For r As Integer = 2 To nRows
                Dim Dr As Double = Num(r, DrCol)
                Dim Cr As Double = Num(r, CrCol)
                If Combine Then
                    ' Cells where both sides are 0 stay blank. With Dr 500 and Cr 200 the value is
                    ' 300, or -300 under CrMinusDr.
                    If Dr <> 0 Or Cr <> 0 Then Out(r - 1, 4 + k) = If(TCAAT_TL4Combine2InSingle = "CrMinusDr", Cr - Dr, Dr - Cr)
                Else
                    ' In the separate layout, debit k lands in sheet column 5 + k and credit k in
                    ' column 6 + n + k; for four quarters the first credit is in column 10.
                    If Dr <> 0 Then Out(r - 1, 4 + k) = Dr
                    If Cr <> 0 Then Out(r - 1, 5 + n + k) = Cr
                End If
            Next
        Next

        ' The sheet is added after the source sheet and becomes active, so the ActiveSheet calls
        ' below work on it.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=OrgSht)
        Dim NewShtName As String = ListOfSheetNames(SheetName)
        Globals.ThisAddIn.Application.ActiveSheet.Name = NewShtName
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & ConvertToLetter(OutCols) & nRows).Value = Out
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        ' A sheet with only a header row gets no sparklines.
        If nRows > 1 Then
            ' Each cell of column D gets a line drawn over its own row's values, from column 5 to
            ' column 4 + n.
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & nRows).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="E2:" & ConvertToLetter(4 + n) & nRows)
            If Not Combine Then
                ' The credit sparklines sit in column 5 + n and read columns 6 + n up to the last
                ' one; for n = 4 that is column 9 drawn over columns 10 to 13.
                Globals.ThisAddIn.Application.ActiveSheet.Range(ConvertToLetter(5 + n) & "2:" & ConvertToLetter(5 + n) & nRows).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:=ConvertToLetter(6 + n) & "2:" & ConvertToLetter(OutCols) & nRows)
            End If
        End If
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Return NewShtName
    End Function

    ''' <summary>
    ''' Splits a trendline sheet of n periods (A:C, then 1 + n debit columns, then 1 + n credit
    ''' columns) into a credit copy and a debit sheet, as Quarterly_DebitCreditSeperateSheets does
    ''' for four periods: each keeps its own block and loses the rows whose periods are all blank.
    ''' </summary>
    Private Sub TL_DebitCreditSeperateSheets(SepShtName As String, n As Integer, Breakup As String)
        ' The debit block runs from column 4 (its sparkline) to column 4 + n, and the credit block
        ' from 5 + n to 5 + 2n; for n = 2 these are columns 4 to 6 and 7 to 9.
        Dim DrFirst As String = ConvertToLetter(4)
        Dim DrLast As String = ConvertToLetter(4 + n)
        Dim CrFirst As String = ConvertToLetter(5 + n)
        Dim CrLast As String = ConvertToLetter(5 + 2 * n)
        ' Credit comes first because its copy must be taken while the sheet still holds both
        ' blocks.
        For Each Side As String In {"Credit", "Debit"}
            Globals.ThisAddIn.Application.Sheets(SepShtName).Select()
            ' The row count is read from the unchanged sheet and used for the filter range in both
            ' passes.
            Dim rw As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If Side = "Credit" Then
                ' The copy becomes the active sheet. Deleting the debit block shifts the credit
                ' block left, into columns 4 to 4 + n.
                Globals.ThisAddIn.Application.Sheets(SepShtName).Copy(After:=Globals.ThisAddIn.Application.Sheets(SepShtName))
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("TB_" & Breakup & "_Credit")
                Globals.ThisAddIn.Application.ActiveSheet.Columns(DrFirst & ":" & DrLast).Delete()
            Else
                ' The trend sheet itself becomes the debit sheet under its new name, losing its
                ' credit block.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("TB_" & Breakup & "_Debit")
                Globals.ThisAddIn.Application.ActiveSheet.Columns(CrFirst & ":" & CrLast).Delete()
            End If
            ' Both sides now hold their values in columns 5 to 4 + n, so the same range and filter
            ' fields serve both.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & DrLast & rw).Select()
            For Field As Integer = 5 To 4 + n
                ' Filters on successive fields add up, so only rows that are blank in every period
                ' stay visible.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & DrLast & "$" & rw).AutoFilter(Field:=Field, Criteria1:="=")
            Next
            Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
            ' Clears the filter criteria so the remaining rows show again.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Next
    End Sub

    ''' <summary>
    ''' Runs the layout chosen in the sparkline options (Chk_Trendlines) on the sheet a breakup has
    ''' just built, and returns to that sheet so the unselected columns can be dropped from it.
    ''' </summary>
    Private Sub TL_PeriodWise(OrgShtName As String, Breakup As String, Periods As String(), ByRef CombineDrCrShtName As String, ByRef SepShtName As String)
        If Chk_Trendlines.Checked = False Then Exit Sub
        ' Only a sheet the breakup built (TB_...) is worked on, not the sheet left active when it
        ' stopped early.
        If OrgShtName Is Nothing OrElse Not OrgShtName.StartsWith("TB_") Then Exit Sub
        ' Only the exact text "DebitAndCreditInSingleColumn" gives the combined sheet; any other
        ' value builds the debit-and-credit trend sheet.
        If TCAAT_TL4SelectConditions = "DebitAndCreditInSingleColumn" Then
            CombineDrCrShtName = TL_ClosingBalanceSheet(OrgShtName, "TB_" & Breakup & "_Combined", Periods, True)
        Else
            SepShtName = TL_ClosingBalanceSheet(OrgShtName, "TB_" & Breakup & "_Trend", Periods, False)
            ' The trend sheet is split only for "DebitAndCreditSeperateSheet". Quarterly and
            ' Monthly use their own routines, and any other breakup uses the general one with
            ' Periods.Length periods.
            If TCAAT_TL4SelectConditions = "DebitAndCreditSeperateSheet" Then
                If Breakup = "Quarterly" Then
                    Quarterly_DebitCreditSeperateSheets()
                ElseIf Breakup = "Monthly" Then
                    Monthly_DebitCreditSeperateSheets()
                Else
                    TL_DebitCreditSeperateSheets(SepShtName, Periods.Length, Breakup)
                End If
            End If
        End If
        Globals.ThisAddIn.Application.Sheets(OrgShtName).Select()
    End Sub

    Private Sub Code4TrendlineOption()
        Dim HalfYearly_SepShtName As String = Nothing
        ' The half year has two period ends, and here the separate-sheet name stays local, so it
        ' is dropped after the call.
        TL_PeriodWise(HalfYearly_OrgShtName, "HalfYearly", {"30Sep", "31Mar"}, HalfYearly_CombineDrCrShtName, HalfYearly_SepShtName)
    End Sub

    Private Sub Code4TrendlineOption_Quarterly()
        TL_PeriodWise(Quarterly_OrgShtName, "Quarterly", {"30Jun", "30Sep", "31Dec", "31Mar"}, Quarterly_CombineDrCrShtName, Quarterly_SepShtName)
    End Sub

    Private Sub Code4TrendlineOption_Monthly()
        ' This uses the same MonthlyPeriodEnds as Monthly, so the February headers are found as
        ' long as Leap has not changed between the two calls.
        TL_PeriodWise(Monthly_OrgShtName, "Monthly", MonthlyPeriodEnds(), Monthly_CombineDrCrShtName, Monthly_SepShtName)
    End Sub
#End Region

End Class
