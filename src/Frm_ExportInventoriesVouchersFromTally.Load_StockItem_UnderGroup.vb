' Builds a list of stock items with their parent stock group from a local Tally instance, shows it
' on a worksheet, then queries that worksheet to fill the stock item pickers.
' Load_StockItem_UnderGroup first reads every stock group name over ODBC. It then requests the
' Stock Summary report as XML, fills Dgv_StockSummary from it, and pastes the grid into a new
' sheet through the clipboard. The saved workbook is queried by sheet name for items whose group
' is in InventoryTrans_Group_List, and the results go into Chlb_Inv_Groups_New and
' Cbo_Inv_Group_New before the helper sheet is deleted. Shared fields such as RequestXML, GFName,
' ActSheetName, s and gREQryStr carry values between this method and the helpers it calls.
Imports System
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Text
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs as one long sequence in which most steps swallow their own exceptions, so a failing
    ''' step can leave the grid or sheet partly built while the method carries on. The progress bar
    ''' started here is ended on each Exit Sub path and at the end.
    ''' </summary>
    Sub Load_StockItem_UnderGroup()
        STartProgressBar()
        ' rDt holds the stock group names, which are later used to tell group heading lines of the
        ' report apart from item lines.
        Dim rDt As System.Collections.ArrayList = New System.Collections.ArrayList

        Try
            Dim cn As New System.Data.Odbc.OdbcConnection()
            Dim QryString As String
            Dim da As System.Data.Odbc.OdbcDataAdapter
            Dim dt As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is chosen; both point at port 9000 on the local machine.
                If (IntPtr.Size = 4) Then
                    cn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    cn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try


            QryString = "Select $Name from StockGroup"

            ' If the connection cannot open, the outer Catch skips the group list and rDt stays
            ' empty, so every report line is later treated as an item.
            cn.Open()
            Try
                da = New System.Data.Odbc.OdbcDataAdapter(QryString, cn)
                da.Fill(dt)
            Finally
                ' Closing in Finally releases the connection even when Fill throws.
                cn.Close()
            End Try
            rDt.Clear()
            ' Only the first column ($Name) of each returned row is kept.
            For Each Sg_Row As DataRow In dt.Rows
                rDt.Add(Sg_Row.Item(0))
            Next
        Catch ex As Exception

        End Try

        Try
            Dim Res As String = Nothing
            RequestXML = Nothing
            Try
                ' Asks for the Stock Summary report exploded (EXPLODEFLAG YES) as XML, with a TDL
                ' change setting IsItemWise to NO on that report. RequestXML is a shared field set
                ' just before Response_TallyRequest is called with no arguments.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Stock Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "YES" & Chr(34) & "><ADD>SET: IsItemWise:" & Chr(34) & "NO" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Res = Nothing
                Res = Response_TallyRequest()
                Try
                    ' If the response is Nothing, Replace throws, the inner Catch leaves Res as
                    ' Nothing, and the check further down turns that into a quiet exit.
                    Res = Res.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failure while building or sending the request is the one error in this method
                ' shown to the user; progress bar and screen updating are restored before leaving.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' The grid is emptied on each run so rows from an earlier load are not pasted
                ' again.
                Dgv_StockSummary.Rows.Clear()
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB a string compared with = Nothing is also true when it is empty, so an empty
            ' response exits here too.
            If Res = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = Res
                ' Encoded line breaks and &quot; entities are removed before parsing.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim substitution As String = ""
                Dim regex As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim result As String = regex.Replace(input, substitution)
                Res = result
            Catch ex As Exception
            End Try
            Try
                ' Chr(5) is replaced by a space because XML 1.0 does not allow that control
                ' character and the load below would fail on it.
                Res = Res.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim xmlDocument As XmlDocument = New XmlDocument()
                Try
                    ' If the text still does not parse, GetNewXMLFile is given the response and
                    ' the document is loaded from test_Db.XML under pfFolderPath instead; that
                    ' file is deleted near the end of the method.
                    xmlDocument.Load(New System.IO.StringReader(Res))
                Catch ex As Exception
                    GetNewXMLFile(Res)
                    xmlDocument.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim xmlNodesMain As XmlNodeList = xmlDocument.DocumentElement.SelectNodes("/ENVELOPE")
                Dim PGroupName As String = ""
                Dim ItemName As String = ""
                ' PNameIfsubGrp carries the most recent group name met while walking the lines and
                ' is written into the group cell of every item row after it; items before any
                ' group get an empty cell.
                Dim PNameIfsubGrp As String = Nothing
                For Each xmlNode As XmlNode In xmlNodesMain
                    ' Z is the position of the current DSPACCNAME within this ENVELOPE.
                    Dim Z As Integer = 0

                    Dim xmlNodes As XmlNodeList = xmlNode.SelectNodes("DSPACCNAME")
                    For Each origNode2 As XmlNode In xmlNodes
                        ItemName = ""
                        Try
                            ItemName = origNode2.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim TotalNodes2 As Integer = 0

                        Try
                            ' Names and closing figures are paired by position: all DSPSTKCL nodes
                            ' are walked for each name and only the one whose index TotalNodes2
                            ' equals Z is used, so the third DSPACCNAME (Z = 2) takes the third
                            ' DSPSTKCL.
                            Dim xmlNodes_Batch As XmlNodeList = xmlNode.SelectNodes("DSPSTKINFO/DSPSTKCL")
                            For Each origNode3 As XmlNode In xmlNodes_Batch

                                If Z = TotalNodes2 Then
                                    Dim Cl_Qty As String = Nothing
                                    Dim Cl_rate As String = Nothing
                                    Dim Cl_value As String = Nothing
                                    Try
                                        Cl_Qty = origNode3.SelectSingleNode("DSPCLQTY").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Cl_rate = origNode3.SelectSingleNode("DSPCLRATE").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Cl_value = origNode3.SelectSingleNode("DSPCLAMTA").InnerText
                                    Catch ex As Exception
                                    End Try


                                    GFName = "StockGroupItem"
                                    Try
                                        ' A name found in rDt is a group heading: it only updates
                                        ' PNameIfsubGrp and adds no grid row.
                                        If rDt.Contains(ItemName) Then
                                            PNameIfsubGrp = ItemName
                                        Else
                                            Dgv_StockSummary.Rows.Add()
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(0).Value = ItemName
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(1).Value = Cl_Qty
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(2).Value = Cl_rate
                                            ' The sign of the value follows the quantity, so
                                            ' Cl_Qty "-5" with Cl_value "500" gives "-500", while
                                            ' Cl_Qty "5" with Cl_value "-500" has the minus
                                            ' stripped to "500".
                                            If Cl_Qty.Contains("-") Then
                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = "-" & Cl_value
                                            Else
                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = Cl_value.Replace("-", "")
                                            End If
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(4).Value = PNameIfsubGrp
                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If
                                TotalNodes2 += 1
                            Next

                        Catch ex As Exception

                        End Try
                        Z += 1
                    Next
                Next
            Catch ex As Exception

            End Try

            ' GFName is set here because ListOfSheetNames below names the new sheet from it.
            GFName = "StockGroupItem"
            If Dgv_StockSummary.RowCount = 0 Then
                EndProgressBar()
                Exit Sub
            Else
                Dim objSheet

                ' Worksheets.Add makes the new sheet the active one, which every ActiveSheet call
                ' below relies on.
                objSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ShtName As String = GFName
                Try
                    Dim SheetName As String = ListOfSheetNames(ShtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
                Catch

                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 receives the grid's column header texts, one per column.
                For Col_Count As Int32 = 0 To Dgv_StockSummary.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col_Count + 1) = Dgv_StockSummary.Columns(Col_Count).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' Headers are left out of the copy because row 1 already has them. The paste
                    ' range starts at A2 and ends at row RowCount + 1, so 10 grid rows fill rows 2
                    ' to 11.
                    Dgv_StockSummary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_StockSummary.SelectAll()
                    Dim mString As String
                    mString = TryCast(Dgv_StockSummary.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(mString, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(Dgv_StockSummary.ColumnCount) & Dgv_StockSummary.RowCount + 1, misValue).Select()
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
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                    .bold = True
                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Each used column is autofitted first, then any column wider than 80 is capped at
                ' 80 with text wrapping.
                For Colcount As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Colcount + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, Colcount + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Colcount + 1).select()
                Next
            End If
            Try
                ' At this point columns C and D hold rate and value, so they get the Comma number
                ' style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Name (A) and group (E) are left aligned, and quantity, rate and value (B to D)
                ' are right aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' The header row goes back to left alignment after being centred above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try

                ' Removes the fallback XML file written when GetNewXMLFile was used.
                Dim file_Path As String = pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML"
                If System.IO.File.Exists(file_Path) Then
                    System.IO.File.Delete(file_Path)
                End If
            Catch ex As Exception

            End Try
            Try
                ' Cutting column E and inserting it at B moves the group next to the name, giving
                ' the order name, group, quantity, rate, value; formats set above move with their
                ' cells.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select
                Globals.ThisAddIn.Application.Selection.Cut
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try


        ' The workbook is saved before it is queried below through its full path in s.
        ' ActSheetName keeps this sheet's name for the query and for deleting the sheet
        ' afterwards.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        ActSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            GFName = "InventoryTrans_Group"

            Dim Condition_Str As String = Nothing
            Try
                ' One equality test per group is joined with Or, and single quotes are doubled so
                ' a name such as Men's Wear stays a single SQL literal.
                For Chk_Count As Integer = 0 To InventoryTrans_Group_List.Count - 1
                    Dim ChkNAme As String = Nothing
                    ChkNAme = InventoryTrans_Group_List(Chk_Count).ToString
                    Condition_Str += "[Group] = " & "'" & ChkNAme.Replace("'", "''") & "' Or "
                Next
                ' The four TrimEnd calls strip the trailing " Or ": for groups Raw and Fin,
                ' "[Group] = 'Raw' Or [Group] = 'Fin' Or " ends as "[Group] = 'Raw' Or [Group] =
                ' 'Fin'". Trimming stops at the closing quote, so group names are left whole.
                Condition_Str = Condition_Str.TrimEnd(" ")
                Condition_Str = Condition_Str.TrimEnd("r")
                Condition_Str = Condition_Str.TrimEnd("O")
                Condition_Str = Condition_Str.TrimEnd(" ")
            Catch ex As Exception
            End Try
            ' The sheet is read as a table named [SheetName$], and the query expects row 1
            ' headings named StockItem and Group.
            Dim SQryStr As String = "Select [StockItem],[Group] From [" & ActSheetName & "$] Where " & Condition_Str & ""
            ' The query is stored in the shared gREQryStr, and the workbook path in s, before
            ' FrmResultsEarlyBinding is called. Its rows are then read from cDs.Tables(0).
            gREQryStr = SQryStr

            Dim REQryStr As String = ""

            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim p = New FrmNavigate
            With p
                If FrmResultsEarlyBinding() Then
                    If cDs.Tables(0).Rows.Count = 0 Then

                    Else
                        Dim Grp_Dt As DataTable = cDs.Tables(0)
                        ' Both pickers and the autocomplete list are rebuilt from scratch,
                        ' starting with a placeholder at index 0, which SelectedIndex = 0 then
                        ' shows. Each further entry is a StockItem value from the query.
                        Chlb_Inv_Groups_New.Items.Clear()
                        Cbo_Inv_Group_New.Items.Clear()
                        Cbo_Inv_Group_New.Items.Add("--Please select stock item(s)--")
                        Inv_lst_Parent.Clear()
                        Inv_MySource_Parent = New AutoCompleteStringCollection()
                        Inv_lst_Parent.Add("--Please select stock item(s)--")
                        For Each Grp_Row As DataRow In Grp_Dt.Rows
                            Chlb_Inv_Groups_New.Items.Add(Grp_Row(0))
                            Cbo_Inv_Group_New.Items.Add(Grp_Row(0))
                            Inv_lst_Parent.Add(CStr(Grp_Row(0)))
                        Next
                        Try
                            ' Inv_lst_Parent and Inv_MySource_Parent were started afresh above, so
                            ' each name is listed once.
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
                ' The helper sheet is deleted with alerts off so Excel asks for no confirmation;
                ' after this only the pickers hold its data.
                Globals.ThisAddIn.Application.Sheets(ActSheetName).Delete()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        ' Screen updating is restored and the progress bar ended both on the normal path and after
        ' a swallowed error.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        EndProgressBar()
    End Sub
End Class
