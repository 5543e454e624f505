' Builds a Profit and Loss export request, reads the XML reply and writes it to a new Excel
' worksheet as a formatted report. The request XML is placed in GlobalVariable1.RequestXML and the
' reply comes back from GlobalVariable1.Response_TallyRequest. The reply is then cleaned with text
' replacements, parsed into the DGV_Display grid, and moved to the sheet through the clipboard.
' After that, Excel formatting is applied. The Details and Summary radio buttons control both the
' request and how the reply is treated. A progress bar is started at the beginning and closed on
' every exit path.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports System.IO
Imports System.Net.Http
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Windows
Imports System.Text.RegularExpressions.Regex


Partial Public Class Frm_TallyBalanceSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All failures end in a message box or are ignored, and nothing is returned. Most steps sit in
    ''' their own empty Try blocks, so a failed step is skipped and the rest still run.
    ''' </summary>
    Public Sub GenereateProfitAndLoss()

        ' Rows are cleared first because every row of the grid is later pasted to the sheet, so
        ' leftovers from an earlier run would be exported as well.
        DGV_Display.Rows.Clear()

        Try

            ' Each Exit Sub below calls EndProgressBar before it leaves, so the bar is never left
            ' running.
            Call GlobalVariable1.STartProgressBar()

            ' If neither radio button is checked, DetailsOrSummary keeps whatever value it already
            ' holds.
            If Rb_Details.Checked = True Then
                DetailsOrSummary = "Yes"
            ElseIf Rb_Summary.Checked = True Then
                DetailsOrSummary = "No"
            End If

            'GET Response '
            Dim Response As String = Nothing

            ' The request is cleared first. If neither source radio button is checked, RequestXML
            ' stays Nothing when Response_TallyRequest is called.
            GlobalVariable1.RequestXML = Nothing

            Try

                ' The two requests are the same except that the custom one adds a date range. The
                ' gateway one sends no period variables.
                If Rb_TallyGateway_Vch.Checked = True Then

                    GlobalVariable1.RequestXML = "<ENVELOPE>" &
                        "<HEADER>" &
                            "<VERSION>1</VERSION>" &
                            "<TALLYREQUEST>Export</TALLYREQUEST>" &
                            "<TYPE>Data</TYPE>" &
                            "<ID>Profit and Loss</ID>" &
                        "</HEADER>" &
                        "<BODY>" &
                        "<DESC>" &
                          "<STATICVARIABLES>" &
                          "<EXPLODEFLAG>" & DetailsOrSummary & "</EXPLODEFLAG>" &
                              "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                  "</STATICVARIABLES>" &
                        "</DESC>" &
                        "</BODY>" &
                   "</ENVELOPE>"

                ElseIf Rb_Custom_Vch.Checked = True Then

                    ' Each date is written as day/month/year with no leading zeros and wrapped in
                    ' literal double-quote characters inside the element. For example, day 5 of
                    ' month 4 becomes "5/4/" followed by the year, all inside quotes.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" &
                        "<HEADER>" &
                            "<VERSION>1</VERSION>" &
                            "<TALLYREQUEST>Export</TALLYREQUEST>" &
                            "<TYPE>Data</TYPE>" &
                            "<ID>Profit and Loss</ID>" &
                        "</HEADER>" &
                        "<BODY>" &
                        "<DESC>" &
                          "<STATICVARIABLES>" &
                          "<EXPLODEFLAG>" & DetailsOrSummary & "</EXPLODEFLAG>" &
                              "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                        "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate_Vch.Value.Day & "/" & Dtp_StartDate_Vch.Value.Month & "/" & Dtp_StartDate_Vch.Value.Year & Chr(34) & "</SVFROMDATE>" &
                                        "<SVTODATE TYPE = " & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate_Vch.Value.Day & "/" & Dtp_EndDate_Vch.Value.Month & "/" & Dtp_EndDate_Vch.Value.Year & Chr(34) & "</SVTODATE>" &
                                  "</STATICVARIABLES>" &
                        "</DESC>" &
                        "</BODY>" &
                   "</ENVELOPE>"

                End If

                Response = Nothing

                ' Any exception here, including a connection failure, goes to the Catch below,
                ' which reports a connection error and leaves.
                Response = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Every literal question mark is removed, in markup and values alike. If
                    ' Response is Nothing, the exception is swallowed and Response stays Nothing.
                    Response = Response.Replace("?", "")

                Catch ex As Exception

                End Try

                Try
                    ' The return value is not used, and Response is not passed in, so this call
                    ' does not change Response here.
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try


            Catch ex As Exception
                ' ScreenUpdating is turned back on here, but Me.Close at the end is never reached,
                ' so the form stays open.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' The parser below only looks for DSPACCNAME, PLAMT and PLSUBAMT. In Details mode, the
            ' BS-named elements are renamed so those lookups find them.
            If Rb_Details.Checked = True Then

                Try
                    Dim input As String = Response
                    ' Only the BSNAME tags are removed, not their content. Any elements inside
                    ' BSNAME therefore become direct children of its parent, where SelectNodes on
                    ' the ENVELOPE node can reach them.
                    Dim pattern As String = "<BSNAME>"
                    Dim replacement As String = ""
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)

                    Response = result

                Catch ex As Exception

                End Try

                Try
                    Dim input As String = Response
                    Dim pattern As String = "</BSNAME>"
                    Dim replacement As String = ""
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)

                    Response = result

                Catch ex As Exception

                End Try

                ' These patterns hold no regex metacharacters, so each replacement is a plain
                ' literal swap of every occurrence.
                Try
                    Dim input As String = Response
                    Dim pattern As String = "<BSAMT>"
                    Dim replacement As String = "<PLAMT>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)

                    Response = result

                Catch ex As Exception

                End Try

                Try
                    Dim input As String = Response
                    Dim pattern As String = "</BSAMT>"
                    Dim replacement As String = "</PLAMT>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)

                    Response = result

                Catch ex As Exception

                End Try

                Try
                    Dim input As String = Response
                    Dim pattern As String = "<BSSUBAMT>"
                    Dim replacement As String = "<PLSUBAMT>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)

                    Response = result

                Catch ex As Exception

                End Try

                Try
                    Dim input As String = Response
                    Dim pattern As String = "</BSSUBAMT>"
                    Dim replacement As String = "</PLSUBAMT>"
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)

                    Response = result

                Catch ex As Exception

                End Try

            End If

            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB, comparing a string to Nothing with = is also True for an empty string. So a
            ' null or empty reply ends the method quietly, with no message and without closing the
            ' form.
            If Response = Nothing Then
                Call GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = Response
                ' The CRLF pair comes first in the alternation, so it is removed as one match.
                ' Lone LF and CR entities and &quot; are then removed too, which strips those
                ' characters from every text value before parsing.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)

                Response = result

            Catch ex As Exception

            End Try

            Try
                Dim document As New XmlDocument

                Try
                    'LOAD XML
                    document.Load(New StringReader(Response))
                Catch ex As Exception
                    ' If the cleaned string does not parse, GetNewXMLFile is given the response
                    ' and the document is read from test_Db.XML instead. That file is deleted near
                    ' the end of the method. If this load fails, the outer Catch shows the error
                    ' and exits.
                    GetNewXMLFile(Response)
                    document.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                'GROUP TABLE
                Dim nodes_Groups As XmlNodeList = document.DocumentElement.SelectNodes("/ENVELOPE")

                'DECLARE GROUP COLHEADERS
                Dim ledDisPLNAME As String = Nothing
                Dim ledParent As String = Nothing
                Dim ledParentprimary As String = Nothing
                Dim ledCurYearBAL As String = Nothing

                For Each node_Nodes As XmlNode In nodes_Groups

                    'GET GROUP COLDETAILS
                    Dim LvlCount As Integer = 0

                    ' Names and amounts are read as two separate sibling lists under ENVELOPE and
                    ' are matched by position. The index of a DSPACCNAME node is counted in
                    ' LvlCount.
                    Dim NodeGn As XmlNodeList = node_Nodes.SelectNodes("DSPACCNAME")

                    For Each NodeTnx As XmlNode In NodeGn

                        'GROUP NAME
                        ledDisPLNAME = Nothing
                        Try
                            ' If a value is missing, the exception is swallowed and the cell
                            ' is left blank.
                            ledDisPLNAME = NodeTnx.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try

                        ' LvlCount2 counts PLAMT nodes and restarts at zero for each name, so
                        ' every name scans the amount list from the start.
                        Dim LvlCount2 As Integer = 0

                        'VOUCHER NODE
                        Try
                            ' The whole amount list is fetched again for every name, so the work
                            ' grows with names times amounts.
                            Dim node_Node As XmlNodeList = node_Nodes.SelectNodes("PLAMT")

                            'SELECT EACH VOUCHER
                            For Each VchNodeGn As XmlNode In node_Node

                                ' PLAMT nodes are skipped until their position equals the name's
                                ' position. For example, for the third name (LvlCount 2), the
                                ' first two amounts push LvlCount2 from 0 to 2 and are skipped.
                                ' The third amount becomes a row. LvlCount2 then reaches 3, so all
                                ' later amounts are skipped. A name with no amount at its position
                                ' gets no row.
                                If LvlCount <> LvlCount2 Then
                                    LvlCount2 = LvlCount2 + 1
                                    Continue For
                                End If

                                'CURRENT YEAR CLOSING BAL
                                ledCurYearBAL = Nothing
                                Try
                                    ' A missing child makes SelectSingleNode return Nothing, and
                                    ' InnerText then throws. The value stays Nothing and the cell
                                    ' is left blank.
                                    ledCurYearBAL = VchNodeGn.SelectSingleNode("BSMAINAMT").InnerText
                                Catch ex As Exception

                                End Try

                                'LEDGER PARENT
                                ledParentprimary = Nothing
                                Try
                                    ' Despite the variable's name, this holds the PLSUBAMT amount,
                                    ' which goes to the second column.
                                    ledParentprimary = VchNodeGn.SelectSingleNode("PLSUBAMT").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Columns are filled as follows: the display name in the
                                    ' first, the PLSUBAMT value in the second, and the BSMAINAMT
                                    ' value in the third. The Details-mode formatting later tests
                                    ' the third column.
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ledDisPLNAME
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledParentprimary
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = ledCurYearBAL
                                Catch ex As Exception

                                End Try

                                LvlCount2 = LvlCount2 + 1

                            Next

                        Catch ex As Exception

                        End Try

                        ' This is incremented even when a name produced no row, so names and
                        ' amounts stay aligned by position.
                        LvlCount = LvlCount + 1

                    Next

                Next

            Catch ex As Exception
                ' Any parse or XPath failure ends here with the raw exception message and leaves
                ' the form open.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            ' Reaching this point with no rows means the reply parsed but held no matching name
            ' and amount pairs.
            If DGV_Display.RowCount = 0 Then
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            'CREATE NEW WORKSHEET

            Dim newWS As Object
            ' The sheet is added after the sheet that is currently active, and it becomes the
            ' active sheet. Every ActiveSheet reference below therefore works on this new sheet.
            newWS = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim sheetname As String = Nothing

            If Rb_Details.Checked = True Then
                sheetname = "PnL_Details"
            ElseIf Rb_Summary.Checked = True Then
                sheetname = "PnL_Summary"
            End If

            ' If ListOfSheetNames fails, or sheetname is Nothing because neither mode button is
            ' checked, the error is swallowed and the sheet keeps Excel's default name.
            Try
                Dim strssname As String = GlobalVariable1.ListOfSheetNames(sheetname)

                Globals.ThisAddIn.Application.ActiveSheet.Name = strssname
            Catch ex As Exception

            End Try

            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 receives the grid's column header texts, one column per grid column.
            Dim GVAriable As Integer = 0
            For GVAriable = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, GVAriable + 1) = DGV_Display.Columns(GVAriable).HeaderText.ToString
            Next

            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A1").EntireRow.Font.Bold = True
            End With

            ' Headers are already in row 1, so the copied block leaves them out and holds data
            ' only.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            DGV_Display.SelectAll()
            Dim s As String
            ' The grid content comes out as tab-separated Unicode text. Excel splits it into cells
            ' when it is pasted onto a multi-cell range.
            s = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

            Clipboard.SetText(s, TextDataFormat.UnicodeText)

            With Globals.ThisAddIn.Application.ActiveSheet
                ' The target range covers exactly the grid. For example, 3 columns and 10 rows
                ' give "A2:C11". The extra 1 allows for the header row.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1).Select
                .Paste
            End With

            ' The user's clipboard was overwritten above and is emptied here, not restored.
            Clipboard.Clear()

            Call releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' After autofit, any column wider than 80 is capped at 80 and set to wrap text. The
            ' loop visits each used column in turn.
            For adjustgroup = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, adjustgroup + 1).entirecolumn.select()

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, adjustgroup + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, adjustgroup + 1).select()

            Next

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' The two amount columns, B and C, are right-aligned, and column A is
                ' left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try

                ' Only the three header cells in A1:C1 are centred and given this fill. The whole
                ' sheet is then autofitted again because the header formatting can change the
                ' widths.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:C1").Select()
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

                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlBoth
                    .PatternColorIndex = Excel.Constants.xlAutomatic
                    .Color = 65535
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With

                Globals.ThisAddIn.Application.Cells.Select()
                Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try

            ' This turns on AutoFilter for the region around A1. The Details-mode block below then
            ' applies criteria to it.
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try

            ' The header is in row 1, so the used row count equals the last data row. For example,
            ' a header plus 10 data rows gives 11.
            Dim RowVal As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Try
                Globals.ThisAddIn.Application.ActiveSheet.columns("B:C").select()

                ' Both amount columns get the Comma number style before any rows are moved below.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                If Rb_Details.Checked = True Then
                    'HighLight group row

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":A" & RowVal & "").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        ' This filter shows only rows with a value in column C, the BSMAINAMT
                        ' column, and their names in column A are made bold. SpecialCells throws
                        ' when no cells are visible, and the inner Try skips that case.
                        .Range("$A$1:$C$" & RowVal & "").AutoFilter(Field:=3, Criteria1:="<>")

                        Try
                            .Range("A2" & ":A" & RowVal & "").SpecialCells(Excel.XlCellType.xlCellTypeVisible).Select()
                            With Globals.ThisAddIn.Application.Selection.Font
                                .Bold = True

                            End With
                        Catch ex As Exception

                        End Try

                    End With

                    ' ShowAllData clears the first filter's criteria before the opposite filter is
                    ' applied.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                    With Globals.ThisAddIn.Application.ActiveSheet
                        ' The "=" criterion shows rows where column C is blank. Their names get
                        ' two indent steps, which sets them apart from the bold rows.
                        .Range("$A$1:$C$" & RowVal & "").AutoFilter(Field:=3, Criteria1:="=")
                        'INDENT
                        Try
                            .Range("A2" & ":A" & RowVal & "").SpecialCells(Excel.XlCellType.xlCellTypeVisible).Select()
                            Globals.ThisAddIn.Application.Selection.InsertIndent(1)
                            Globals.ThisAddIn.Application.Selection.InsertIndent(1)
                        Catch ex As Exception

                        End Try
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                End If

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' This replaces the column A header text written earlier from the grid.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Trading Account :"

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

                ' The search is case-insensitive, matches part of a cell's text, and starts after
                ' A1. If nothing matches, Find returns Nothing and Select throws. The Catch then
                ' skips all of the heading insertion below.
                Globals.ThisAddIn.Application.Selection.Find(What:="Indirect", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                    :=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:= _
                    Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                ' The address comes back in absolute form, such as $A$15. REMOVENUMERIC is applied
                ' to it, and the result is used below as a row number.
                Dim Intr_IndirectAddPP As String = Globals.ThisAddIn.Application.Selection.Address
                Intr_IndirectAddPP = GlobalVariable1.REMOVENUMERIC(Intr_IndirectAddPP)

                Globals.ThisAddIn.Application.ActiveSheet.Rows("" & Intr_IndirectAddPP & ":" & Intr_IndirectAddPP & "").Select()
                ' A blank row is inserted above the found row, pushing it down. For example, if
                ' the match is in row 15, it moves to row 16 and row 15 becomes empty.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Copying A1 carries its header formatting into the new row. The text is then
                ' overwritten so it works as a second section heading.
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Intr_IndirectAddPP & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Income Statement :"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try

            Call GlobalVariable1.EndProgressBar()

            Try
                ' The fallback file is removed whether or not it was used, and a failed delete is
                ' ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception
            ' EndProgressBar is called twice in this Catch. Unlike the earlier exits, this path
            ' falls through to Me.Close.
            Call GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Call GlobalVariable1.EndProgressBar()
        End Try

        ' This is reached after success and after the outer Catch, but not after any of the Exit
        ' Sub paths above.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

End Class
