' Fetches a day-by-day inward, outward and closing breakdown for one stock item as XML, loads it
' into DGV_StockItem_Extract, then copies that grid onto a new Excel worksheet and formats it.
' Control runs in order: build RequestXML from the period radio buttons, date pickers and
' Selected_Item; get the reply from Response_TallyRequest; strip unwanted characters; parse it;
' fill the grid; paste the grid into a sheet added after the active one. Parsing falls back to a
' test_Db.XML file under GlobalVariable1.pfFolderPath, and that file is deleted after a successful
' export. Later steps act on whatever sheet is active, so the new sheet must stay active
' throughout.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_DailyBreakup
    Inherits Form

    ''' <summary>
    ''' Runs the whole extract for the item in Selected_Item. The early exits return from inside the
    ''' outer Try and stop the progress bar themselves, because the EndProgressBar call after the
    ''' Try is skipped by Exit Sub.
    ''' </summary>
    Private Sub StockItemsWithDailyBreakUps()

        ' Screen updating is switched off so the many Select calls below do not redraw the
        ' workbook each time. Alerts are switched off so Excel does not stop for prompts during
        ' renames and replaces.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid must start empty because its RowCount later decides both the "No Records Found"
        ' path and the size of the paste range.
        DGV_StockItem_Extract.Rows.Clear()

        Try
            STartProgressBar()

#Region "Variables"
            Dim TReply As String = Nothing
            ' RequestXML is reset so that, if neither period option is checked, no request text
            ' from an earlier run remains in it.
            RequestXML = Nothing
            Dim chk1 = "YES"
            Dim chk2 = "YES"
#End Region


#Region "Tally Connection"
            Try
                ' The active-year request sends no SVFROMDATE or SVTODATE, while the custom-year
                ' request adds both from the date pickers. The item name goes through
                ' SecurityElement.Escape so characters such as & or < in the name cannot break the
                ' envelope.
                If Rb_Inv_ActiveFinYr_New.Checked = True Then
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
                    ' Each date is written as day/month/year without leading zeros and wrapped in
                    ' literal double quotes inside the element. For example, day 5 of month 4 is
                    ' written as 5/4/ followed by the year.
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
                         "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Inv_New.Value.Day & "/" & Dtp_StartDate_Inv_New.Value.Month & "/" & Dtp_StartDate_Inv_New.Value.Year & """</SVFROMDATE>" & _
                         "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Inv_New.Value.Day & "/" & Dtp_EndDate_Inv_New.Value.Month & "/" & Dtp_EndDate_Inv_New.Value.Year & """</SVTODATE>" & _
                            "<STOCKITEMNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</STOCKITEMNAME>" & _
                            "</STATICVARIABLES>" & _
                            "<REPORTNAME>Item Daily</REPORTNAME>" & _
                        "</REQUESTDESC>" & _
                    "</EXPORTDATA>" & _
                "</BODY>" & _
            "</ENVELOPE>"
                End If

                TReply = Nothing
                ' Any exception raised while getting the reply falls to the catch below. That
                ' catch reports a connection error and leaves before any sheet is touched.
                TReply = Response_TallyRequest()
                Try
                    ' Every "?" in the reply is removed, including any inside item names or period
                    ' labels. The Try covers a reply of Nothing, where calling Replace would
                    ' throw.
                    TReply = TReply.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    ' HttpReplace is called here and again just after this block, and failures
                    ' from either call are ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Screen updating is turned back on before the message box so that the workbook
                ' repaints while the user reads the error.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' A VB string compared with Nothing is also equal when it is empty, so both a missing
            ' reply and a zero-length reply end the run here without creating a sheet.
            If TReply = Nothing Then
#Region "When Report yeilds 0 result"
                EndProgressBar()
                Exit Sub
#End Region
            End If


            'Remove Special Characters
            Try
                Dim input As String = TReply
                ' Encoded CR/LF pairs, lone CR or LF, and &quot; entities are removed before
                ' parsing. Quote marks therefore vanish from text such as period labels rather
                ' than being decoded.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                TReply = result
            Catch ex As Exception
            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it would make
                ' XmlDocument.Load reject the reply. It is replaced by a space.
                TReply = TReply.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try


                Dim xmlNode_STKITEM As XmlNodeList
                Dim doc As XmlDocument = New XmlDocument()
                Try
                    ' Parsing from the string is tried first. If that fails, the reply is passed
                    ' to GetNewXMLFile and the document is read from test_Db.XML instead. If that
                    ' second load also throws, the outer catch below shows the message and exits.
                    doc.Load(New StringReader(TReply))
                Catch ex As Exception
                    GetNewXMLFile(TReply)
                    doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim d As String = ""
                ' Seven parallel lists are filled: D1 holds periods, E1 inward quantities, F1
                ' inward amounts, G1 outward quantities, H1 outward amounts, i1 closing quantities
                ' and L1 closing amounts. Rows are later built by joining them on the same index,
                ' so the nth entry of each list is taken to belong to the nth period.
                Dim D1 As New ArrayList
                Dim E As String = ""
                Dim E1 As New ArrayList
                Dim F As String = ""
                Dim F1 As New ArrayList
                Dim G As String = ""
                Dim G1 As New ArrayList
                Dim H As String = ""
                Dim H1 As New ArrayList
                Dim i As String = ""
                Dim i1 As New ArrayList
                Dim L As String = ""
                Dim L1 As New ArrayList
                ' The absolute path "/ENVELOPE" matches only the root element. The outer loop
                ' therefore runs once when the root is ENVELOPE and not at all otherwise, which
                ' leaves the grid empty.
                xmlNode_STKITEM = doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node As XmlNode In xmlNode_STKITEM

                    ' This path and the DSPSTKINFO paths below are relative to ENVELOPE, so only
                    ' its direct children are read. Each list is filled in document order.
                    Dim xmlNodes_Period As XmlNodeList = node.SelectNodes("DSPPERIOD")
                    For Each node1 As XmlNode In xmlNodes_Period
                        Try

                            d = node1.InnerText
                            D1.Add(d)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xmlNodes_InQty As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKIN/DSPINQTY")
                    For Each node1 As XmlNode In xmlNodes_InQty
                        Try
                            E = node1.InnerText
                            E1.Add(E)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xmlNodes_InAmt As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKIN/DSPDRAMTA")
                    For Each node1 As XmlNode In xmlNodes_InAmt
                        Try
                            F = node1.InnerText
                            F1.Add(F)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xmlNodes_OutQty As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKOUT/DSPOUTQTY")
                    For Each node1 As XmlNode In xmlNodes_OutQty
                        Try
                            G = node1.InnerText
                            G1.Add(G)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim xmlNodes_OutAmt As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKOUT/DSPNETTCRAMTA")
                    For Each node1 As XmlNode In xmlNodes_OutAmt
                        Try
                            H = node1.InnerText
                            H1.Add(H)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim xmlNodes_ClQty As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKCL/DSPCLQTY")
                    For Each node1 As XmlNode In xmlNodes_ClQty
                        Try
                            i = node1.InnerText
                            i1.Add(i)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim xmlNodes_ClAmt As XmlNodeList = node.SelectNodes("DSPSTKINFO/DSPSTKCL/DSPCLAMTA")
                    For Each node1 As XmlNode In xmlNodes_ClAmt
                        Try
                            L = node1.InnerText
                            L1.Add(L)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim j As String = Nothing

                    Dim k As String = Nothing

                    ' The number of rows comes from the count of period nodes alone. If a value
                    ' list is shorter, reading past its end throws and the per-cell catch leaves
                    ' that cell blank. For example, with 3 periods and 2 inward quantities, row 3
                    ' has an empty column 1.
                    For n As Integer = 0 To xmlNodes_Period.Count - 1
                        DGV_StockItem_Extract.Rows.Add()
                        Try
                            DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(0).Value = D1(n)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(1).Value = E1(n)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Amounts have their sign inverted. An empty value stays empty, a
                            ' value containing "-" has every hyphen removed, and any other value
                            ' gets "-" in front. So "-1500.00" becomes "1500.00" and "1500.00"
                            ' becomes "-1500.00".
                            Dim RGX As String = F1(n).ToString
                            If RGX = "" Then
                                DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(2).Value = F1(n)
                            Else
                                If RGX.Contains("-") Then
                                    DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(2).Value = RGX.Replace("-", "")
                                Else
                                    DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(2).Value = "-" & RGX
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(3).Value = G1(n)
                        Catch ex As Exception

                        End Try
                        Try
                            ' The outward amount in column 4 gets the same sign inversion as the
                            ' inward amount.
                            Dim RGX As String = H1(n).ToString
                            If RGX = "" Then
                                DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(4).Value = H1(n)
                            Else
                                If RGX.Contains("-") Then
                                    DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(4).Value = RGX.Replace("-", "")
                                Else
                                    DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(4).Value = "-" & RGX
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(5).Value = i1(n)
                        Catch ex As Exception

                        End Try
                        Try
                            ' The closing amount in column 6 is inverted the same way, and the
                            ' negative-closing filter at the end acts on this inverted value.
                            Dim RGX As String = L1(n).ToString
                            If RGX = "" Then
                                DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(6).Value = L1(n)
                            Else
                                If RGX.Contains("-") Then
                                    DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(6).Value = RGX.Replace("-", "")
                                Else
                                    DGV_StockItem_Extract.Rows(DGV_StockItem_Extract.RowCount - 1).Cells(6).Value = "-" & RGX
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                ' This handler receives any failure while parsing or filling the grid, such as the
                ' fallback load throwing or a document with no root element.
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try

#End Region

            Dim Sheetname As String = Nothing
            GFName = "StockItemWithDailyBreakUps"

            ' With no rows, a sheet is still added and named after the item. It gets a bold "No
            ' Records Found" in A1, and the run returns before any of the formatting and clean-up
            ' below.
            If DGV_StockItem_Extract.RowCount = 0 Then
                EndProgressBar()
                ' Worksheets.Add with Before omitted and After set to the active sheet places the
                ' new sheet right after it. The new sheet becomes the active one, and the renaming
                ' lines rely on that.
                Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shtname = Selected_Item
                Try
                    shtname = REMOVEALPHANUMERIC(shtname)
                    ' Names longer than 31 characters, the Excel sheet-name limit, are cut to
                    ' their first 25 characters, while names of 31 or fewer are used whole. If the
                    ' rename throws, for example on a name already used in the workbook, the
                    ' fallback is the first 25 characters, "_" and the current second, such as
                    ' "Widget_42".
                    If shtname.Length > 31 Then
                        shtname = shtname.Substring(0, 25)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = shtname
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Name = shtname
                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Strings.Left(shtname, 25) & "_" & Now.Second
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If


            Dim wSheet As Object

#Region "Setting Sheetname from provided name"
            ' The same add-and-rename steps as the empty case are used here. All later code refers
            ' to this new sheet only through ActiveSheet.
            wSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheetnames = Selected_Item
            Try
                sheetnames = REMOVEALPHANUMERIC(sheetnames)
                If sheetnames.Length > 31 Then
                    sheetnames = sheetnames.Substring(0, 25)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnames
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnames
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = Strings.Left(sheetnames, 25) & "_" & Now.Second
            End Try
            'Set the reference of new sheet to your worksheet
            Sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
#End Region


            Try
                ' Delimiters runs before the headers are written, and any failure from it is
                ' ignored.
                Delimiters()
            Catch ex As Exception
            End Try

            ' Copy column headers to the first row in the Excel document
            For i As Integer = 0 To (DGV_StockItem_Extract.Columns.Count - 1)
                ' Header text is written to row 1 in grid column order, so grid columns 0 to 6
                ' land in columns A to G.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_StockItem_Extract.Columns(i).HeaderText.ToString
            Next

            Dim ExcelSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With ExcelSheet
                ' Make the header row in the Excel document bold
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Select all the cells in the DataGridView, excluding column headers
                DGV_StockItem_Extract.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll together with EnableWithoutHeaderText yields tab-separated text for
                ' every data row without the headers, which Excel splits back into cells on paste.
                DGV_StockItem_Extract.SelectAll()

                ' Get the clipboard content of the DataGridView
                Dim pasteData As String = TryCast(DGV_StockItem_Extract.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                ' Place the clipboard content within the Windows clipboard
                System.Windows.Forms.Clipboard.SetText(pasteData, System.Windows.Forms.TextDataFormat.UnicodeText)


                ' Paste the clipboard content into the Excel document
                .Range("A2:" & ConvertToLetter(DGV_StockItem_Extract.ColumnCount) & (DGV_StockItem_Extract.RowCount + 1), misValue).Select()

                ' The paste range starts at A2 and ends at the column given by
                ' ConvertToLetter(ColumnCount) and row RowCount + 1. For example, 7 columns and 10
                ' rows give A2:G11. The user's clipboard is overwritten and then cleared.
                .Paste()
                System.Windows.Forms.Clipboard.Clear()
            End With

            ' From this point the code reaches the sheet through ActiveSheet again, never through
            ' ExcelSheet.
            releaseObject1(ExcelSheet)


            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' These alignments apply to the whole used range first. Later column and header
            ' settings override them on the same cells, so the order of these steps matters.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            'Format Heading
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Set Column Width
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Columns have already been autofitted. Any column wider than 80 is capped at 80
                ' with wrapping on, so a column autofitted to 120 becomes 80 and wraps, while one
                ' at 15 is left unchanged.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select	' select cell entire column
                If (Globals.ThisAddIn.Application.Selection.ColumnWidth) > 80 Then	'if the selected column width is > 80 then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80		'set max width to 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True	'set wrap text to ensure all text is readable -- IMPORTANT
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            'Adding Custom Number format
            Try
                ' Columns C, E and G hold the amounts from grid columns 2, 4 and 6 and get right
                ' alignment with the Comma style. B, D and F hold the quantities and are
                ' left-aligned. Because one Try covers them all, a failure skips every format
                ' after it.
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
                ' Setting alignment on whole columns above also changed the header cells in row 1,
                ' so the header row is centred again here.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Catch ex As Exception
            End Try
            EndProgressBar()
            'clearing the existing xml file
            Try
                ' This removes the file that the fallback parse reads. It is checked for first, so
                ' runs that parsed straight from the string skip the delete.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
            Try
                ' Both calls share one Try, so a failure in HormoniseColName also skips
                ' HormoniseWorksheetName.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Select()

                ' With xlWhole, only cells whose entire content is "#DIV/0!" are blanked, and
                ' cells that merely contain it are left alone. Selecting Cells covers the whole
                ' active sheet.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try
            Try


                'If the sheet has no records, clearing it and writing "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then
                    ' A1:XFD1048576 spans every column and row of a worksheet in the current Excel
                    ' grid size.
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
                ' Calling AutoFilter on A1 puts filter dropdowns on the header row of the data
                ' around it.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try


            Try
                If Chk_NegativeClsBalance.Checked = True Then

                    Dim SheetRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    ' Field 7 is column G, the closing amount after sign inversion, and only rows
                    ' below zero stay visible. The range covers A1 down to the used-row count, so
                    ' 11 used rows give $A$1:$G$11.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & SheetRows & "").AutoFilter(Field:=7, Criteria1:="<0", Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)
                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any error not handled above ends up here. The progress bar is stopped and the error
            ' is shown to the user.
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' This call is reached both on normal completion and after the outer catch, but not after
        ' any Exit Sub above.
        EndProgressBar()
    End Sub
End Class
