' Builds a stock-group summary from Tally, writes it to a new Excel worksheet, then queries that
' sheet to fill the form's stock item lists. Stock group names are read over ODBC first and used
' to tell group headings from item lines in the XML Stock Summary export. Item rows go into
' Dgv_StockSummary, each tagged with the latest group heading seen above it. The grid is pasted
' into a new sheet through the clipboard, formatted, and the workbook saved. A query filtered by
' InventoryTrans_Group_List then runs against that sheet, its rows fill Chlb_Inv_Groups_New and
' Cbo_Inv_Group_New, and the sheet is deleted before alerts and screen updating are restored.
Imports System.Data.Odbc
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports WINCER_GRD
Imports WINCER_PF

Partial Public Class Frm_StockItemWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole flow on the UI thread with a progress bar. Each early exit (Tally error,
    ''' empty response, empty grid) calls EndProgressBar itself, because the closing EndProgressBar
    ''' at the end is never reached on those paths.
    ''' </summary>
    Public Sub Load_StockItem_UnderGroup()
        STartProgressBar()
        Dim oDoc As XmlDocument
        Dim i As Integer
        Dim Ocn As Odbc.OdbcConnection

        Dim RsStkgrp As String
        Dim Adp As Odbc.OdbcDataAdapter
        Dim Dt_Stockgroup As DataTable
        Dim Rw_Group As DataRow

        Dim dTableStockGroup As DataTable
        Dim lListStockGroup As New ArrayList

        Try
            Ocn = New Odbc.OdbcConnection
            Dt_Stockgroup = New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the host process.
                If IntPtr.Size = 4 Then
                    Ocn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Ocn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
                'stockgroup
            Catch ex As Exception

            End Try
            ' Only the first column of each result row is kept, so the list holds plain group
            ' names in query order.
            RsStkgrp = "Select $Name from StockGroup"
            Ocn.Open()
            Adp = New Odbc.OdbcDataAdapter(RsStkgrp, Ocn)
            Adp.Fill(Dt_Stockgroup)
            Ocn.Close()
            lListStockGroup.Clear()
            ' Rw_Group(0) is added as an Object, and ArrayList.Contains later compares it with the
            ' String GrpName through Equals, so a match needs exactly the same text.
            For Each Rw_Group In Dt_Stockgroup.Rows
                lListStockGroup.Add(Rw_Group(0))
            Next
        Catch ex As Exception

        Finally
            ' Ocn is assigned before the inner Try, so Close runs here even when Open or Fill has
            ' thrown.
            If Ocn IsNot Nothing Then
                Ocn.Close()
            End If
        End Try
        Try
            Dim TallyResponse As String
            Dim xmlNodes As XmlNodeList
            Dim xmlNodes1, xmlNodes2 As XmlNodeList
            Dim nodesCnt As Integer
            Dim nodes As XmlNode
            Dim nodes1 As XmlNode
            Dim ChildNodesCnt As Integer
            Dim ChildNode As XmlNode
            Dim ClQty As String
            Dim ClAmt As String
            Dim ClRate As String
            Dim xlSheet As Object
            Dim misValue As Object
            Dim ColIndex As Object

            'Create the xml File
            TallyResponse = Nothing
            RequestXML = Nothing
            Try
                ' The TDL modification sets IsItemWise to NO on the Stock Summary report, and
                ' EXPLODEFLAG is YES, so the export lists group headings followed by the items
                ' under them.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""YES""><ADD>SET: IsItemWise:""NO""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                TallyResponse = Nothing
                ' RequestXML is a shared field set just above, and it is filled before this call.
                ' Whatever this returns is taken as the raw XML response.
                TallyResponse = Response_TallyRequest()
                Try
                    ' Strips every question mark from the response. If the response is Nothing,
                    ' the NullReferenceException is swallowed here, and the Nothing check below
                    ' ends the run.
                    TallyResponse = TallyResponse.Replace("?", "")
                Catch ex0 As Exception

                End Try


            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' Rows from any earlier run are cleared so the sheet only receives this response.
                Dgv_StockSummary.Rows.Clear()
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic, comparing a String with Nothing using = is also True for an empty
            ' string, so an empty response exits here as well.
            If TallyResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String
                input = TallyResponse
                Dim expression2 As Regex
                Dim BrkStr2 As String

                ' Removes encoded line breaks and &quot; so names and values carry no line breaks
                ' or quote marks.
                expression2 = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                BrkStr2 = expression2.Replace(input, "")
                TallyResponse = BrkStr2
            Catch ex As Exception

            End Try

            'Load Xml
            Try


                oDoc = New XmlDocument()
                Try
                    ' If parsing the string fails, GetNewXMLFile is handed the response and the
                    ' document is read from test_Db.XML in the T_CAAT folder instead. That file is
                    ' deleted near the end of the sheet formatting.
                    oDoc.Load(New StringReader(TallyResponse))

                Catch ex As Exception
                    GetNewXMLFile(TallyResponse)
                    oDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                xmlNodes = oDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim StckName As String = ""
                Dim GrpName As String = ""
                Dim StckMainGroup As String = Nothing

                ' The response is expected to hold one ENVELOPE root, so this outer loop usually
                ' runs once.
                For Each nodes In xmlNodes

                    ChildNodesCnt = 0
                    ' DSPACCNAME and DSPSTKINFO/DSPSTKCL are sibling lists that are matched by
                    ' position. ChildNodesCnt counts the names, and nodesCnt counts the
                    ' closing-balance nodes.
                    xmlNodes1 = nodes.SelectNodes("DSPACCNAME")
                    For Each nodes1 In xmlNodes1
                        GrpName = ""
                        Try

                            GrpName = nodes1.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        nodesCnt = 0
                        Try
                            xmlNodes2 = nodes.SelectNodes("DSPSTKINFO/DSPSTKCL")
                            ' The inner loop walks the whole DSPSTKCL list but acts only where its
                            ' counter equals the name index. For example, the third DSPACCNAME
                            ' (ChildNodesCnt = 2) takes its quantity, rate and amount from the
                            ' third DSPSTKCL.
                            For Each ChildNode In xmlNodes2

                                If nodesCnt = ChildNodesCnt Then

                                    ClQty = Nothing
                                    ClAmt = Nothing
                                    ClRate = Nothing
                                    Try
                                        ' Each missing child node throws on InnerText and is
                                        ' swallowed, leaving that value as Nothing.
                                        ClQty = ChildNode.SelectSingleNode("DSPCLQTY").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ClRate = ChildNode.SelectSingleNode("DSPCLRATE").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ClAmt = ChildNode.SelectSingleNode("DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    GFName = "StockGroupItem"

                                    Try
                                        ' A known group name only updates StckMainGroup and adds
                                        ' no row. Each later item row then carries that group in
                                        ' column 4 until another group name appears. Items seen
                                        ' before any group get Nothing there.
                                        If lListStockGroup.Contains(GrpName) Then
                                            StckMainGroup = GrpName
                                        Else


                                            Dgv_StockSummary.Rows.Add()
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(0).Value = GrpName
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(1).Value = ClQty
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(2).Value = ClRate

                                            ' The sign follows the quantity. With ClQty "-5" and
                                            ' ClAmt "1200", column 3 gets "-1200"; with ClQty "5"
                                            ' and ClAmt "-1200", it gets "1200". If ClQty is
                                            ' Nothing, the Contains call throws and the row stays
                                            ' without an amount.
                                            If ClQty.Contains("-") Then
                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = "-" & ClAmt
                                            Else
                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = ClAmt.Replace("-", "")
                                            End If



                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(4).Value = StckMainGroup

                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If
                                nodesCnt += 1
                            Next
                        Catch ex As Exception

                        End Try
                        ChildNodesCnt += 1
                    Next
                Next
            Catch ex As Exception

            End Try
            GFName = "StockGroupItem"
            If Dgv_StockSummary.RowCount = 0 Then
                EndProgressBar()
                Exit Sub
            End If

            'Creating New WorkSheet
            Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim newName As String = GFName
            Try
                Dim sName As String
                ' The sheet is renamed to whatever ListOfSheetNames returns for the base name. If
                ' the rename fails, Excel's default name is kept.
                sName = ListOfSheetNames(newName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sName
            Catch

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try



            ' Row 1 gets the grid's column header texts, because the clipboard copy below excludes
            ' headers.
            For i = 0 To Dgv_StockSummary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_StockSummary.Columns(i).HeaderText.ToString()
            Next
            xlSheet = Globals.ThisAddIn.Application.ActiveSheet
            misValue = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                Dgv_StockSummary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_StockSummary.SelectAll()
                Dim dataObj As String = TryCast(Dgv_StockSummary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)

                ' Pastes the grid text starting at A2. With five columns and ten rows, the range
                ' runs from A2 to the fifth column letter in row 11, since row 1 holds the
                ' headers.
                .Range("A2:" & ConvertToLetter((Dgv_StockSummary.ColumnCount)) & Dgv_StockSummary.RowCount + 1, misValue).Select()
                .Paste()
                ' The clipboard is shared with the rest of the system, so it is emptied right
                ' after the paste.
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)


            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
            ' names stay inside the cap.
            For ColIndex = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1).select()
            Next


            Try
                ' C and D hold rate and amount (grid cells 2 and 3), and they get the Comma number
                ' style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Quantity, rate and amount (B to D) are right-aligned, while the name in A and
                ' the group in E stay left-aligned.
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
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            'Remove the Special Character in Collumn Name
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            Try
                ' Cutting column E and inserting it before B moves the group column next to the
                ' name. The order becomes name, group, quantity, rate, amount, and the earlier
                ' formats travel with their columns.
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
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The workbook is saved and the active sheet name captured before the sheet is queried
        ' below as [name$]. That query refers to the columns by their header names StockItem and
        ' Group.
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        ActSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim SQL As String
            Dim RsStkItem As String
            Dim Title As String
            Dim FrmObj As FrmNavigate
            Dim CArrayIndex As Integer
            GFName = "InventoryTrans_Group"

            SQL = Nothing
            Try

                For CArrayIndex = 0 To InventoryTrans_Group_List.Count - 1
                    Dim SelectedIndex As String
                    SelectedIndex = Nothing
                    SelectedIndex = InventoryTrans_Group_List(CArrayIndex).ToString()
                    ' Each selected group becomes one equality test, with single quotes doubled,
                    ' so O'Hara becomes 'O''Hara'. The tests are joined with a trailing " Or ".
                    SQL = SQL & "[Group] = '" & SelectedIndex.Replace("'", "''") & "' Or "
                Next

                ' Trimming a space, then r, then O, then a space removes the final " Or ". For
                ' example, "[Group] = 'Raw' Or " becomes "[Group] = 'Raw'".
                SQL = SQL.TrimEnd(" ")
                SQL = SQL.TrimEnd("r")
                SQL = SQL.TrimEnd("O")
                SQL = SQL.TrimEnd(" ")
            Catch ex As Exception

            End Try
            'Stock Item
            RsStkItem = "Select [StockItem],[Group] From [" & ActSheetName & "$] Where " & SQL & ""
            ' The query text and the workbook path (s) are placed in shared fields before
            ' FrmResultsEarlyBinding is called, and its results are read from cDs afterward.
            gREQryStr = RsStkItem
            Title = "" : s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            FrmObj = New FrmNavigate
            ''Modified Function For Early Binding

            Dim StckObj As FrmNavigate
            StckObj = FrmObj
            If FrmResultsEarlyBinding() = False Then
            Else
                If cDs.Tables(0).Rows.Count = 0 Then
                Else

                    ''Setting ComboBox AutoComplete 
                    dTableStockGroup = cDs.Tables(0)

                    Chlb_Inv_Groups_New.Items.Clear()
                    Cbo_Inv_Group_New.Items.Clear()
                    ' The prompt entry is added first so that SelectedIndex = 0 below shows it
                    ' instead of a stock item. It is added to Inv_lst_Parent too, so autocomplete
                    ' also offers it.
                    Cbo_Inv_Group_New.Items.Add("--Please select stock item(s)--")
                    Inv_lst_Parent.Add("--Please select stock item(s)--")
                    Dim Rw_Group1 As DataRow
                    ' Each result row's first column (StockItem) is added in the same order to the
                    ' checked list, the combo box and the autocomplete list.
                    For Each Rw_Group1 In dTableStockGroup.Rows

                        Chlb_Inv_Groups_New.Items.Add(Rw_Group1(0))
                        Cbo_Inv_Group_New.Items.Add(Rw_Group1(0))
                        Inv_lst_Parent.Add(Rw_Group1(0))
                    Next

                    Try
                        Inv_MySource_Parent.AddRange(Inv_lst_Parent.ToArray)
                        Cbo_Inv_Group_New.AutoCompleteCustomSource = Inv_MySource_Parent
                        Cbo_Inv_Group_New.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_Inv_Group_New.AutoCompleteSource = AutoCompleteSource.CustomSource
                        Cbo_Inv_Group_New.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                End If

            End If
            StckObj = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The sheet was needed only as the query source. DisplayAlerts is off so Excel
                ' deletes it without asking for confirmation.
                Globals.ThisAddIn.Application.Sheets(ActSheetName).Delete()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        ' Alerts and screen updating were switched off above, and they are turned back on whether
        ' or not the query succeeded.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        EndProgressBar()
    End Sub


End Class
