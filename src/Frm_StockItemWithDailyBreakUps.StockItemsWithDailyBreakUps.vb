' Fetches a daily stock-movement breakdown for one selected stock item from a remote XML export
' service and writes it to a new Excel worksheet. StockItemsWithDailyBreakUps builds an export
' request, either with no dates or with a from and to date taken from the form. It stores the
' request in the form-level RequestXML field and calls Response_TallyRequest for the reply. The
' reply is cleaned and parsed into seven parallel lists, then laid out as rows in
' DGV_ExtractMonthly, which serves as a staging grid. The grid is copied through the clipboard
' into a sheet named after the item, then formatted and optionally filtered to negative closing
' amounts.
Imports System
Imports System.Data
Imports System.Management
Imports System.Xml
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Frm_StockItemWithDailyBreakUps
    Inherits System.Windows.Forms.Form
#Region "Stock Item With Daily Break Up"
    ''' <summary>
    ''' Runs the whole export in one pass. The grid is cleared first so rows from an earlier item
    ''' never mix with this item's rows, and every early exit below ends the progress bar before
    ''' leaving.
    ''' </summary>
    Private Sub StockItemsWithDailyBreakUps()
        ' Screen redraws and Excel prompts are switched off while sheets are added and formatted;
        ' the error handlers further down turn screen updating back on before showing their
        ' messages.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Me.DGV_ExtractMonthly.Rows.Clear()
        Try
            StartProgressBar()
            Dim TallyResponse As String = Nothing
            RequestXML = Nothing
            Dim CheckVouNo As String = "YES"
            Dim CheckLees As String = "YES"
            Try
                ' Only one of the two radio buttons selects a request body; if neither is checked,
                ' RequestXML stays Nothing. This first body sends no from or to date, only the
                ' item name and the daily periodicity flags.
                If Rb_Inv_ActiveFinYr_New.Checked = True Then
                    ' SecurityElement.Escape turns &, <, >, double quotes and apostrophes in the
                    ' item name into entities, so an item name containing them still yields
                    ' well-formed request XML.
                    RequestXML = "<ENVELOPE>" & _
                      "<HEADER>" & _
                      "<TALLYREQUEST>Export Data</TALLYREQUEST>" & _
                      "</HEADER>" & _
                      "<BODY>" & _
                      "<EXPORTDATA>" & _
                      "<REQUESTDESC>" & _
                      "<STATICVARIABLES>" & _
                      "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                      "<DSPSHOWOPENING>No</DSPSHOWOPENING>" & _
                      "<DSPSHOWINWARDS>Yes</DSPSHOWINWARDS>" & _
                      "<DSPSHOWOUTWARDS>Yes</DSPSHOWOUTWARDS>" & _
                      "<SVPERIODICITY>Daily</SVPERIODICITY>" & _
                      "<DSPSHOWDAILY>Yes</DSPSHOWDAILY>" & _
                      "<STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</STOCKITEMNAME>" & _
                      "</STATICVARIABLES>" & _
                      "<REPORTNAME>Item Daily</REPORTNAME>" & _
                      "</REQUESTDESC>" & _
                      "</EXPORTDATA>" & _
                      "</BODY>" & _
                      "</ENVELOPE>"
                ElseIf Rb_Inv_CustomYr_New.Checked = True Then
                    ' Dates are written as day/month/year without zero padding and wrapped in
                    ' literal double quotes inside the element; day 5 and month 4, for example,
                    ' give "5/4/" followed by the four-digit year.
                    RequestXML = "<ENVELOPE>" & _
                          "<HEADER>" & _
                          "<TALLYREQUEST>Export Data</TALLYREQUEST>" & _
                         "</HEADER>" & _
                         "<BODY>" & _
                         "<EXPORTDATA>" & _
                                "<REQUESTDESC>" & _
                                        "<STATICVARIABLES>" & _
                                               "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                              "<DSPSHOWOPENING>No</DSPSHOWOPENING>" & _
                                              "<DSPSHOWINWARDS>Yes</DSPSHOWINWARDS>" & _
                                              "<DSPSHOWOUTWARDS>Yes</DSPSHOWOUTWARDS>" & _
                                              "<SVPERIODICITY>Daily</SVPERIODICITY>" & _
                                              "<DSPSHOWDAILY>Yes</DSPSHOWDAILY>" & _
                                              "<SVFROMDATE TYPE=""Date"">""" & Me.Dtp_StartDate_Inv_New.Value.Day & "/" & Me.Dtp_StartDate_Inv_New.Value.Month & "/" & Me.Dtp_StartDate_Inv_New.Value.Year & """</SVFROMDATE>" & _
                                              "<SVTODATE TYPE=""Date"">""" & Me.Dtp_EndDate_Inv_New.Value.Day & "/" & Me.Dtp_EndDate_Inv_New.Value.Month & "/" & Me.Dtp_EndDate_Inv_New.Value.Year & """</SVTODATE>" & _
                                              "<STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</STOCKITEMNAME>" & _
                                        "</STATICVARIABLES>" & _
                                                  "<REPORTNAME>Item Daily</REPORTNAME>" & _
                                    "</REQUESTDESC>" & _
                            "</EXPORTDATA>" & _
                          "</BODY>" & _
                        "</ENVELOPE>"
                End If
                ' RequestXML is a form-level field rather than an argument; Response_TallyRequest
                ' takes no parameters, and its return value is the text that everything below
                ' parses.
                TallyResponse = Nothing
                TallyResponse = Response_TallyRequest()
                ' Question marks are stripped from the reply. A Nothing reply makes Replace throw;
                ' that error is swallowed here, and the Nothing check further down ends the run
                ' instead.
                Try
                    TallyResponse = TallyResponse.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Only a failure while building the request or getting the reply reaches this
                ' handler; it restores screen updating and shows the connection error before
                ' leaving.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic, comparing a String with = Nothing is also true for an empty string,
            ' so both a missing and an empty reply end the run with no message and no sheet.
            If TallyResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim originalString As String = TallyResponse
                ' Encoded CR/LF pairs, lone CR or LF, and &quot; entities are removed before
                ' parsing, so line breaks and double quotes inside values never reach the grid.
                ' The CR/LF pair is listed first so it is removed as one match.
                Dim rex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim newString As String = rex.Replace(originalString, "")
                TallyResponse = newString
            Catch ex As Exception
            End Try

            ' Each list collects one field across all days in document order. Position i in every
            ' list is taken to belong to the same day, so the lists are read in parallel when grid
            ' rows are built.
            Dim Dspperiod As String = ""
            Dim Dspperiodlist As New ArrayList
            Dim Dspinqty As String = ""
            Dim Dspinqtylist As New ArrayList
            Dim dspdramta As String = ""
            Dim dspdramtalist As New ArrayList
            Dim DspOutQty As String = ""
            Dim DspOutQtylist As New ArrayList
            Dim DspNetTcramta As String = ""
            Dim DspNetTcramtalist As New ArrayList
            Dim Dspclqty As String = ""
            Dim Dspclqtylist As New ArrayList
            Dim DspClamta As String = ""
            Dim DspClamtalist As New ArrayList
            Try
                Dim doc As XmlDocument = New XmlDocument()
                ' Clearing the resolver keeps the parser from fetching any external DTD or entity
                ' that the reply might reference.
                doc.XmlResolver = Nothing
                ' If the cleaned text cannot be parsed, GetNewXMLFile is given the text, and the
                ' document is then loaded from test_Db.XML under pfFolderPath instead; that same
                ' file is deleted once the sheet has been built.
                Try
                    doc.Load(New StringReader(TallyResponse))
                Catch ex As Exception
                    GetNewXMLFile(TallyResponse)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' The absolute path matches only a root element named ENVELOPE, so this loop runs
                ' once or not at all; a reply with another root gives no rows and leads to the
                ' no-records sheet.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node As XmlNode In nodes
                    ' DSPPERIOD nodes set the number of rows. The six other paths are read
                    ' relative to ENVELOPE and are expected to occur once per period, in the same
                    ' order as the periods.
                    Dim childnodes As XmlNodeList = node.SelectNodes("DSPPERIOD")
                    For Each chilnode As XmlNode In childnodes
                        Try
                            Dspperiod = chilnode.InnerText
                            Dspperiodlist.Add(Dspperiod)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim DSPSTKIN As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKIN/DSPINQTY")
                    For Each dspstkinchildnode As XmlNode In DSPSTKIN
                        Try
                            Dspinqty = dspstkinchildnode.InnerText
                            Dspinqtylist.Add(Dspinqty)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim dspdramtaNEW As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKIN/DSPDRAMTA")
                    For Each dspdramtanewchildnode As XmlNode In dspdramtaNEW
                        Try
                            dspdramta = dspdramtanewchildnode.InnerText
                            dspdramtalist.Add(dspdramta)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim DspOutQtyNEW As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKOUT/DSPOUTQTY")
                    For Each DspOutQtychildnode As XmlNode In DspOutQtyNEW
                        Try
                            DspOutQty = DspOutQtychildnode.InnerText
                            DspOutQtylist.Add(DspOutQty)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim DspNetTcramtaNEW As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKOUT/DSPNETTCRAMTA")
                    For Each DspNetTcramtachildnode As XmlNode In DspNetTcramtaNEW
                        Try
                            DspNetTcramta = DspNetTcramtachildnode.InnerText
                            DspNetTcramtalist.Add(DspNetTcramta)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim Dspclqtynew As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKCL/DSPCLQTY")
                    For Each dspclqtychildnode As XmlNode In Dspclqtynew
                        Try
                            Dspclqty = dspclqtychildnode.InnerText
                            Dspclqtylist.Add(Dspclqty)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim DspClamtaNEW As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKCL/DSPCLAMTA")
                    For Each DspClamtachildnode As XmlNode In DspClamtaNEW
                        Try
                            DspClamta = DspClamtachildnode.InnerText
                            DspClamtalist.Add(DspClamta)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim TestDate As String = Nothing
                    Dim TestDate1 As String = Nothing
                    ' The row count follows the period count. When another list is shorter,
                    ' indexing it throws and the per-cell handler leaves just that cell empty: 10
                    ' periods with 9 closing quantities, for example, give a last row whose column
                    ' F is blank.
                    For i As Integer = 0 To childnodes.Count - 1

                        ' Each cell below addresses the row at RowCount - 1, taken as the row just
                        ' added, and fills column i of the grid in the order period, in quantity,
                        ' in amount, out quantity, out amount, closing quantity, closing amount.
                        Me.DGV_ExtractMonthly.Rows.Add()
                        Try
                            Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(0).Value = Dspperiodlist(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(1).Value = Dspinqtylist(i)
                        Catch ex As Exception
                        End Try
                        ' Amounts have their sign flipped. Text containing a minus loses every
                        ' minus sign, and non-blank text without one gains a leading minus, so
                        ' -1,250.00 becomes 1,250.00 and 480.00 becomes -480.00; blank text leaves
                        ' the cell empty. Columns 4 and 6 follow the same rule.
                        Try
                            Dim str As String = dspdramtalist(i).ToString
                            If str.Contains("-") Then
                                Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = str.Replace("-", "")
                            ElseIf str.Trim() <> "" Then
                                Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(2).Value = "-" & str
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(3).Value = DspOutQtylist(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dim str As String = DspNetTcramtalist(i).ToString
                            If str.Contains("-") Then
                                Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(4).Value = str.Replace("-", "")
                            ElseIf str.Trim() <> "" Then
                                Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(4).Value = "-" & str
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(5).Value = Dspclqtylist(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dim str As String = DspClamtalist(i).ToString
                            If str.Contains("-") Then
                                Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = str.Replace("-", "")
                            ElseIf str.Trim() <> "" Then
                                Me.DGV_ExtractMonthly.Rows(Me.DGV_ExtractMonthly.RowCount - 1).Cells(6).Value = "-" & str
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                ' Any parse or grid error ends the run here with its message, before any worksheet
                ' has been added.
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim IndexName As String = Nothing
            GFName = "StockItemWithDailyBreakUps"
            ' With no rows, a sheet is still added so the run leaves a visible result: it takes
            ' the item's name and shows a bold No Records Found in A1.
            If Me.DGV_ExtractMonthly.RowCount = 0 Then
                EndProgressBar()
                ' Worksheets.Add with After places the new sheet right after the current one and
                ' makes it active, so every later ActiveSheet call refers to this new sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim WorkSheetName As String = Selected_Item
                Try
                    ' Excel limits sheet names to 31 characters, and longer names are cut to their
                    ' first 25. If the assignment still fails, for instance because a sheet of
                    ' that name exists, the handler appends an underscore and the current second,
                    ' giving a name such as Item_42.
                    WorkSheetName = REMOVEALPHANUMERIC(WorkSheetName)
                    If WorkSheetName.Length > 31 Then
                        WorkSheetName = WorkSheetName.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName
                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Strings.Left(WorkSheetName, 25) & "_" & Now().Second
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim WorkSheetName1 As String = Selected_Item
            Try
                ' The sheet is named by the same rules as the empty-result sheet above.
                WorkSheetName1 = REMOVEALPHANUMERIC(WorkSheetName1)
                If WorkSheetName1.Length > 31 Then
                    WorkSheetName1 = WorkSheetName1.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName1
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName1
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = Strings.Left(WorkSheetName1, 25) & "_" & Now().Second
            End Try
            IndexName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 receives the grid's column header texts, one per column starting at A; the
            ' data goes in from row 2.
            For Col As Integer = 0 To Me.DGV_ExtractMonthly.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = Me.DGV_ExtractMonthly.Columns.Item(Col).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Copying without header text keeps the clipboard block to data only, since the
                ' headers already sit in row 1. GetClipboardContent returns the selected cells as
                ' tab-separated Unicode text, which Excel splits into columns on paste.
                Me.DGV_ExtractMonthly.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.DGV_ExtractMonthly.SelectAll()
                Dim s As String = TryCast(Me.DGV_ExtractMonthly.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                ' The target range starts at A2 and ends at the last grid column on row RowCount +
                ' 1, because row 1 holds headers; 30 grid rows, for example, fill rows 2 to 31.
                .Range("A2:" & ConvertToLetter(Me.DGV_ExtractMonthly.ColumnCount) & Me.DGV_ExtractMonthly.RowCount + 1 & "", misValue).Select()
                .Paste()
                ' Clearing afterwards leaves none of the copied grid text on the clipboard.
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling down the daily rows.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' After autofit, any used column wider than 80 is capped at 80 and set to wrap, so
            ' long period or item text doesn't stretch a column across the screen.
            For i As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            ' Columns C, E and G hold the amounts read from the DSPSTKIN, DSPSTKOUT and DSPSTKCL
            ' groups and get the Comma style, right-aligned; B, D and F hold the matching
            ' quantities and are kept left-aligned.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' The header row is centred again after the column-wide alignments above, which
                ' would otherwise also apply to row 1 in those columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            EndProgressBar()
            'FOR Existing xml
            Try
                ' The fallback file used for unparsable replies is removed here whenever it
                ' exists, so a later run parses its own reply rather than a stale file.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' The #DIV/0! text is removed only where it is the whole content of a cell, across
                ' every cell of the active sheet.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            Try
                ' If the first two cells of rows 2 and 3 are all empty, the paste is treated as
                ' having produced no data: the full sheet grid, A1 through XFD1048576, is cleared
                ' and replaced by No Records Found.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' AutoFilter on a selection of A1 adds filter buttons to the contiguous block
                ' around it, which here is the header row plus the pasted daily rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' Field 7 is column G, the closing amount after its sign was flipped above, so
                ' this filter keeps rows whose value in G is below zero. The range ends at the
                ' used-row count, which covers header and data because the data starts in row 1.
                If Chk_NegativeClsBalance.Checked = True Then
                    Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & lastRow & "").AutoFilter(Field:=7, Criteria1:="<0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Errors not handled by the inner blocks end the progress bar without any message; the
            ' call after the Try ends it again on every path that reaches it.
            EndProgressBar()
        End Try
        EndProgressBar()
    End Sub
#End Region
End Class
