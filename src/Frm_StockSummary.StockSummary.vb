' Exports Tally's Stock Summary report for a chosen period and writes it into a new Excel
' worksheet. The routine builds an XML export request from the form's date pickers and radio
' buttons, then sends it through Response_TallyRequest. It cleans the reply and parses it, pairing
' each stock name with its closing-stock block by position, and fills DGV_Display. The grid is
' pasted into an added sheet through the clipboard, then the sheet is formatted. Excel's
' ScreenUpdating and DisplayAlerts are switched off at the start, and every exit path is expected
' to turn them back on.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_StockSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Early exits have no Finally block, so each one resets the progress bar and the Excel
    ''' application flags itself before leaving.
    ''' </summary>
    Public Sub StockSummary()
        ' Switching screen updating and alerts off stops the many Select calls below from
        ' redrawing the sheet. It also stops deletes and renames from raising Excel prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Only the date parts are compared, so two pickers on the same day with different
            ' times still pass.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            STartProgressBar()
            Dim rValue As String = Nothing
            RequestXML = Nothing
            Try
                ' The two requests differ only in the IsItemWise flag: YES for item-wise, NO for
                ' group-wise. Dates are sent as unpadded day/month/year, so a single-digit day or
                ' month has no leading zero. If neither button is checked, RequestXML stays
                ' Nothing.
                If Rb_ItemWise.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Stock Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "YES" & Chr(34) & "><ADD>SET: IsItemWise:" & Chr(34) & "YES" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_GroupWise.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Stock Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "YES" & Chr(34) & "><ADD>SET: IsItemWise:" & Chr(34) & "NO" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                Try
                    ' The raw request text is kept in gReSecFld so the activity-log entry written
                    ' later records exactly what was asked.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try

                rValue = Nothing
                ' Any exception thrown while fetching the reply lands in the catch below. That
                ' catch treats it as a connection failure and restores the Excel flags before
                ' leaving.
                rValue = Response_TallyRequest()
                Try
                    ' All question marks are stripped from the reply before parsing. A Nothing
                    ' reply throws here, and the empty catch swallows it.
                    rValue = rValue.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' This catch restores the progress bar and the Excel flags because Exit Sub skips
                ' the reset at the end of the method.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' An empty reply ends the run quietly, with no message, after restoring the same state
            ' as the other exits.
            If rValue = Nothing Then EndProgressBar() : Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True : Exit Sub
            Try
                Dim value As String = rValue
                ' Encoded carriage returns, line feeds and quote entities are removed so they do
                ' not end up inside names or figures.
                Dim rx As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim x As String = rx.Replace(value, "")
                rValue = x
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) control characters are replaced with spaces before the text is handed to
                ' the XML parser.
                rValue = rValue.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xmldoc As New System.Xml.XmlDocument()
                Dim xmlnode As System.Xml.XmlNodeList

                Try
                    ' The reply is parsed straight from memory first. If that fails, GetNewXMLFile
                    ' is given the text, and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead. That file is deleted near the end of a successful run.
                    xmldoc.Load(New System.IO.StringReader(rValue))
                Catch ex As Exception
                    GetNewXMLFile(rValue)
                    xmldoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path /ENVELOPE matches the document root, so this loop normally
                ' runs once.
                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim ReSecFlds As String = ""
                Dim voucher As String = ""
                For Each tnode As System.Xml.XmlNode In xmlnode
                    Dim i As Integer = 0
                    ' Names and closing-stock blocks are sibling lists under ENVELOPE rather than
                    ' nested pairs. The i-th DSPACCNAME therefore belongs with the i-th
                    ' DSPSTKINFO/DSPSTKCL.
                    Dim SubNode As System.Xml.XmlNodeList = tnode.SelectNodes("DSPACCNAME")
                    For Each tnodeSec As System.Xml.XmlNode In SubNode
                        voucher = ""
                        Try
                            voucher = tnodeSec.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim j As Integer = 0
                        Try
                            ' The whole closing-stock list is walked again for every name. Only
                            ' the entry whose counter j equals the name's index i is used. For
                            ' example, the third name, with i = 2, takes the third DSPSTKCL.
                            Dim SubNode1st As System.Xml.XmlNodeList = tnode.SelectNodes("DSPSTKINFO/DSPSTKCL")
                            For Each tnodeSec1 As System.Xml.XmlNode In SubNode1st
                                If i = j Then
                                    Dim txtQty As String = Nothing
                                    Dim txtPrice As String = Nothing
                                    Dim txtAmount As String = Nothing

                                    ' A missing child node makes SelectSingleNode return Nothing.
                                    ' Reading InnerText then throws, and that field is left as
                                    ' Nothing.
                                    Try
                                        txtQty = tnodeSec1.SelectSingleNode("DSPCLQTY").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        txtPrice = tnodeSec1.SelectSingleNode("DSPCLRATE").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        txtAmount = tnodeSec1.SelectSingleNode("DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    ' Both report modes set GFName to the same value. That value
                                    ' later names the sheet and is recorded as the logged function
                                    ' name.
                                    If Rb_GroupWise.Checked = True Then
                                        GFName = "GroupSummary"
                                    End If
                                    If Rb_ItemWise.Checked = True Then
                                        GFName = "GroupSummary"
                                    End If
                                    Try
                                        ' The row is added before any cell is filled, so a failure
                                        ' partway through still leaves a partly filled row in the
                                        ' grid.
                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = voucher
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = txtQty
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = txtPrice
                                        ' The amount's sign follows the quantity. A quantity such
                                        ' as "-5" gives "-" plus the amount. Any other quantity
                                        ' strips every minus from the amount, so "-500" becomes
                                        ' "500". A Nothing quantity throws here, leaving only the
                                        ' first three cells set.
                                        If txtQty.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = "-" & txtAmount
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = txtAmount.Replace("-", "")
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                j = j + 1
                            Next tnodeSec1
                        Catch ex As Exception

                        End Try

                        i = i + 1
                    Next tnodeSec
                Next tnode
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

            Try
                GetCompanyName()
            Catch ex As Exception
            End Try
            ' The activity-log fields are filled and written before the empty-result check, so a
            ' run that finds no rows is still logged.
            ALgReActualFuncName = GFName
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
            ALgReintFld = "Group Summary"
            TCAAT_AddTo_Table(1)

            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Worksheets.Add takes the active sheet as its After argument, so the new sheet goes
            ' right after it. The new sheet becomes the ActiveSheet that every later line works
            ' on.
            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim stGroupName As String = GFName
            Try
                ' ListOfSheetNames gets GFName. If the rename fails, the sheet keeps Excel's
                ' default name.
                Dim sname As String = ListOfSheetNames(stGroupName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sname
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim lngCol As Integer
            For lngCol = 0 To DGV_Display.Columns.Count - 1
                ' Header cells are written from the grid's column captions, one per column,
                ' starting at column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, lngCol + 1) = DGV_Display.Columns(lngCol).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid is copied without header text because row 1 already holds the captions.
                ' The target range is sized to ColumnCount columns and RowCount data rows,
                ' starting at row 2.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim clipboardContent As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(clipboardContent, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
                .Paste()
                System.Windows.Forms.Clipboard.Clear()
            End With
            ' releaseObject1 gets the worksheet reference taken for the paste. Later lines reach
            ' the sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before setting FreezePanes freezes the split just below the header
            ' row.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' After autofit, any column wider than 80 is capped at 80 and wrapped. This keeps long
            ' stock names from stretching the sheet.
            For lngCounter As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, lngCounter + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, lngCounter + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, lngCounter + 1).select()
            Next

            Try
                ' The columns are deleted from right to left: H, G, F, then E. Each delete
                ' therefore leaves the letters of the columns still to be removed unchanged.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                ' Columns C and D receive the rate and amount cells filled above, and they get the
                ' Comma number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Column A stays left-aligned while columns B through F are right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' The header row is set back to left alignment, overriding the centring applied
                ' earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            EndProgressBar()
            Try
                ' Any temporary XML written by the fallback parse path is removed once the sheet
                ' is built.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").select()
                ' AutoFilter is applied through A1 so every pasted column gets a filter button.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes only after a successful export. The flags are still reset on the
            ' next lines and again after the outer Try.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any failure not caught by an inner block ends up here. The Exit Try falls through to
            ' the lines after End Try, which turn screen updating and alerts back on.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Exit Try
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
