' Builds a stock summary from Tally, writes it to a new Excel sheet, and then reuses that sheet as
' a queryable table to fill the form's inventory group controls. Stock group names are read first
' over ODBC. A Stock Summary XML export is then parsed, and each line whose name matches a known
' group is treated as a heading rather than an item. Item rows collect in Dgv_StockSummary, are
' pasted into the sheet through the clipboard and formatted, and the workbook is saved. A query
' over that sheet, filtered by InventoryTrans_Group_List, fills the checked list, combo box and
' autocomplete source, and then the sheet is deleted.
Imports System.Text.RegularExpressions
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports Newtonsoft.Json
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Runtime.InteropServices

Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Most steps sit inside empty Catch blocks, so a failing step is skipped and the later ones
    ''' still run. Only a failed Tally request shows a message. The progress bar started here is
    ''' ended at each early exit and again at the end.
    ''' </summary>
    Public Sub Load_StockItem_UnderGroup()
        Call STartProgressBar()
        ' Holds the names of the stock groups, which the parsing loop uses to tell group headings
        ' from items. If the ODBC query fails it stays empty, and every line then becomes an item
        ' row with no group.
        Dim ND_Stock As New ArrayList()
        Try
            Dim EOdbc As New OdbcConnection
            Dim DtblNew As New DataTable
            Try
                ' Picks the 32- or 64-bit Tally DSN by pointer width; both connect on port 9000 of
                ' the local machine.
                If IntPtr.Size() = 4 Then   '  4 is For 32 Bit Operating system
                    EOdbc = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size() = 8 Then   '  8 is For 64 Bit Operating system 
                    EOdbc = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            ' Only the first column is read below, so the query asks for the name alone.
            Dim gQuery As String = "Select $Name from StockGroup"
            ' Open is outside the inner Try, so a connection failure jumps to the outer Catch and
            ' leaves ND_Stock empty. The Finally closes the connection even if Fill fails.
            EOdbc.Open()
            Try
                Dim EDabt As New OdbcDataAdapter(gQuery, EOdbc)
                EDabt.Fill(DtblNew)
            Finally
                EOdbc.Close()
            End Try
            ND_Stock.Clear()
            For Each drs As DataRow In DtblNew.Rows
                ND_Stock.Add(drs(0))
            Next

        Catch ex As Exception
        End Try

        Try
            Dim RequestedXML As String = Nothing
            ' RequestXML is shared state, separate from the local RequestedXML. It is set here
            ' before Response_TallyRequest is called, and the reply is kept in RequestedXML.
            RequestXML = Nothing

            Try
                ' Asks for the Stock Summary report, exploded so items appear under their groups
                ' and exported as XML. IsItemWise is set to NO through an inline TDL modification.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Stock Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "YES" & Chr(34) & "><ADD>SET: IsItemWise:" & Chr(34) & "NO" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                RequestedXML = Nothing
                RequestedXML = Response_TallyRequest()
                Try
                    ' Strips every question mark from the reply before parsing; the empty Catch
                    ' covers a Nothing reply.
                    RequestedXML = RequestedXML.Replace("?", "")
                Catch ex As Exception
                End Try


            Catch Ex As Exception
                ' Any failure while building or sending the request lands here. Screen updating is
                ' restored before the message so Excel is usable again, and the method returns
                ' without touching the grid.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & Ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Dgv_StockSummary.Rows.Clear()
            Catch ex As Exception
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB a string equals Nothing when it is either Nothing or empty, so a missing reply
            ' and an empty reply both end the method here.
            If RequestedXML = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = RequestedXML
                ' Drops encoded line breaks and &quot; entities, so multi-line names become one
                ' line and quotes disappear.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                RequestedXML = result

            Catch ex As Exception
            End Try

            Try
                ' Chr(5) control characters are replaced with spaces because XML 1.0 does not
                ' allow them, and XmlDocument would reject the text.
                RequestedXML = RequestedXML.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim oXmlDocument As New System.Xml.XmlDocument()
                Dim oNodes As System.Xml.XmlNodeList
                Try
                    oXmlDocument.Load(New System.IO.StringReader(RequestedXML))
                Catch ex As Exception
                    ' If the string does not parse, it is passed to GetNewXMLFile and the document
                    ' is loaded from test_Db.XML instead; that file is deleted further down.
                    Call GetNewXMLFile(RequestedXML)
                    oXmlDocument.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                oNodes = oXmlDocument.DocumentElement.SelectNodes("/ENVELOPE")

                Dim strStockGroup, strStockItem, StkCount As String
                StkCount = "" : strStockItem = "" : strStockGroup = Nothing
                ' Names and balances arrive as two parallel sibling lists under ENVELOPE, so the
                ' nth DSPACCNAME goes with the nth DSPSTKINFO/DSPSTKCL. SNCount is the current
                ' position in the name list.
                For Each ENV_Node As System.Xml.XmlNode In oNodes
                    Dim SNCount As Integer = 0
                    Dim oInnerNodes As System.Xml.XmlNodeList = ENV_Node.SelectNodes("DSPACCNAME")
                    For Each oNode As System.Xml.XmlNode In oInnerNodes
                        strStockItem = ""
                        Try
                            strStockItem = oNode.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim GoDown_BandCount_Inner As Integer = 0
                        Try

                            Dim GoDown_Band As System.Xml.XmlNodeList
                            ' Every balance node is walked for every name, and only the one at the
                            ' same index is used. For example, the third name (SNCount = 2) takes
                            ' the balance at which GoDown_BandCount_Inner equals 2.
                            GoDown_Band = ENV_Node.SelectNodes("DSPSTKINFO/DSPSTKCL")
                            For Each GoDown_BandNode As System.Xml.XmlNode In GoDown_Band
                                If SNCount = GoDown_BandCount_Inner Then
                                    Dim strstk_qty, strstk_rate, str_Value As String
                                    strstk_qty = Nothing : strstk_rate = Nothing : str_Value = Nothing
                                    Try
                                        ' Each field is read in its own Try, so a missing child
                                        ' leaves only that value as Nothing.
                                        strstk_qty = GoDown_BandNode.SelectSingleNode("DSPCLQTY").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        strstk_rate = GoDown_BandNode.SelectSingleNode("DSPCLRATE").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        str_Value = GoDown_BandNode.SelectSingleNode("DSPCLAMTA").InnerText
                                    Catch ex As Exception
                                    End Try
                                    GFName = "StockGroupItem"
                                    Try
                                        ' The export lists each group before its items. A name
                                        ' found in ND_Stock therefore only updates strStockGroup,
                                        ' and each following item row is tagged with the latest
                                        ' group in cell 4. Items that come before any group get an
                                        ' empty group cell.
                                        If ND_Stock.Contains(strStockItem) Then
                                            strStockGroup = strStockItem
                                        Else
                                            Dgv_StockSummary.Rows.Add()
                                            Dgv_StockSummary.Rows.Item(Dgv_StockSummary.RowCount - 1).Cells(0).Value = strStockItem
                                            Dgv_StockSummary.Rows.Item(Dgv_StockSummary.RowCount - 1).Cells(1).Value = strstk_qty
                                            Dgv_StockSummary.Rows.Item(Dgv_StockSummary.RowCount - 1).Cells(2).Value = strstk_rate
                                            ' The value takes its sign from the quantity. A qty of
                                            ' "-5 Nos" with value "500.00" gives "-500.00", while
                                            ' a positive qty turns "-500.00" into "500.00".
                                            If strstk_qty.Contains("-") = True Then
                                                Dgv_StockSummary.Rows.Item(Dgv_StockSummary.RowCount - 1).Cells(3).Value = "-" & str_Value
                                            Else
                                                Dgv_StockSummary.Rows.Item(Dgv_StockSummary.RowCount - 1).Cells(3).Value = str_Value.Replace("-", "")
                                            End If
                                            Dgv_StockSummary.Rows.Item(Dgv_StockSummary.RowCount - 1).Cells(4).Value = strStockGroup
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                ' Counted for every balance node, matched or not, so the index
                                ' stays equal to the node's position in the list.
                                GoDown_BandCount_Inner += 1
                            Next
                        Catch ex As Exception
                        End Try

                        ' Advanced after each name, whether or not its text was read, which keeps
                        ' the pairing with the balances in step.
                        SNCount += 1
                    Next
                Next
            Catch ex As Exception
            End Try

            GFName = "StockGroupItem" : Dim strWorkSheetNameFromTo1 As String
            ' With no rows, no sheet is added and nothing further is done, so the current active
            ' sheet is left untouched.
            If Dgv_StockSummary.RowCount = 0 Then
                Call EndProgressBar()
                Exit Sub
            Else
                Dim wks As Object

                ' Worksheets.Add makes the new sheet active, so every later ActiveSheet call
                ' refers to it.
                wks = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim strWorkSheetNameFromTo As String = GFName
                Try
                    strWorkSheetNameFromTo1 = ListOfSheetNames(strWorkSheetNameFromTo)
                    ' The name is built from GFName through ListOfSheetNames; if naming fails, the
                    ' sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & strWorkSheetNameFromTo1
                Catch ex As Exception
                End Try

                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try

                For col As Integer = 0 To Dgv_StockSummary.Columns.Count - 1
                    ' Row 1 gets the grid's header texts, so the pasted data has to start at row
                    ' 2.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = Dgv_StockSummary.Columns(col).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The grid is copied without header text and pasted from A2, so grid row 1
                    ' lands on sheet row 2. For example, 10 grid rows fill rows 2 to 11, which
                    ' matches RowCount + 1 in the range.
                    Dgv_StockSummary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_StockSummary.SelectAll()
                    Dim v As String = TryCast(Dgv_StockSummary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(v, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(Dgv_StockSummary.ColumnCount) & (Dgv_StockSummary.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With

                releaseObject1(xlWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected first so that freezing panes keeps the header row visible
                ' while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                '----------------for column Length Decision---------------------
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' Any column wider than 80 after autofit is capped at 80 and set to wrap, so
                    ' long item names do not stretch the sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
            End If
            Try
                ' Columns C and D hold rate and value (grid cells 2 and 3), so the Comma style is
                ' applied to those two.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Columns B to D (quantity, rate and value) are right-aligned, and E, the group,
                ' is left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' Replaces the centred header alignment set earlier, leaving row 1 left-aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Removes the fallback XML file written by GetNewXMLFile, whether or not it was
                ' used.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                ' Moves the group column from E to B, giving the order item, group, quantity,
                ' rate, value. The formatting above used the original positions, and it moves with
                ' the cells.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        '-------------Inventory----
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' With alerts off the save raises no prompts. The saved file, whose path goes into s, then
        ' contains the sheet that the query below names as its table.
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        ' When the steps above succeeded, this is the stock sheet just written. It serves as the
        ' query's table and is removed at the end.
        ActSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            GFName = "InventoryTrans_Group"
            Dim datas2 As String

            Dim AcademicYrsList As String = Nothing
            Try

                For i = 0 To InventoryTrans_Group_List.Count - 1
                    Dim fnval As String = Nothing
                    fnval = InventoryTrans_Group_List(i).ToString
                    ' Builds an OR chain over the chosen groups, doubling single quotes for the
                    ' query. For example, {A, B} gives "[Group] = 'A' Or [Group] = 'B' Or ".
                    AcademicYrsList = AcademicYrsList & "[Group] = '" & fnval.Replace("'", "''") & "' Or "
                Next
                ' The four TrimEnd calls strip the trailing " Or " one character at a time (space,
                ' r, O, space), turning the example into "[Group] = 'A' Or [Group] = 'B'".
                AcademicYrsList = AcademicYrsList.TrimEnd(" ")
                AcademicYrsList = AcademicYrsList.TrimEnd("r")
                AcademicYrsList = AcademicYrsList.TrimEnd("O")
                AcademicYrsList = AcademicYrsList.TrimEnd(" ")
            Catch ex As Exception
            End Try

            ' The sheet is named as a table with the "$" suffix, the Excel ODBC/OLE DB form for a
            ' whole worksheet, so its row 1 headers serve as column names.
            datas2 = "Select [StockItem],[Group] From [" & ActSheetName & "$] Where " & AcademicYrsList & ""
            gREQryStr = datas2
            Dim FnList As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim NewReport As New FrmNavigate
            With NewReport
                ' When FrmResultsEarlyBinding returns True, the first table of cDs holds the
                ' result; an empty result leaves the controls as they were.
                If FrmResultsEarlyBinding() = True Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                    Else
                        Dim dt As DataTable = cDs.Tables(0)
                        ' Column 0 is StockItem. The combo box and Inv_lst_Parent start with a
                        ' placeholder prompt that the checked list does not get, so their indexes
                        ' run one ahead of the list's.
                        Chlb_Inv_Groups_New.Items.Clear()
                        Cbo_Inv_Group_New.Items.Clear()
                        Cbo_Inv_Group_New.Items.Add("--Please select stock item(s)--")
                        Inv_lst_Parent.Clear()
                        Inv_lst_Parent.Add("--Please select stock item(s)--")
                        For Each dr As DataRow In dt.Rows
                            Chlb_Inv_Groups_New.Items.Add(dr(0))
                            Cbo_Inv_Group_New.Items.Add(dr(0))
                            Inv_lst_Parent.Add(dr(0))
                        Next
                        Try
                            Inv_MySource_Parent.Clear()
                            ' The autocomplete source is rebuilt from Inv_lst_Parent, placeholder
                            ' included, and index 0 selects that placeholder.
                            Inv_MySource_Parent.AddRange(Inv_lst_Parent.ToArray())
                            Cbo_Inv_Group_New.AutoCompleteCustomSource = Inv_MySource_Parent
                            Cbo_Inv_Group_New.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_Inv_Group_New.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Cbo_Inv_Group_New.SelectedIndex = 0
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End With
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The temporary sheet is deleted once its rows are in the controls; alerts are off
                ' so Excel does not ask for confirmation.
                Globals.ThisAddIn.Application.Sheets(ActSheetName).Delete()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' Also reached after caught errors in the inventory step, so the progress bar is still
        ' ended in that case.
        Call EndProgressBar()
    End Sub
End Class
