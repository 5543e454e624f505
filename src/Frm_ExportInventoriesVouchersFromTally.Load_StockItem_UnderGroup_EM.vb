' Reads the stock summary out of Tally and turns it into a list of stock items, each tagged with
' the stock group above it. That list is then used to refill the form's EM group checklist and
' combo box. Group names are fetched first over Tally ODBC so that group rows in the XML report
' can be told apart from item rows, and the report's item rows go into Dgv_StockSummary1, which is
' pasted into a new worksheet. The workbook is then saved, the sheet is queried back with a filter
' built from GlobalVariable1.InventoryTrans_Group_List, the matching item names fill the controls,
' and the staging sheet is deleted.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Math
Imports System.Drawing.Color
Imports System.Resources
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Exception
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Almost every step sits in its own Try, so a failure in one parsing or formatting step lets
    ''' the rest run. Only the group query, the report request and the XML reading show a message,
    ''' and only the first two stop the method.
    ''' </summary>
    Public Sub Load_StockItem_UnderGroup_EM()

        GlobalVariable1.STartProgressBar()

        Try

            ' VERSION 1.1 - ADDING PRIMARY GROUP OF PARENT GROUP ALSO
            Dim Inv_lst_Parent_Group As New ArrayList

            Try
                Dim OdbcConnTally As New OdbcConnection
                Dim dtbl_Parent As New System.Data.DataTable

                Try
                    ' NETWORK -----------------
                    If IntPtr.Size = 4 Then
                        OdbcConnTally = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        OdbcConnTally = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If

                Catch ex As Exception

                End Try

                ' The group names are needed before parsing. The Stock Summary report lists groups
                ' and items alike as DSPACCNAME rows, and membership in this list is the only test
                ' used below to tell them apart.
                Dim parent_sqlquery As String = "Select $Name from StockGroup"
                OdbcConnTally.Open()
                Try
                    Dim parent_adp As New OdbcDataAdapter(parent_sqlquery, OdbcConnTally)
                    parent_adp.Fill(dtbl_Parent)
                Finally
                    OdbcConnTally.Close()
                End Try

                Inv_lst_Parent_Group.Clear()

                For Each drow As System.Data.DataRow In dtbl_Parent.Rows
                    Inv_lst_Parent_Group.Add(drow(0))
                Next

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try

            Dim ret_xml As String = Nothing

            GlobalVariable1.RequestXML = Nothing

            Try

                ' Requests the Stock Summary report as XML with EXPLODEFLAG YES, so groups are
                ' expanded down to their items, and a TDL modification sets IsItemWise to NO on
                ' that report. Response_TallyRequest is called with no arguments, so the request
                ' has to be placed in GlobalVariable1.RequestXML before it.
                GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                      "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER>" & _
                                      "<BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" & _
                                      "<TDL><TDLMESSAGE>" & _
                                      "<REPORT NAME=""Stock Summary"" ISMODIFY=""YES""><ADD>" & _
                                      "SET: IsItemWise:""NO""" & _
                                      "</ADD></REPORT>" & _
                                      "</TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ret_xml = Nothing

                ret_xml = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" is stripped from the reply; the inner Try absorbs a Nothing reply,
                    ' which the Nothing check further down then handles.
                    ret_xml = ret_xml.Replace("?", "")
                Catch ex As Exception

                End Try

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                Dgv_StockSummary1.Rows.Clear()
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' VB string comparison treats Nothing and "" as equal, so this exits both when no
            ' reply came back and when it was empty.
            If ret_xml = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim str As String = ret_xml
                ' Encoded line breaks and &quot; are removed before parsing, so quotes never reach
                ' the names.
                Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = rgx.Replace(str, "")
                ret_xml = result
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) control characters become spaces, since XML 1.0 does not allow such
                ' characters in text and the load below would reject them.
                ret_xml = ret_xml.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmlDocument As New XmlDocument
                Try
                    xmlDocument.Load(New StringReader(ret_xml))    'load ret_xml  
                Catch ex As Exception
                    ' If the string does not parse directly, GetNewXMLFile is given the text and
                    ' the document is loaded from test_Db.XML under pfFolderPath instead; that
                    ' file is deleted once the sheet is built.
                    GetNewXMLFile(ret_xml)
                    xmlDocument.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' An absolute path from the root returns the document element only when it is
                ' named ENVELOPE, so the outer loop runs once at most.
                Dim xNodRow As XmlNodeList = xmlDocument.DocumentElement.SelectNodes("/ENVELOPE")
                Dim str_stock As String = ""
                Dim str_stock_row As String = ""

                ' VERSION 1.1
                Dim Str_Prim_Grp As String = Nothing


                For Each xNod As XmlNode In xNodRow
                    ' intrw counts the DSPACCNAME nodes of this envelope and is reset for each
                    ' envelope.
                    Dim intrw As Integer = 0

                    Dim xNodecls As XmlNodeList = xNod.SelectNodes("DSPACCNAME")   'parent or child stock item

                    For Each xNode_child As XmlNode In xNodecls     '*** OPEN - NODECLS - PARENT OR CHILD STOCK ITEM

                        str_stock_row = ""
                        Try
                            str_stock_row = xNode_child.SelectSingleNode("DSPDISPNAME").InnerText    '------- PARENT STOCK ITEM NAME
                        Catch ex As Exception

                        End Try

                        Dim int_clcn As Integer = 0

                        Try
                            ' The report keeps each row's name and its figures in sibling lists,
                            ' so the n-th DSPACCNAME goes with the n-th DSPSTKINFO/DSPSTKCL. This
                            ' list is walked in full for every name, and int_clcn picks out the
                            ' entry at the same position. Example: for the third name (intrw = 2),
                            ' only the DSPSTKCL reached with int_clcn = 2 is read.
                            Dim xNodeclos As XmlNodeList = xNod.SelectNodes("DSPSTKINFO/DSPSTKCL")    '--- CHILD STOCK ITEM UNDER PARENT
                            For Each xNode_child_cln As XmlNode In xNodeclos

                                If intrw = int_clcn Then  ' **** OPEN - CHECK FOR THE PARENT BEFORE PROCEEDING - "intrw" AND "int_clcn" ARE INCREMENTED WITH DIFFERENT XML NODE LISTS (xNodecls AND xNodeclos)

                                    Dim strqty As String = Nothing
                                    Dim strrate As String = Nothing
                                    Dim straval As String = Nothing

                                    Try
                                        ' A missing DSPCLQTY, DSPCLRATE or DSPCLAMTA child makes
                                        ' SelectSingleNode return Nothing and InnerText throw,
                                        ' which leaves that value as Nothing.
                                        strqty = xNode_child_cln.SelectSingleNode("DSPCLQTY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        strrate = xNode_child_cln.SelectSingleNode("DSPCLRATE").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        straval = xNode_child_cln.SelectSingleNode("DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    GlobalVariable1.GFName = "StockGroupItem"

                                    Try

                                        ' A name found in the group list is not written as a row.
                                        ' It becomes the current group, and every later item row
                                        ' gets it in column 4 until the next group name appears;
                                        ' items seen before any group get Nothing there.
                                        If Inv_lst_Parent_Group.Contains(str_stock_row) Then '---CHECK FOR WHETHER PARENT STOCK ITEM IS ITS GROUP
                                            Str_Prim_Grp = str_stock_row

                                        Else

                                            Dgv_StockSummary1.Rows.Add()
                                            Dgv_StockSummary1.Rows(Dgv_StockSummary1.RowCount - 1).Cells(0).Value = str_stock_row
                                            Dgv_StockSummary1.Rows(Dgv_StockSummary1.RowCount - 1).Cells(1).Value = strqty
                                            Dgv_StockSummary1.Rows(Dgv_StockSummary1.RowCount - 1).Cells(2).Value = strrate

                                            ' The value's sign follows the quantity: a "-" in the
                                            ' quantity makes the value negative, otherwise any "-"
                                            ' is removed. Example: quantity "-5 Nos" with value
                                            ' "1,200.00" gives "-1,200.00"; quantity "5 Nos" with
                                            ' value "-1,200.00" gives "1,200.00".
                                            If strqty.Contains("-") Then
                                                Dgv_StockSummary1.Rows(Dgv_StockSummary1.RowCount - 1).Cells(3).Value = "-" & straval
                                            Else
                                                Dgv_StockSummary1.Rows(Dgv_StockSummary1.RowCount - 1).Cells(3).Value = straval.Replace("-", "")
                                            End If

                                            Dgv_StockSummary1.Rows(Dgv_StockSummary1.RowCount - 1).Cells(4).Value = Str_Prim_Grp

                                        End If  '---- CLOSE - CHECK FOR WHETHER PARENT STOCK ITEM IS ITS GROUP

                                    Catch ex As Exception

                                    End Try


                                End If  ' **** CLOSE - CHECK FOR THE PARENT BEFORE PROCEEDING

                                int_clcn = int_clcn + 1
                            Next

                        Catch ex As Exception

                        End Try

                        ' intrw advances after every name, group or item, which keeps the
                        ' positional pairing aligned with the DSPSTKCL list.
                        intrw = intrw + 1
                    Next                             '*** CLOSE - NODECLS - PARENT OR CHILD STOCK ITEM

                Next

            Catch ex As Exception
                MessageBox.Show("Error in reading Tally data: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Try

            GlobalVariable1.GFName = "StockGroupItem"

            ' With no rows no sheet is added and nothing further is done.
            If Dgv_StockSummary1.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            Else
                ' Worksheets.Add with only the After argument places the new sheet right after the
                ' current active sheet and makes it active, which is why every later step
                ' addresses ActiveSheet.
                Dim neWsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GF_Name = GlobalVariable1.GFName
                Try
                    ' The sheet name is looked up in ListOfSheetNames with the key in GFName
                    ' ("StockGroupItem"); if the lookup or the rename fails, the sheet keeps
                    ' Excel's default name.
                    Dim strnameTemp As String = GlobalVariable1.ListOfSheetNames(GF_Name)
                    Globals.ThisAddIn.Application.ActiveSheet.name = strnameTemp
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 gets the grid's header texts; Excel cells are 1-based, hence cnt + 1.
                For cnt As Integer = 0 To Dgv_StockSummary1.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt + 1) = Dgv_StockSummary1.Columns.Item(cnt).HeaderText.ToString
                Next cnt

                With Globals.ThisAddIn.Application.ActiveSheet.Range("A1")
                    .EntireRow.Font.Bold = True
                End With
                ' Rows go in through the clipboard. With header text disabled and all cells
                ' selected, GetClipboardContent yields tab-separated rows that paste as one block
                ' starting at A2.
                Dgv_StockSummary1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_StockSummary1.SelectAll()

                Dim Str_paste As String = TryCast(Dgv_StockSummary1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Str_paste, TextDataFormat.UnicodeText)
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' The paste range ends at the letter for the grid's column count and at row
                    ' RowCount + 1, because row 1 holds the headers; 10 grid rows fill down to row
                    ' 11.
                    .Range("A2:" + ConvertToLetter(Dgv_StockSummary1.ColumnCount) + CStr(Dgv_StockSummary1.RowCount + 1)).Select()

                    .Paste()
                End With
                Clipboard.Clear()
                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes only the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' names grow row height instead of width.
                For colcnt As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colcnt + 1).entirecolumn.select()


                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colcnt + 1).entirecolumn.WrapText = True

                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colcnt + 1).select()

                Next

            End If

            Try

                ' At this point columns C and D hold rate and value, and they get the Comma number
                ' style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' Name is aligned left, the three figure columns right, and the group column E left.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            ' Overrides the centred header alignment set earlier, leaving row 1 left aligned.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' Removes the fallback file, which is written only when the direct parse failed.
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
            Try

                ' Cutting column E and inserting it at B moves the group next to the item name, so
                ' the figures shift to C:E and keep their formatting.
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

        ' Alerts are turned off so Save does not prompt. The save puts the new sheet into the
        ' workbook file whose full name is passed on below through GlobalVariable1.s.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        ' The new sheet's name serves both as the query's table name and as the sheet deleted at
        ' the end.
        ActSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

        Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            GlobalVariable1.GFName = "InventoryTrans_Group"

            Dim Str_list As String = Nothing

            Try
                For cntGRP As Integer = 0 To GlobalVariable1.InventoryTrans_Group_List.Count - 1 Step 1

                    Dim strGrp As String = Nothing

                    ' Single quotes are doubled so that a group name containing an apostrophe
                    ' stays inside its quoted literal.
                    strGrp = GlobalVariable1.InventoryTrans_Group_List(cntGRP).ToString.Replace("'", "''")

                    ' Each group adds "[Group] = 'name' Or ", so the filter matches rows in any
                    ' listed group.
                    Str_list = Str_list & "[Group] = " & "'" & strGrp & "'" & " Or "


                Next

                ' The four TrimEnd calls strip the trailing " Or " one character class at a time.
                ' Example: "[Group] = 'A' Or [Group] = 'B' Or " becomes "[Group] = 'A' Or [Group]
                ' = 'B'". The closing quote stops the trimming, so names are never cut into.
                Str_list = Str_list.TrimEnd(" ")
                Str_list = Str_list.TrimEnd("r")
                Str_list = Str_list.TrimEnd("O")
                Str_list = Str_list.TrimEnd(" ")

            Catch ex As Exception

            End Try

            ' The "[Name$]" form addresses a worksheet as a table, so [StockItem] and [Group] must
            ' match header texts in row 1 of that sheet. The query is handed over through
            ' GlobalVariable1.gREQryStr rather than as an argument.
            Dim sqlQ = "Select [StockItem],[Group] From [" & ActSheetName & "$] Where " & Str_list & ""
            GlobalVariable1.gREQryStr = sqlQ

            Dim calledActName As String = ""
            'Reloading Records
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            Dim instnav As New FrmNavigate
            With instnav
                ' Results are read from GlobalVariable1.cDs only when FrmResultsEarlyBinding
                ' returns True and its first table has rows; otherwise the controls keep their
                ' previous items.
                Dim ibo As Boolean = GlobalVariable1.FrmResultsEarlyBinding()
                If ibo = True Then
                    If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                    Else
                        Dim dd As System.Data.DataTable = GlobalVariable1.cDs.Tables(0)
                        Chlb_EM_Groups.Items.Clear()
                        Cbo_EM_Group.Items.Clear()

                        ' The placeholder goes first into the combo box and into Inv_lst_Parent so
                        ' that index 0 is the prompt, selected below. The checklist gets only the
                        ' names from column 0, the StockItem value of each result row.
                        Cbo_EM_Group.Items.Add("--Please select stock item(s)--")
                        Inv_lst_Parent.Clear()
                        Inv_MySource_Parent = New AutoCompleteStringCollection()
                        Inv_lst_Parent.Add("--Please select stock item(s)--")

                        For Each drrow As System.Data.DataRow In dd.Rows

                            Chlb_EM_Groups.Items.Add(drrow(0))
                            Cbo_EM_Group.Items.Add(drrow(0))
                            Inv_lst_Parent.Add(drrow(0))
                        Next

                        Try


                            ' The combo box suggests and appends from these same names,
                            ' placeholder included, through a freshly created
                            ' AutoCompleteStringCollection.
                            Inv_MySource_Parent.AddRange(Inv_lst_Parent.ToArray)
                            Cbo_EM_Group.AutoCompleteCustomSource = Inv_MySource_Parent
                            Cbo_EM_Group.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_EM_Group.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Cbo_EM_Group.SelectedIndex = 0

                        Catch ex As Exception

                        End Try

                    End If
                End If
            End With

            ' The staging sheet is deleted once its rows are in the controls; DisplayAlerts False
            ' suppresses Excel's delete confirmation.
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(ActSheetName).Delete()
            Catch ex As Exception
            End Try

        Catch ex As Exception

        End Try

        ' Restores screen updating, which was turned off at the start of the query block, and ends
        ' the progress bar started on entry.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        GlobalVariable1.EndProgressBar()
    End Sub
End Class
