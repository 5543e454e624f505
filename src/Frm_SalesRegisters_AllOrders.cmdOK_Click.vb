Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices

Partial Public Class Frm_SalesRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a sales order register from two server requests. The first lists one grid row per
    ''' order line and is copied into a new sheet. The second supplies due dates and overdue days,
    ''' which are written into that sheet row by row.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Screen updating and alerts stay off while the sheet is built. The normal path turns both
        ' back on at the end of the method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both settings apply to the whole Excel application, not just this workbook, so the early
        ' exits and the error handlers below also set them back to True before leaving.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The inner Try only rethrows, so any exception that reaches it ends in the outer
            ' Catch, which ends the progress bar, restores Excel and shows the message.
            Try
                ' Only the date parts are compared, so a start and end on the same day is
                ' accepted.
                If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                    ' The check runs before the progress bar starts, so this exit has no progress
                    ' bar to end.
                    MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If
                ' Started only after the period check passes; each later exit path ends it before
                ' returning.
                GlobalVariable1.STartProgressBar()
                ' Rows from an earlier run of this form are removed first, because the grid row
                ' count later picks the sheet branch and the grid is the source of the pasted
                ' data.
                Me.DGV_DisplayAllOrders.Rows.Clear()
                Dim mystr As String = vbNullString

                ' Reset so that, when neither option is checked, the request text from an earlier
                ' call is not kept.
                GlobalVariable1.RequestXML = vbNullString
                Try
                    ' Only the Custom option sends a from/to range. The gateway request carries no
                    ' dates. If neither option is checked, RequestXML stays empty.
                    If Rb_TallyGateway.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                        "<HEADER>" & _
                        "<VERSION>1</VERSION>" & _
                        "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                        "<TYPE>Data</TYPE>" & _
                        "<ID>Voucher Register</ID>" & _
                        "</HEADER>" & _
                        "<BODY>" & _
                        "<DESC>" & _
                        "<STATICVARIABLES>" & _
                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                        "<VOUCHERTYPENAME>Sales Order</VOUCHERTYPENAME>" & _
                        "</STATICVARIABLES>" & _
                        "<TDL>" & _
                        "<TDLMESSAGE>" & _
                        "<REPORT NAME=" & Chr(34) & "Sales Orders" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                        "</REPORT>" & _
                        "</TDLMESSAGE>" & _
                        "</TDL>" & _
                        "</DESC>" & _
                        "</BODY>" & _
                        "</ENVELOPE>"


                    ElseIf Rb_Custom.Checked = True Then
                        ' Dates go out as day/month/year without zero padding; for example, 5
                        ' March 2024 is sent as 5/3/2024.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                        "<HEADER>" & _
                        "<VERSION>1</VERSION>" & _
                        "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                        "<TYPE>Data</TYPE>" & _
                        "<ID>Voucher Register</ID>" & _
                        "</HEADER>" & _
                        "<BODY>" & _
                        "<DESC>" & _
                        "<STATICVARIABLES>" & _
                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                        "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE>" & _
                        "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE>" & _
                        "<VOUCHERTYPENAME>Sales Order</VOUCHERTYPENAME>" & _
                        "</STATICVARIABLES>" & _
                        "<TDL>" & _
                        "<TDLMESSAGE>" & _
                        "<REPORT NAME=" & Chr(34) & "Sales Orders" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                        "</REPORT>" & _
                        "</TDLMESSAGE>" & _
                        "</TDL>" & _
                        "</DESC>" & _
                        "</BODY>" & _
                        "</ENVELOPE>"
                    End If
                    Try
                        ' The request text is kept so the activity log entry below can record what
                        ' was asked for.
                        GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                    Catch ex As Exception
                    End Try
                    mystr = Nothing
                    ' Response_TallyRequest takes no argument, so the request must already be in
                    ' RequestXML. Its return value is the raw response used for the rest of the
                    ' first pass. If it throws, the Catch below reports a connection error and
                    ' leaves the form open.
                    mystr = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' If the response is Nothing, Replace throws, the error is ignored and
                        ' mystr stays Nothing, so the empty-response check below ends the run.
                        ' Every question mark is removed, including any inside names or values.
                        mystr = mystr.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Runs only for errors raised while building or sending the first request; the
                    ' progress bar is already running, so it is ended before the message.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

                ' VB string equality treats Nothing and an empty string alike, so both a null and
                ' an empty response end the run here.
                If mystr = vbNullString Then
                    ' Nothing has been written to the workbook yet, so this exit leaves the
                    ' workbook unchanged and the form open, with no message.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If


                Try
                    ' The filter works on a copy, so if Replace throws, the Catch leaves mystr
                    ' holding the unfiltered text.
                    Dim str As String = mystr
                    ' Encoded line breaks and quote entities are removed before parsing, so
                    ' multi-line text becomes one line and quote marks are dropped from values.
                    Dim reg As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim str2 As String = reg.Replace(str, "")
                    mystr = str2
                Catch ex As Exception
                End Try

                Try
                    ' Character 5 is not allowed in XML 1.0 and would make the load fail, so it is
                    ' turned into a space.
                    mystr = mystr.Replace(Chr(5), " ") '\0x5
                Catch ex As Exception
                End Try
                Try
                    ' Each pass builds its own document: this one reads VOUCHER elements, and the
                    ' second pass loads the second response separately.
                    Dim xmlDOC As XmlDocument
                    xmlDOC = New XmlDocument
                    Try
                        ' If the response does not parse as it is, it is handed to GetNewXMLFile
                        ' and the document is loaded from test_Db.XML instead. That file is
                        ' deleted near the end of the run.
                        xmlDOC.Load(New System.IO.StringReader(mystr))
                    Catch ex As Exception
                        ' GetNewXMLFile writes the response to disk with every line that holds a
                        ' UDF tag removed. If the reduced text still fails to load, the exception
                        ' reaches the Catch further down, which shows it and ends the run.
                        GetNewXMLFile(mystr)
                        xmlDOC.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT" + "\test_Db.XML")
                    End Try

                    ' Each VOUCHER element is one sales order; its inventory entries become the
                    ' grid rows.
                    Dim nodes As Xml.XmlNodeList = xmlDOC.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                    For Each vnode As Xml.XmlNode In nodes
                        ' These are declared with initializers inside the loop, so each VOUCHER
                        ' starts with every field set to Nothing and no value carries over from
                        ' the previous order.
                        Dim dt As String = Nothing : Dim dataReport As String = Nothing, dataDate As String = Nothing, dataPeriod As String = Nothing, dataParty As String = Nothing,
                            item As String = Nothing, rate As String = Nothing, active As String = Nothing, billed As String = Nothing, netamt As String = Nothing, NORTATO_ORDERNO As String = Nothing,
                            NORTATO_ORDER_DUE_DATE As String = Nothing, strVchNo As String = Nothing
                        Try
                            ' When DATE is missing, SelectSingleNode returns Nothing and reading
                            ' InnerText throws. The error is ignored and dt stays Nothing, so the
                            ' date cell stays empty. The reads below follow the same pattern.
                            dt = (vnode.SelectSingleNode("DATE").InnerText)
                        Catch ex As Exception
                        End Try
                        Try
                            ' DATE is read as yyyyMMdd; for example, 20240305 is shown as 05, the
                            ' month name for 03, then 2024.
                            If dt IsNot Nothing AndAlso dt.Length >= 8 Then
                                ' CDate only tests whether the text reads as a date, because its
                                ' result is replaced on the next line and the Catch builds the
                                ' same text. Either way dataDate ends up as day, month name and
                                ' year. The length check above keeps the Substring calls in the
                                ' Catch from failing.
                                dataDate = CDate(dt.Substring(6, 2) & "/" & dt.Substring(4, 2) & "/" & dt.Substring(0, 4))
                                dataDate = (dt.Substring(6, 2) & " " & getMonthName(dt.Substring(4, 2)) & " " & dt.Substring(0, 4))
                            End If
                        Catch ex As Exception
                            dataDate = (dt.Substring(6, 2) & " " & getMonthName(dt.Substring(4, 2)) & " " & dt.Substring(0, 4))
                        End Try
                        Try
                            ' VOUCHERTYPENAME, VOUCHERNUMBER and PARTYNAME are read once per
                            ' voucher and repeated into columns K, L and J of every row for that
                            ' order.
                            dataReport = vnode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            strVchNo = vnode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            dataParty = vnode.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try
                        ' Counts the inventory lines of the current voucher, starting again at
                        ' zero for each order.
                        Dim i As Integer = 0
                        Try
                            ' Each inventory entry adds one row, and the order's date, party, type
                            ' and number are repeated on every row. An order without inventory
                            ' entries adds no row.
                            Dim invenodes As Xml.XmlNodeList = vnode.SelectNodes("ALLINVENTORYENTRIES.LIST")
                            ' An exception not caught by the per-field Try blocks, such as one
                            ' raised by the grid, stops only the remaining lines of this voucher.
                            ' The outer loop carries on with the next voucher.
                            For Each invenode As Xml.XmlNode In invenodes
                                ' These are reset for every line, so a missing element leaves its
                                ' cell empty instead of repeating the previous line's value.
                                item = Nothing : rate = Nothing : active = Nothing : netamt = Nothing : billed = Nothing : NORTATO_ORDERNO = Nothing : NORTATO_ORDER_DUE_DATE = Nothing
                                Try
                                    item = invenode.SelectSingleNode("STOCKITEMNAME").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    rate = invenode.SelectSingleNode("RATE").InnerText
                                    ' The unit suffix is stripped, so "150.00/Nos" becomes
                                    ' "150.00". Rates in any other unit keep their suffix.
                                    rate = rate.Replace("/Nos", "")
                                Catch ex As Exception
                                End Try
                                Try
                                    active = invenode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    ' netamt holds ACTUALQTY and active holds AMOUNT, so the cell
                                    ' mapping below, not the variable names, decides which sheet
                                    ' column each value lands in.
                                    netamt = invenode.SelectSingleNode("ACTUALQTY").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    billed = invenode.SelectSingleNode("BILLEDQTY").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    ' SelectSingleNode takes only the first batch allocation, so a
                                    ' line with several allocations shows the first order number
                                    ' and due date.
                                    NORTATO_ORDERNO = invenode.SelectSingleNode("BATCHALLOCATIONS.LIST/ORDERNO").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    NORTATO_ORDER_DUE_DATE = invenode.SelectSingleNode("BATCHALLOCATIONS.LIST/ORDERDUEDATE").InnerText
                                Catch ex As Exception
                                End Try
                                ' Cells 0 to 11 become columns A to L: date, order number, item,
                                ' actual quantity, billed quantity, rate, amount, order due date,
                                ' an empty cell, party, voucher type and voucher number. The
                                ' second request later overwrites H and fills I, and the Comma
                                ' style and right alignment further down expect rate and amount in
                                ' F and G.
                                If i = 0 Then
                                    Me.DGV_DisplayAllOrders.Rows.Add()
                                    ' RowCount - 1 addresses the row that Rows.Add has just
                                    ' appended, which is taken to be the last row of the grid.
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(0).Value = dataDate
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(1).Value = NORTATO_ORDERNO
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(2).Value = item
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(3).Value = netamt
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(4).Value = billed
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(5).Value = rate
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(6).Value = active
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(7).Value = NORTATO_ORDER_DUE_DATE
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(8).Value = ""
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(9).Value = dataParty
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(10).Value = dataReport
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(11).Value = strVchNo
                                Else
                                    DGV_DisplayAllOrders.Rows.Add()
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(0).Value = dataDate
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(1).Value = NORTATO_ORDERNO
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(2).Value = item
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(3).Value = netamt
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(4).Value = billed
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(5).Value = rate
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(6).Value = active
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(7).Value = NORTATO_ORDER_DUE_DATE
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(8).Value = ""
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(9).Value = dataParty
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(10).Value = dataReport
                                    DGV_DisplayAllOrders.Rows(DGV_DisplayAllOrders.RowCount - 1).Cells(11).Value = strVchNo
                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    ' Reached when the first response cannot be parsed even after the file
                    ' fallback, or on another error outside the per-field handlers. No sheet has
                    ' been added at this point.
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                'Log Entry
                GlobalVariable1.GFName = "SalesOrders"
                ' A failure while writing the log is swallowed so the sheet is still produced.
                Try
                    ' GFName, set just above, names both this log entry and the new sheet below,
                    ' so changing it changes both.
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
                    Try
                        ' These are read before the new sheet is added, so the log records the
                        ' workbook and sheet that were active when OK was pressed.
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.ALgReintFld = "Sales Orders"
                    ' Called last, after every ActivityLog and ALgRe field it may read has been
                    ' assigned.
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                Catch ex As Exception
                End Try
                ' Both branches add and name a new sheet, so the later formatting and the second
                ' request's values act on that sheet rather than on the user's. Only the Else
                ' branch writes headers and data.
                If Me.DGV_DisplayAllOrders.RowCount = 0 Then
                    ' The new sheet is added after the active one and becomes active, so every
                    ' ActiveSheet call below works on it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim lstrSheetName As String = GlobalVariable1.GFName
                    Try
                        ' If the rename fails, the sheet keeps the name Excel gave it.
                        Dim strNewSheetName As String = GlobalVariable1.ListOfSheetNames(lstrSheetName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & strNewSheetName
                    Catch
                    End Try
                Else
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim lstrSheetName As String = GlobalVariable1.GFName
                    Try
                        Dim strNewSheetName As String = GlobalVariable1.ListOfSheetNames(lstrSheetName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & strNewSheetName
                    Catch
                    End Try
                    Try
                        GlobalVariable1.Delimiters()
                    Catch ex As Exception
                    End Try
                    ' Row 1 takes the grid headers in grid column order, which matches the pasted
                    ' data below.
                    For col As Integer = 0 To Me.DGV_DisplayAllOrders.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = Me.DGV_DisplayAllOrders.Columns(col).HeaderText.ToString
                    Next
                    ' The worksheet is held as an Object, so the calls in the With block are late
                    ' bound. The reference is released by releaseObject1 right after the block.
                    Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    ' Missing.Value fills the optional second argument of Range, so each Range
                    ' call here uses only its first address.
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With xlWorkSheet
                        ' Row 1 is made bold before the paste. The paste starts at A2, so it
                        ' leaves this format alone.
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        ' The grid is copied as tab-separated text without headers and pasted in
                        ' one step. This replaces whatever the user had on the clipboard, and the
                        ' clipboard is cleared afterwards.
                        DGV_DisplayAllOrders.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        ' SelectAll is needed because GetClipboardContent copies only selected
                        ' cells. With EnableWithoutHeaderText the text holds data rows only,
                        ' tab-separated, so the headers already in row 1 are kept.
                        DGV_DisplayAllOrders.SelectAll()
                        Dim Clipboard As String
                        Clipboard = TryCast(DGV_DisplayAllOrders.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        ' The grid text is placed on the system clipboard because the worksheet
                        ' Paste below reads from there.
                        System.Windows.Forms.Clipboard.SetText(Clipboard, System.Windows.Forms.TextDataFormat.UnicodeText)
                        ' The target starts at A2 and ends on row RowCount + 1; for example, 40
                        ' grid rows fill rows 2 to 41.
                        .Range("A2" & ":" & GlobalVariable1.ConvertToLetter(DGV_DisplayAllOrders.ColumnCount) & (DGV_DisplayAllOrders.RowCount + 1), misValue).Select()
                        ' Paste fills the selected range from A2. Tabs split the text into columns
                        ' and line breaks into rows.
                        .Paste()
                        System.Windows.Forms.Clipboard.Clear()
                    End With
                    ' releaseObject1 releases this reference and forces a garbage collection. The
                    ' steps below reach the sheet again through ActiveSheet.
                    releaseObject1(xlWorkSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    ' These alignments cover the whole used range and are partly overridden by the
                    ' row and column settings that follow, so the order of these steps matters.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Row 2 is selected first because FreezePanes freezes above and to the left of
                    ' the active cell. The header row stays in view while the data scrolls, and no
                    ' columns are frozen.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    ' Centring row 1 here is partly undone by the column-wide alignments set
                    ' further down, which also cover the header cells.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    ' Autofit runs again because bold headers and the new alignment can change the
                    ' width a column needs, and the width cap below reads these fitted widths.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Dim iColCount As Object

                    ' Columns wider than 80 after autofit are capped at 80 and wrapped.
                    For iColCount = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1
                        ' Each column is selected and read through Selection, so the test and the
                        ' cap apply to that column alone. For example, a column fitted to 95 is
                        ' set to 80 and wrapped, while one at 60 is left unchanged.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCount + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCount + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCount + 1).select()
                    Next
                    Try
                        ' F and G hold rate and amount, which get the Comma number style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Try
                        ' Date, rate, amount, due date and voucher number columns are
                        ' right-aligned; text columns stay left-aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:H").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("L").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:E").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:K").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Catch ex As Exception
                    End Try
                End If
                GlobalVariable1.FreezeHeaderRow()
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' The second request asks for the Sales Orders report, which returns DORDUEON and
                ' ORDERDUEDAYS as lists directly under ENVELOPE.
                Try
                    ' The second pass reuses mystr and RequestXML, so both are cleared first. As
                    ' in the first pass, RequestXML stays empty if neither option is checked.
                    mystr = Nothing
                    GlobalVariable1.RequestXML = vbNullString
                    Try
                        If Rb_TallyGateway.Checked = True Then
                            GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                            "<HEADER>" & _
                            "<VERSION>1</VERSION>" & _
                            "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                            "<TYPE>Data</TYPE>" & _
                            "<ID>Sales Orders</ID>" & _
                            "</HEADER>" & _
                            "<BODY>" & _
                            "<DESC>" & _
                            "<STATICVARIABLES>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                            "</STATICVARIABLES>" & _
                            "<TDL>" & _
                            "<TDLMESSAGE>" & _
                            "<REPORT NAME=" & Chr(34) & "Sales Orders" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                            "</REPORT>" & _
                            "</TDLMESSAGE>" & _
                            "</TDL>" & _
                            "</DESC>" & _
                            "</BODY>" & _
                            "</ENVELOPE>"
                        ElseIf Rb_Custom.Checked = True Then
                            GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                            "<HEADER>" & _
                            "<VERSION>1</VERSION>" & _
                            "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                            "<TYPE>Data</TYPE>" & _
                            "<ID>Sales Orders</ID>" & _
                            "</HEADER>" & _
                            "<BODY>" & _
                            "<DESC>" & _
                            "<STATICVARIABLES>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                            "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & Chr(34) & "</SVFROMDATE>" & _
                            "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & Chr(34) & "</SVTODATE>" & _
                            "</STATICVARIABLES>" & _
                            "<TDL>" & _
                            "<TDLMESSAGE>" & _
                            "<REPORT NAME=" & Chr(34) & "Sales Orders" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                            "</REPORT>" & _
                            "</TDLMESSAGE>" & _
                            "</TDL>" & _
                            "</DESC>" & _
                            "</BODY>" & _
                            "</ENVELOPE>"
                        End If
                        mystr = Nothing
                        ' The sheet is already built, so a failure here only shows a message and
                        ' the run goes on.
                        mystr = GlobalVariable1.Response_TallyRequest()
                        Try
                            mystr = mystr.Replace("?", "")
                        Catch ex As Exception
                        End Try
                        Try
                            GlobalVariable1.HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        ' There is no exit here. mystr was set to Nothing before the call, so when
                        ' the call throws, the check below skips the due-date step while the
                        ' clean-up and formatting still run.
                        MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try

                    If mystr = vbNullString Then
                        Exit Try
                    End If


                    Try
                        Dim str As String = mystr
                        Dim reg As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        Dim str2 As String = reg.Replace(str, "")
                        mystr = str2
                    Catch ex As Exception
                    End Try

                    Try
                        mystr = mystr.Replace(Chr(5), " ") '\0x5
                    Catch ex As Exception
                    End Try

                    ' Both lists are filled in document order and read by index in the loop
                    ' further down.
                    Dim orderDate As String = ""
                    Dim arr_orderDate As New ArrayList
                    Dim orderday As String = ""
                    Dim arr_orderDay As New ArrayList
                    Try
                        Dim xmlDOC As XmlDocument
                        xmlDOC = New XmlDocument
                        Try
                            ' This is the same fallback as the first pass, but a failure here is
                            ' swallowed by the Catch below. The lists then stay empty, so nothing
                            ' is written to columns H and I.
                            xmlDOC.Load(New System.IO.StringReader(mystr))
                        Catch ex As Exception
                            GetNewXMLFile(mystr)
                            xmlDOC.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT" + "\test_Db.XML")
                        End Try
                        ' Due dates and overdue days are matched to sheet rows by position only.
                        ' The nth DORDUEON and nth ORDERDUEDAYS go to row n + 2. The two lists
                        ' must have the same length and order as the rows from the first request.
                        Dim nodes As Xml.XmlNodeList = xmlDOC.DocumentElement.SelectNodes("/ENVELOPE")
                        ' The absolute path matches only the root element, so this loop runs at
                        ' most once. DORDUEON and ORDERDUEDAYS are read as direct children of
                        ' ENVELOPE.
                        For Each vnode As Xml.XmlNode In nodes
                            ' Every DORDUEON child is taken in document order. Nothing links a
                            ' value to a particular voucher except its position.
                            Dim ledgerDatanodes As Xml.XmlNodeList = vnode.SelectNodes("DORDUEON")
                            For Each node As Xml.XmlNode In ledgerDatanodes
                                Try
                                    orderDate = node.InnerText
                                    arr_orderDate.Add(orderDate)
                                Catch ex As Exception
                                End Try
                            Next
                            Dim dateDiffnodes As Xml.XmlNodeList = vnode.SelectNodes("ORDERDUEDAYS")
                            For Each node As Xml.XmlNode In dateDiffnodes
                                Try
                                    orderday = node.InnerText
                                    arr_orderDay.Add(orderday)
                                Catch ex As Exception
                                End Try
                            Next
                        Next
                    Catch ex As Exception
                    End Try

                    ' The loop length follows the date list. If the day list is shorter, Item
                    ' throws, the Catch repeats the writes and throws again, and that exception
                    ' leaves the loop through the outer Catch, so later rows get no values.
                    For i As Integer = 0 To arr_orderDate.Count - 1
                        Try
                            ' Rows with an empty column A are skipped, so values are never written
                            ' below the pasted data.
                            If Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i + 2 & "").Value = "" Then
                            Else
                                ' The order due date taken from the batch allocation is
                                ' overwritten in column H, and column I, left empty by the grid,
                                ' receives the overdue days.
                                Globals.ThisAddIn.Application.ActiveSheet.Range("H" & i + 2 & "").Value = arr_orderDate.Item(i)
                                Globals.ThisAddIn.Application.ActiveSheet.Range("I" & i + 2 & "").Value = arr_orderDay.Item(i)
                            End If
                        Catch ex As Exception
                            ' The Catch also runs when comparing column A with an empty string
                            ' fails, for example when the cell holds a date or a number. It then
                            ' tests against Nothing instead before writing.
                            If Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i + 2 & "").Value = Nothing Then
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Range("H" & i + 2 & "").Value = arr_orderDate.Item(i)
                                Globals.ThisAddIn.Application.ActiveSheet.Range("I" & i + 2 & "").Value = arr_orderDay.Item(i)
                            End If
                        End Try
                    Next
                Catch ex As Exception
                End Try

                Try
                    ' Removes the fallback file written when a response could not be parsed
                    ' directly, so a later run does not read stale data from it.
                    If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT" + "\test_Db.XML") Then
                        System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT" + "\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application("A1").Select()
                    ' The filter is applied from A1, so it covers the header row and the data
                    ' under it.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()

                Catch ex As Exception
                End Try
                Try
                    ' Header cells A to L are centred and reset to plain single-line layout after
                    ' the earlier formatting.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
                    ' The column-wide alignments set earlier also apply to row 1, so the header
                    ' has to be re-centred here, after them.
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                        .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                        .MergeCells = False
                    End With
                    ' Widths are fitted again because the header layout has just been reset.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Try
                    ' When no order lines were found, the new sheet is cleared and keeps only the
                    ' "No Records Found" note.
                    If DGV_DisplayAllOrders.RowCount = 0 Then
                        ' ClearContents removes the values and leaves cell formatting as it is, so
                        ' only the note in A1 remains visible.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                ' Del_EmpCol deletes each column of the active sheet with no non-blank cell. Row 1
                ' holds the headers, so a column with header text stays even when all of its data
                ' cells are empty.
                Del_EmpCol()


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
                ' Rethrown so that the outer Catch handles it, restoring Excel and showing the
                ' message.
                Throw
            End Try
        Catch ex As Exception
            ' After the message, control falls through to the closing steps below, so the form
            ' also closes after an error handled here.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
        End Try
        ' The form closes only after a completed run. The early exits above leave it open.
        GlobalVariable1.EndProgressBar()
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
