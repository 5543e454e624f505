' Builds a month-by-month stock movement sheet for one item from an XML Stock Vouchers export, and
' merges such item sheets into one combined sheet. Extract_Monthly_Reports fetches the item's
' vouchers and sums them per month into DGV_ExtractMonthly. It pastes the grid into a new
' worksheet and records that sheet's name in Ary_SelectedWorkSheetNames. CombineAllSheetIntoOne_EM
' walks that list, stacks each sheet below the previous one with its name in column A, fills the
' name down each block, formats the result and then deletes the source sheets. Both methods drive
' Excel through the active sheet and the current selection, so each step depends on which sheet
' the step before it left active.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports System.Windows
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Text
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each listed sheet goes into one new sheet: data lands from column B, and column A tags every
    ''' row with the name of the sheet it came from.
    ''' </summary>
    Private Sub CombineAllSheetIntoOne_EM()
        GlobalVariable1.STartProgressBar()

        ' Cleared so tag cells recorded by an earlier run are not highlighted again.
        Ary_SelectedCells.Clear()
        Try
            '*************** INSERT A NEW SHEET AFTER THE ACTIVE SHEET *****************
            Dim ActualSheetName As String
            ActualSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Passing only the After argument places the new sheet right after the active one and
            ' makes it active, so the next lines rename and fill the new sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ActualSheetName))
            Dim SheetName As String
            SheetName = GlobalVariable1.ListOfSheetNames("Inv_MonthlyReports")
            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"
            Dim RowNext As Integer = 0

            For i As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                Dim WorkSheetName As String = Ary_SelectedWorkSheetNames(i).ToString
                ' Names are stripped of any "$" before the sheet is looked up by name.
                WorkSheetName = WorkSheetName.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(WorkSheetName).Select()
                Dim str_Address As String
                str_Address = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim Ary_Address() As String

                ' A one-cell used range has an address such as "$A$1" with no colon; doubling it
                ' to "$A$1:$A$1" makes Split always return two parts.
                If Not str_Address.Contains(":") Then str_Address &= ":" & str_Address
                Ary_Address = str_Address.Split(":")
                ' For "$A$1:$J$14" this leaves "J14", the bottom-right corner of the used range.
                Ary_Address(1) = Ary_Address(1).Replace("$", "")

                '*************** SELECT THE ENTIRE SHEET AND COPY *****************
                If i = 0 Then
                    ' Only the first sheet is copied with its header row; later sheets start at
                    ' row 2, so the combined sheet has a single header.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & Ary_Address(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & Ary_Address(1) & "").Select()
                End If

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(SheetName).Select()
                '*************** SELECT THE NEXT FREE CELL IN COLUMN B OF THE COMBINED SHEET *****************
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & RowNext + 1 & "").Select()
                ' On the first pass RowNext is 0, so the block is pasted at B1.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False

                ' In the first block row 1 is the header, so the first data row is RowNext+2 (A2);
                ' later blocks have data from RowNext+1. The address is kept for the highlighting
                ' step.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RowNext + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & RowNext + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RowNext + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & RowNext + 1 & "")
                End If
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = WorkSheetName

                ' A1 is filled, so the used range starts at row 1 and its row count is the last
                ' used row. Example: two 14-row sheets give RowNext 14, then a 13-row paste at B15
                ' gives 27.
                RowNext = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    ' Returns the source sheet to A1; a failure here is ignored.
                    Globals.ThisAddIn.Application.Sheets(WorkSheetName).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try

            Next

            Try
                Dim ArrayHeader As String = Nothing
                Dim str_ReplaceValue As String = Nothing
                Dim MaxColCount As Integer = 1
                ' Column 1 (A) from row 3 to the last pasted row is the range the tag fill works
                ' on.
                Dim MaxRowCount As Integer = RowNext
                '*************** COUNT THE TOTAL COLUMNS IN THE COMBINED SHEET *****************
                Dim MaxColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                ArrayHeader = "WorkSheetName"
                str_ReplaceValue = System.Text.RegularExpressions.Regex.Replace(ArrayHeader, "[^A-Za-z0-9_]", "")

                Dim AllDeleteRow As Excel.Range
                ' Application.Range and Cells resolve against the active sheet, so the combined
                ' sheet is selected before the range is built.
                With Globals.ThisAddIn.Application.Worksheets(SheetName).Select
                    ' A1 (header) and A2 (first tag) lie above this range, so neither can be
                    ' cleared.
                    AllDeleteRow = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, MaxColCount), Globals.ThisAddIn.Application.Cells(MaxRowCount, MaxColCount))
                End With

                AllDeleteRow.Select()

                Dim NumberFormat As String = Nothing
                ' After the select above, the active cell is A3; its number format is reapplied to
                ' the filled cells later.
                NumberFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                Dim CheckBlank As String = Nothing

                Try
                    ' Cells whose value reads as empty are cleared fully, so they count as blank
                    ' for SpecialCells below.
                    For Each DeleteRowCells As Excel.Range In AllDeleteRow
                        CheckBlank = DeleteRowCells.Value
                        If CheckBlank = "" Then
                            DeleteRowCells.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try

                Dim Header_Position_In_the_Loop1 As Integer = 1
                AllDeleteRow.Select()

                Try
                    For Each cell As Excel.Range In AllDeleteRow
                        CheckBlank = cell.Value
                        If CheckBlank = "" Then
                            ' An address such as "$A$5" splits on "$" into "", "A", "5", so index
                            ' 2 is the row number. If no blank is found, the start stays at row 1.
                            Header_Position_In_the_Loop1 = Split(cell.Address, "$")(2)
                            Exit For
                        End If
                    Next

                Catch ex As Exception

                End Try

                Dim FoundCell_Value As Excel.Range
                With Globals.ThisAddIn.Application.Worksheets(SheetName).Select
                    FoundCell_Value = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(Header_Position_In_the_Loop1, MaxColCount), Globals.ThisAddIn.Application.Cells(MaxRowCount, MaxColCount))
                End With
                FoundCell_Value.Select()
                Try
                    ' SpecialCells raises an error when the range has no blanks, and the Catch
                    ' then skips the fill.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' Each blank cell copies the cell above it. A run of blanks therefore chains
                    ' down to the nearest tag: with A2 "Item1", A3:A14 blank and A15 "Item2", rows
                    ' 3 to 14 all read "Item1".
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    With FoundCell_Value
                        ' Writing Value onto itself across the range turns the fill formulas into
                        ' constant text.
                        .Value = .Value
                    End With
                    Globals.ThisAddIn.Application.Selection.NumberFormat = NumberFormat
                    'Find Blank Cell Value Replace with previous
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try

            '3. Copy the formats of the second column to the first column
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' Column A rows 2 to RowNext take B2's format, so the tags match the data's look.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & RowNext & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Extends from A2 down to the last contiguous filled cell; column A is fully
                ' filled by now, so this reaches the last data row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .VerticalAlignment = Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With

                ' Bold is removed from all tags here; the loop below re-bolds only the first tag
                ' of each block.
                Globals.ThisAddIn.Application.Selection.Font.Bold = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

            Catch ex As Exception

            End Try

            '4. Highlight the first cell of each copied sheet's block

            Try
                ' Each saved cell is the first row of one source sheet's block; an accent fill and
                ' bold mark where each block starts.
                For i As Integer = 0 To Ary_SelectedCells.Count - 1
                    Dim CellString As String = Ary_SelectedCells(i).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range(CellString & "").Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlSolid
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Next
            Catch ex As Exception

            End Try

            '5. Clear the copy mode
            Globals.ThisAddIn.Application.CutCopyMode = False

            '6. Autofit Column
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Try
                ' Alerts are off so each Delete runs without a confirmation prompt. The source
                ' sheets are removed once their rows are in the combined sheet.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                For i As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                    Dim WorkSheetName As String = Ary_SelectedWorkSheetNames(i).ToString.Replace("$", "")
                    Globals.ThisAddIn.Application.Sheets(WorkSheetName).Delete()
                Next
                ' The combined sheet is left active.
                Globals.ThisAddIn.Application.Sheets(SheetName).Select()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        ' Reached even after a failure, because every error above is caught inside this method.
        GlobalVariable1.EndProgressBar()
    End Sub

    ''' <summary>
    ''' One stock item (Selected_Item) month by month for the Extract Monthly tab. Its Stock Vouchers
    ''' are summed per month into DGV_ExtractMonthly below an Opening Balance row, and the grid goes
    ''' to a new sheet named after the item, listed in Ary_SelectedWorkSheetNames for
    ''' CombineAllSheetIntoOne_EM. Each sheet holds the header and 13 rows (opening and twelve
    ''' months); the columnar sheets read its closing quantity (H) and value (J) in blocks of 13.
    ''' </summary>
    Private Sub Extract_Monthly_Reports()
        ' Screen updating and alerts are restored only in this method's outer Catch.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Emptied so rows from a previously extracted item do not remain.
        DGV_ExtractMonthly.Rows.Clear()
        Try
            ' The months run from the period start: the picked date, or the active year's start,
            ' which is read once into StartingDate and the pickers.
            If Rb_EM_CustomYr.Checked = False And StartingDate = Nothing Then
                GettingActiveFinYearStart()
            End If
            ' The first day of the picker's month is month index 0; a picked 15 Apr 2023 gives 1
            ' Apr 2023.
            Dim FromDate As Date = New Date(DTP_EM_StartingYr.Value.Year, DTP_EM_StartingYr.Value.Month, 1)

            Dim xmlString As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                If Rb_EM_CustomYr.Checked = True Then
                    ' In custom-year mode the from and to dates are sent as quoted d/m/yyyy.
                    ' SecurityElement.Escape turns characters such as & and < in the item name
                    ' into entities so the request stays well-formed XML. The other branch sends
                    ' only the item name, with no dates.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & DTP_EM_StartingYr.Value.Day & "/" & DTP_EM_StartingYr.Value.Month & "/" & DTP_EM_StartingYr.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & DTP_EM_EndingYr.Value.Day & "/" & DTP_EM_EndingYr.Value.Month & "/" & DTP_EM_EndingYr.Value.Year & """</SVTODATE><STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</STOCKITEMNAME></STATICVARIABLES><REPORTNAME>Stock Vouchers</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                Else
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</STOCKITEMNAME></STATICVARIABLES><REPORTNAME>Stock Vouchers</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"
                End If
                ' If this throws, screen updating is restored, the message is shown and no sheet
                ' is built.
                xmlString = GlobalVariable1.Response_TallyRequest()
            Catch ex As Exception
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' An empty response ends the method without creating a sheet.
            If xmlString = Nothing Then
                Exit Sub
            End If
            ' Encoded line breaks and &quot; entities are dropped, and character 5 becomes a
            ' space; XML 1.0 does not allow that control character, so Load would reject the text.
            xmlString = New Regex("&#13;&#10;|&#10;|&#13;|&quot;").Replace(xmlString, "").Replace(ChrW(5), " ")
            Dim xmlDoc As New System.Xml.XmlDocument()
            xmlDoc.Load(New IO.StringReader(xmlString))

            ' Quantities come as "12.5 Nos": the number is summed and the first unit seen is kept.
            Dim Unit As String = ""
            ' Takes the first number in the text, drops the commas and returns its absolute value,
            ' so "-1,250.50 Nos" gives 1250.5. Text without digits, or Nothing, gives 0. The text
            ' after the number sets the shared Unit only while Unit is still empty and that text
            ' does not start with "/", so a rate such as "250.00/Nos" never sets it.
            Dim Num = Function(Text As String) As Double
                          Dim m As Match = Regex.Match(If(Text, ""), "-?[0-9][0-9,]*\.?[0-9]*")
                          If Not m.Success Then Return 0
                          Dim rest As String = Text.Substring(m.Index + m.Length).Trim()
                          If Unit = "" And rest <> "" And Not rest.StartsWith("/") Then Unit = rest
                          Return Math.Abs(Val(m.Value.Replace(",", "")))
                      End Function
            ' 12.5 becomes "12.5 Nos" and 3 becomes "3 Nos"; Trim removes the trailing space when
            ' no unit was found.
            Dim QtyText = Function(q As Double) As String
                              Return (Strings.Format(q, "0.###") & " " & Unit).Trim()
                          End Function

            ' The opening comes from the item master, as on the Stock Items tab.
            GettingOpbalance()
            ' The running closing starts from OB_Qty and OB_Value, which are parsed after
            ' GettingOpbalance runs.
            Dim ClQty As Double = Num(OB_Qty)
            Dim ClValue As Double = Num(OB_Value)
            ' Twelve slots each; index 0 is FromDate's month.
            Dim InQty(11), InValue(11), OutQty(11), OutValue(11), MonClQty(11), MonClValue(11) As Double

            Dim root As System.Xml.XmlNode = xmlDoc.DocumentElement
            ' The four node lists are read in step by the same index, so each voucher is expected
            ' to have one date, inward, outward and closing block, in the same order.
            Dim Dates = root.SelectNodes("DSPVCHDATE")
            Dim Inwards = root.SelectNodes("DSPINBLOCK")
            Dim Outwards = root.SelectNodes("DSPOUTBLOCK")
            Dim Closings = root.SelectNodes("DSPCLBLOCK")
            Dim LastMonth As Integer = -1
            For idx As Integer = 0 To Dates.Count - 1
                Dim VchDate As Date
                If Not Date.TryParse(Dates(idx).InnerText, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, VchDate) Then Continue For
                ' June 2023 against an April 2023 start gives 0*12+6-4 = 2; March 2024 gives 11.
                ' Anything outside 0 to 11 is skipped.
                Dim mon As Integer = (VchDate.Year - FromDate.Year) * 12 + VchDate.Month - FromDate.Month
                If mon < 0 Or mon > 11 Then Continue For
                ' Months without vouchers keep the closing of the month before.
                For k As Integer = LastMonth + 1 To mon - 1
                    MonClQty(k) = ClQty : MonClValue(k) = ClValue
                Next
                ' A missing node throws and ends the sums for this voucher at that point. The
                ' month's closing is still recorded, using whatever ClQty and ClValue then hold.
                Try
                    InQty(mon) += Num(Inwards(idx).SelectSingleNode("DSPVCHINQTY").InnerText)
                    InValue(mon) += Num(Inwards(idx).SelectSingleNode("DSPVCHINAMT").InnerText)
                    OutQty(mon) += Num(Outwards(idx).SelectSingleNode("DSPVCHOUTQTY").InnerText)
                    OutValue(mon) += Num(Outwards(idx).SelectSingleNode("DSPVCHNETTOUTAMT").InnerText)
                    ' The closing is the voucher's running balance, so it is overwritten, not
                    ' summed; each month ends with its last voucher's closing.
                    ClQty = Num(Closings(idx).SelectSingleNode("DSPVCHCLQTY").InnerText)
                    ClValue = Num(Closings(idx).SelectSingleNode("DSPVCHCLAMT").InnerText)
                Catch ex As Exception
                End Try
                MonClQty(mon) = ClQty : MonClValue(mon) = ClValue
                LastMonth = mon
            Next
            ' Months after the last voucher's month keep the final closing; with no vouchers at
            ' all, all twelve months show the opening.
            For k As Integer = LastMonth + 1 To 11
                MonClQty(k) = ClQty : MonClValue(k) = ClValue
            Next

            ' Quantity, rate (value / quantity) and value for inwards, outwards and closing; blank
            ' where nothing moved.
            Dim AddRow = Sub(Particulars As String, Values() As Double)
                             ' Values holds three quantity/value pairs (inwards, outwards,
                             ' closing). Pair b fills cells 1+3b to 3+3b, so outwards (b=1) goes
                             ' to cells 4, 5 and 6; cell 0 holds the label.
                             DGV_ExtractMonthly.Rows.Add()
                             Dim r As DataGridViewRow = DGV_ExtractMonthly.Rows(DGV_ExtractMonthly.RowCount - 1)
                             r.Cells(0).Value = Particulars
                             For b As Integer = 0 To 2
                                 Dim q As Double = Values(b * 2), v As Double = Values(b * 2 + 1)
                                 If q = 0 And v = 0 Then Continue For
                                 r.Cells(1 + b * 3).Value = QtyText(q)
                                 ' A rate is shown only for a nonzero quantity: a value of 1000
                                 ' over 4 units gives "250.00". A value with zero quantity shows
                                 ' "0" plus the unit and the value, but no rate.
                                 If q <> 0 Then r.Cells(2 + b * 3).Value = Strings.Format(v / q, "0.00")
                                 r.Cells(3 + b * 3).Value = Strings.Format(v, "0.00")
                             Next
                         End Sub
            ' The opening row fills only the closing block.
            AddRow("Opening Balance", {0, 0, 0, 0, Num(OB_Qty), Num(OB_Value)})
            For k As Integer = 0 To 11
                Dim MonDate As Date = FromDate.AddMonths(k)
                ' Labels read like "April 2023"; with the opening row the grid has 13 rows.
                AddRow(MonthName(MonDate.Month) & " " & MonDate.Year, {InQty(k), InValue(k), OutQty(k), OutValue(k), MonClQty(k), MonClValue(k)})
            Next

            '*************** NEW SHEET AFTER THE ACTIVE ONE, HEADERS FROM THE GRID *****************
            GlobalVariable1.GFName = "Inv_ExtractMonthly"
            ' The new sheet becomes active and receives every write that follows.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            For col As Integer = 0 To DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col + 1) = DGV_ExtractMonthly.Columns(col).HeaderText.ToString()
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
            ' Header text is left out of the copy because the headers are already written in row
            ' 1.
            DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_ExtractMonthly.SelectAll()
            Dim result As String = TryCast(DGV_ExtractMonthly.GetClipboardContent().GetData(System.Windows.Forms.DataFormats.UnicodeText), String)
            System.Windows.Forms.Clipboard.SetText(result, System.Windows.Forms.TextDataFormat.UnicodeText)
            ' The paste range starts at A2 and spans the grid's columns, ending at row RowCount+1
            ' because row 1 holds the header.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & ConvertToLetter(DGV_ExtractMonthly.ColumnCount) & (DGV_ExtractMonthly.RowCount + 1)).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            System.Windows.Forms.Clipboard.Clear()

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:J").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            For Each ColPair As String In {"C:D", "F:G", "I:J"}
                ' Rate and value columns get the Comma style; quantity columns B, E and H stay
                ' text with the unit.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(ColPair).Style = "Comma"
            Next
            ' Outwards (E:G) goes before Inwards (B:D) so the letters still hold.
            If Chk_Outwards.Checked = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:G").Delete()
            End If
            If Chk_Inwards.Checked = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").Delete()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

            Dim ItemSheetName As String = Selected_Item
            Try
                ItemSheetName = GlobalVariable1.REMOVEALPHANUMERIC(ItemSheetName)
                ' Excel allows sheet names of at most 31 characters; longer names are cut to their
                ' first 25.
                If ItemSheetName.Length > 31 Then ItemSheetName = ItemSheetName.Substring(0, 25)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ItemSheetName
            Catch ex As Exception
                ' If the name is rejected, for example as a duplicate, it is retried with "_" and
                ' the current second, such as "Widget_42". A failure there falls to the outer
                ' Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ItemSheetName & "_" & Now.Second
            End Try
            ' Recorded so CombineAllSheetIntoOne_EM copies this sheet into the combined sheet and
            ' then deletes it.
            Ary_SelectedWorkSheetNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Catch ex As Exception
            ' Any other error is shown, and screen updating and alerts are turned back on.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
