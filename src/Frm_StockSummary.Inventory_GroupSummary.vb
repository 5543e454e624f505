' Builds a stock summary worksheet in the active Excel workbook from a local data source reached
' over ODBC on port 9000. Inventory_GroupSummary first reads the stock group names into a list. It
' then asks for an XML stock summary and parses it into the Dgv_StockSummary grid, tagging each
' item with the group heading seen last. Finally it pastes the grid into a new sheet and formats
' that sheet. The method depends on shared state such as RequestXML, GFName, pfFolderPath and
' TCAAT_Rerun_Status, and it closes the form when it finishes.
Imports System.Data.Odbc
Imports System.IO
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.IO.File
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports PRISAREX_PF

Partial Public Class Frm_StockSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in three stages: collect group names, parse the XML summary into grid rows, then write
    ''' and format a new sheet. Most steps swallow their own errors, so a failing step is skipped
    ''' rather than ending the run.
    ''' </summary>
    Sub Inventory_GroupSummary()

        ' Holds the stock group names. During parsing it is used only to tell a group heading
        ' apart from an item.
        Dim arr As New ArrayList

        processThread.Show("Loading Stock Item List Results...Please Wait")

        Try
            '************************* 
            Dim conDatabase As New System.Data.Odbc.OdbcConnection()
            Dim tbGetTable As New System.Data.DataTable
            Dim Tally_SQLQuery As String

            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer picks the 32-bit DSN and
                ' an 8-byte pointer picks the 64-bit one. Any other size leaves the connection
                ' without a connection string, so Open fails.
                If IntPtr.Size = 4 Then
                    conDatabase = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conDatabase = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Tally_SQLQuery = "Select $Name from StockGroup"
            ' If the group query fails at any point, the outer Catch leaves arr empty. Every name
            ' then becomes an item row, and the group column stays blank.
            conDatabase.Open()
            Try
                Dim adapter As New OdbcDataAdapter(Tally_SQLQuery, conDatabase)
                adapter.Fill(tbGetTable)
            Finally
                ' The Finally closes the connection even when Fill throws.
                conDatabase.Close()
            End Try

            arr.Clear()
            For Each dRow As DataRow In tbGetTable.Rows
                arr.Add(dRow(0))
            Next
        Catch ex As Exception
        End Try
        Try


            Dim strTallyRequest As String = Nothing
            RequestXML = Nothing
            Try

                ' RequestXML is filled just before Response_TallyRequest runs, and the string that
                ' call returns is what the rest of the method parses. The TDL block changes the
                ' report so IsItemWise is set to NO.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""YES""><ADD>SET: IsItemWise:""NO""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                strTallyRequest = Nothing
                strTallyRequest = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws, and the empty Catch leaves the
                    ' value for the check further down.
                    strTallyRequest = strTallyRequest.Replace("?", "")
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A connection error ends the whole method here. Screen updating is switched back
                ' on before the message is shown.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try


            ' In Visual Basic, comparing a String to Nothing is also true for an empty string. So
            ' both a missing reply and an empty reply end the method, leaving the workbook and the
            ' form as they are.
            If strTallyRequest = Nothing Then
                Call EndProgressBar()

                Exit Sub
            End If
            Try
                Dim input As String = strTallyRequest
                ' Strips encoded line breaks and &quot; entities from the text before it is
                ' parsed.
                Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim output As String = rgx.Replace(input, "")
                strTallyRequest = output

            Catch ex As Exception

            End Try

            Try
                ' Swaps every character with code 5 for a space before the text is loaded as XML.
                strTallyRequest = strTallyRequest.Replace(Chr(&H5), " ")
            Catch ex As Exception

            End Try


            Dim xdoc As Xml.XmlDocument
            Dim xmlSelectedNodes_Each_request As Xml.XmlNodeList
            Try

                xdoc = New System.Xml.XmlDocument()
                Try
                    xdoc.Load((New System.IO.StringReader(strTallyRequest)))

                Catch exLoad As Exception
                    ' When the text cannot be loaded directly, the fallback reads the file under
                    ' pfFolderPath after GetNewXMLFile has run. The same file is deleted near the
                    ' end of the method.
                    GetNewXMLFile(strTallyRequest)

                    xdoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The XPath is absolute, so this returns at most the one root ENVELOPE element.
                xmlSelectedNodes_Each_request = xdoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim bllSub As String = ""
                Dim xAcc As String = ""

                ' Carries the most recent group heading forward, so each item row records the
                ' group that came before it in the XML.
                Dim GCurGroup As String = Nothing
                For Each xNodereq As Xml.XmlNode In xmlSelectedNodes_Each_request

                    Dim iEntry As Integer = 0

                    ' Name nodes and closing-stock nodes are paired by position. For name number
                    ' iEntry, the inner loop walks every DSPSTKCL node and reads only the one
                    ' whose index matches. For example, the third DSPACCNAME (iEntry = 2) takes
                    ' its figures from the third DSPSTKCL.
                    For Each xNode As Xml.XmlNode In xNodereq.SelectNodes("DSPACCNAME")
                        xAcc = ""
                        Try
                            ' A name node without DSPDISPNAME leaves xAcc empty. An empty name is
                            ' not in arr, so it still produces a row.
                            xAcc = xNode.SelectSingleNode("DSPDISPNAME").InnerText

                        Catch ex As Exception

                        End Try


                        Dim intvoucher As Integer = 0

                        Try
                            For Each xNode2 As Xml.XmlNode In xNodereq.SelectNodes("DSPSTKINFO/DSPSTKCL")
                                ' The loop still visits every node just to advance intvoucher, so
                                ' the position match costs a full pass per name.
                                If iEntry = intvoucher Then
                                    Dim StockItemQuantity As String = Nothing, StockItemPrice As String = Nothing, StockItemValue As String = Nothing

                                    Try
                                        StockItemQuantity = xNode2.SelectSingleNode("DSPCLQTY").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        StockItemPrice = xNode2.SelectSingleNode("DSPCLRATE").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        StockItemValue = xNode2.SelectSingleNode("DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' GFName labels error messages and gives the sheet its name
                                    ' later on.
                                    GFName = "StockItemList"

                                    Try

                                        ' A name found in the group list only updates GCurGroup
                                        ' and adds no row. Any other name becomes an item row in
                                        ' the column order name, quantity, rate, value, group.
                                        If arr.Contains(xAcc) Then
                                            GCurGroup = xAcc
                                        Else

                                            Dgv_StockSummary.Rows.Add()
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(0).Value = xAcc
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(1).Value = StockItemQuantity
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(2).Value = StockItemPrice
                                            ' The sign of the value follows the quantity. A
                                            ' quantity of "-5 Nos" with value "500.00" gives
                                            ' "-500.00". A quantity of "5 Nos" with value
                                            ' "-500.00" gives "500.00".
                                            If StockItemQuantity.Contains("-") Then
                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = "-" & StockItemValue
                                            Else
                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = StockItemValue.Replace("-", "")
                                            End If

                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(4).Value = GCurGroup
                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If

                                intvoucher = intvoucher + 1
                            Next
                        Catch ex As Exception


                        End Try

                        iEntry = iEntry + 1

                    Next
                Next

            Catch ex As Exception
                EndProgressBar()

                MessageBox.Show(GFName & ":" & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub

            End Try

            GFName = "StockItemList"

            Try
                ' On a rerun the activity-log entry is skipped. Otherwise the ALg and ActivityLog
                ' fields are filled from the current workbook before TCAAT_AddTo_Table(1) is
                ' called.
                If TCAAT_Rerun_Status = "Yes" Then
                Else

                    Dim file_name_act As String = Nothing
                    file_name_act = "Inv_StackItemList"
                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ' These fields are set right before TCAAT_AddTo_Table, so they must be
                    ' assigned before that call.
                    ALgReActualFuncName = "StockItemList"
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try

                    ALgReintFld = "Master Info"

                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try

            If Dgv_StockSummary.RowCount = 0 Then
                ' Omitting the first argument of Worksheets.Add and passing the active sheet as
                ' the second adds the new sheet after the current one. Excel makes the new sheet
                ' active, and the ActiveSheet calls below rely on that.
                Dim ReadLastTemplateDtlID As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tmpGfName As String = GFName
                Try
                    ' Renaming can fail, for example when a sheet with that name already exists.
                    ' The error is ignored and the default name is kept.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & tmpGfName
                Catch ex As Exception

                End Try
                ReadLastTemplateDtlID.Select()

                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                ' With no parsed rows, the new sheet holds only a bold notice in A1.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Else
                Dim xlSheet As Object
                Dim ws As Object
                Dim ReadLastTemplateDtlID As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim tmpGfName As String = GFName
                Try
                    Dim ShtName As String = ListOfSheetNames(tmpGfName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ShtName
                Catch

                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try


                For iCol = 0 To Dgv_StockSummary.Columns.Count - 1
                    ' Row 1 receives the grid's column header texts. The data rows therefore start
                    ' at row 2.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1) = Dgv_StockSummary.Columns(iCol).HeaderText.ToString
                Next

                xlSheet = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                ws = xlSheet

                ws.Range("A1", misValue).EntireRow.Font.Bold = True
                Dim dataWithoutHeader As String
                ' Excluding the headers keeps row 1 from being written twice. The grid's Unicode
                ' text is tab-separated, so the paste spreads each value into its own cell.
                Dgv_StockSummary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                Dgv_StockSummary.SelectAll()
                dataWithoutHeader = TryCast(Dgv_StockSummary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataWithoutHeader, TextDataFormat.UnicodeText)

                ' The target runs from A2 to the column given by ConvertToLetter(ColumnCount),
                ' down to row RowCount + 1. With 5 columns and 10 rows, that is A2 through the
                ' fifth column on row 11.
                ws.Range("A2:" & ConvertToLetter(Dgv_StockSummary.ColumnCount) & CStr(Dgv_StockSummary.RowCount + 1), misValue).Select()
                ws.Paste()

                ' The clipboard is cleared after the paste, so the grid text is not left behind in
                ' it.
                Clipboard.Clear()
                ws = Nothing
                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Each used column wider than 80 is capped at 80, and its text is set to wrap.
                For icol = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1).select()
                Next

            End If
            Try
                ' Columns C and D hold rate and value at this point, so they take the Comma number
                ' style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Quantity, rate and value in B to D are aligned right. The group name in E is
                ' aligned left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter for the header row starting at A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' An empty row 2 across A to E means nothing was pasted. The whole sheet is then
                ' cleared and replaced by a single notice.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try

            Call FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Removes the fallback XML file, if it exists, whether or not this run used it.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                Else
                End If
            Catch ex As Exception

            End Try

            Try
                ' Moves the group column from E to B, which shifts quantity, rate and value to C
                ' through E. The formatting applied above moves with the cells.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try

            ' Closing the form is the last step on the success path.
            Me.Close()

        Catch ex As Exception

            EndProgressBar()

            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' Any error not caught by an inner block ends up here, and the message is prefixed
            ' with the current GFName.
            MessageBox.Show(GFName & ":" & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try

    End Sub

End Class
