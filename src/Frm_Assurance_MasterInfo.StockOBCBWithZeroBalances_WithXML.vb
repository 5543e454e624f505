' Builds an Excel worksheet of closing stock balances per stock item. It reads stock group names
' over ODBC, then requests a Stock Summary export as XML, cleans the response text, and walks each
' ENVELOPE, pairing every DSPACCNAME with the DSPSTKCL node at the same position. Names that match
' a stock group are not written as rows but remembered, so each following item row carries that
' group name. The rows gathered in Dgv_StockSummary are pasted through the clipboard into a new
' sheet and formatted. The group column is then moved to B, rows are filtered on the amount and
' deleted, and a sheet left with no data rows is reset to a single notice.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.Odbc
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop.Excel
Imports System.Threading.Thread
Imports System.Web
Imports Mixpanel
Imports Microsoft.Office.Core
Imports WExcel = Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "Common Function"
    ''' <summary>
    ''' Works in three phases that share form state (RequestXML, GFName, pfFolderPath,
    ''' Dgv_StockSummary): read group names, parse the export into grid rows, write the grid to
    ''' Excel. Rows are appended to Dgv_StockSummary without clearing it first, so any rows already
    ''' in the grid are pasted too.
    ''' </summary>
    Sub StockOBCBWithZeroBalances_WithXML()
        ' Holds the stock group names. The parse phase matches names against it with an exact,
        ' case-sensitive Contains to tell groups from items.
        Dim ArrLst_Items = New ArrayList
        processThread.Show("Loading Group Summary Results...Please Wait")
        Try
            Dim cnODB = New OdbcConnection
            Dim dt As New DataTable
            'Database Connectivity    
            Try
                ' Chooses the DSN by process bitness: a 4-byte IntPtr means 32-bit, 8 bytes means
                ' 64-bit. Otherwise the connection has no string and Open throws. The outer catch
                ' then leaves the group list empty, so every name becomes an item row.
                If IntPtr.Size = 4 Then
                    cnODB = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then 'For 64 bit
                    cnODB = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' The query returns a single column, one group name per row, which is read below as
            ' r(0).
            Dim sql As String = "Select $Name from StockGroup"
            cnODB.Open()
            ' Finally closes the connection even when Fill throws. The exception then reaches the
            ' outer catch, and the group list stays empty.
            Try
                Dim da As OdbcDataAdapter = New OdbcDataAdapter(sql, cnODB)
                da.Fill(dt)
            Finally
                cnODB.Close()
            End Try
            ArrLst_Items.Clear()
            For Each r As DataRow In dt.Rows
                ArrLst_Items.Add(r(0))
            Next
        Catch ex As Exception
        End Try
        Try
            Dim TallyRevert As String = Nothing
            ' RequestXML is set on the form before Response_TallyRequest is called. It asks for
            ' the Stock Summary report as XML, with EXPLODEFLAG YES and IsItemWise set to NO.
            RequestXML = Nothing
            Try
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>YES</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""YES""><ADD>SET: IsItemWise:""NO""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                TallyRevert = Nothing
                TallyRevert = Response_TallyRequest()
                Try
                    'Replacing the ? symbol in Tally Response
                    TallyRevert = TallyRevert.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failure while building or sending the request ends the progress display, turns
                ' Excel screen updating back on, reports the error and abandons the whole run.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB a string compared with Nothing is also equal when it is "", so an empty
            ' response stops here as well.
            If TallyRevert = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim str As String = TallyRevert
                ' Strips encoded CR/LF pairs, lone CR or LF and &quot; entities before parsing.
                ' For example "A&#13;&#10;B" becomes "AB".
                Dim regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim str2 As String = regex.Replace(str, "")
                TallyRevert = str2
            Catch ex As Exception
            End Try
            Try
                ' Replaces the Chr(5) control character with a space, because XML 1.0 does not
                ' allow that character and the load would fail on it.
                TallyRevert = TallyRevert.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim xmlDoc As New XmlDocument()
                Try
                    ' Parses the cleaned text directly. If that throws, GetNewXMLFile is called
                    ' with the same text and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead. That file is deleted near the end.
                    xmlDoc.Load(New StringReader(TallyRevert))
                Catch ex As Exception
                    GetNewXMLFile(TallyRevert)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim Root = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim GrpName As String = ""
                Dim str_ItemName As String = ""
                Dim GotGrp As String = Nothing
                For Each Env As XmlNode In Root
                    ' slNo is the position of the current DSPACCNAME within this envelope and
                    ' restarts at 0 for each envelope.
                    Dim slNo As Integer = 0
                    'The Least level of a Group to be considered as an item from Group Summary -> DSPACCNAME->DSPDISPNAME as Item
                    For Each GS As XmlNode In Env.SelectNodes("DSPACCNAME")
                        str_ItemName = ""
                        Try
                            str_ItemName = GS.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim slQtD As Integer = 0
                        Try
                            ' Pairs names and balances by position: every DSPSTKCL is scanned, but
                            ' only the one whose index slQtD equals slNo is used. For example, the
                            ' third name (slNo = 2) takes its quantity, rate and amount from the
                            ' third DSPSTKCL.
                            For Each Qtr As XmlNode In Env.SelectNodes("DSPSTKINFO/DSPSTKCL")
                                If slNo = slQtD Then
                                    Dim Qty As String = Nothing
                                    Dim Rate As String = Nothing
                                    Dim Amount As String = Nothing
                                    Try
                                        Qty = Qtr.SelectSingleNode("DSPCLQTY").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Rate = Qtr.SelectSingleNode("DSPCLRATE").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Amount = Qtr.SelectSingleNode("DSPCLAMTA").InnerText
                                    Catch ex As Exception
                                    End Try

                                    ' Set here so that a parse failure reported by the outer catch
                                    ' names this stage.
                                    GFName = "StockOBCBCrBal"
                                    Try
                                        ' A name found in the group list becomes the current group
                                        ' and produces no row. Each later item gets that group in
                                        ' cell 4 until another group name appears. Items that come
                                        ' before the first group get Nothing.
                                        If ArrLst_Items.Contains(str_ItemName) Then
                                            GotGrp = str_ItemName
                                        Else
                                            Dgv_StockSummary.Rows.Add()
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(0).Value = str_ItemName
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(1).Value = Qty
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(2).Value = Rate
                                            ' The amount's sign follows the quantity. Quantity
                                            ' "-5" with amount "250.00" gives "-250.00", and
                                            ' quantity "5" with amount "-250.00" gives "250.00".
                                            If Qty.Contains("-") Then
                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = "-" & Amount
                                            Else
                                                Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(3).Value = Amount.Replace("-", "")
                                            End If
                                            Dgv_StockSummary.Rows(Dgv_StockSummary.RowCount - 1).Cells(4).Value = GotGrp
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                slQtD = slQtD + 1
                            Next
                        Catch ex As Exception
                        End Try
                        ' Advances after every name, whether it added a row or was a group, so
                        ' positional pairing stays aligned.
                        slNo = slNo + 1
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(GFName & ":" & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

            ' From here GFName is used as the worksheet name.
            GFName = "LL_StockOBCBWithCrZeroBal"
            ' With no rows collected, a sheet named GFName receives only a bold "No Record Found"
            ' in A1.
            If Dgv_StockSummary.RowCount = 0 Then
                ' Passing only the After argument inserts the new sheet after the active one and
                ' activates it, so ActiveSheet refers to the new sheet from here on.
                Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim WorksheetNAME = GFName
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = WorksheetNAME
                Catch ex As Exception
                End Try
                NewSheet.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim WorksheetNAME = GFName
                Try
                    Dim WorksheetNAME2 = ListOfSheetNames(WorksheetNAME)
                    ' Names the sheet "Vch_" plus the result of ListOfSheetNames. If renaming
                    ' fails, Excel's default name stays.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & WorksheetNAME2
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 takes the grid's column headers, so the data paste begins on row 2.
                For i = 0 To Dgv_StockSummary.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_StockSummary.Columns(i).HeaderText.ToString
                Next
                Dim ObjWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With ObjWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Copying without header text puts only the data rows on the clipboard as
                    ' tab-separated Unicode text, which Excel splits into cells on paste.
                    Dgv_StockSummary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_StockSummary.SelectAll()
                    Dim dataString As String = TryCast(Dgv_StockSummary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataString, TextDataFormat.UnicodeText)
                    ' The paste range runs from A2 to the column given by ConvertToLetter for the
                    ' column count, on row RowCount + 1. For example, 10 grid rows end on row 11.
                    .Range("A2:" & ConvertToLetter(Dgv_StockSummary.ColumnCount) & Dgv_StockSummary.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(ObjWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                'Autofit the Columns in excel sheet
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                'ReArrangement
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                'Height width change
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Caps any column wider than 80 at 80 and wraps its text, so long names do not
                ' make the sheet excessively wide.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next
            End If
            Try
                ' Columns C:D still hold rate and amount here, before the group column is moved,
                ' and they get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Name column left, quantity, rate and amount right, group left. The column
                ' letters match the layout before the move further down.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Left-aligns the header row, replacing the centering applied earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            'FILTER APPLY to Excel Sheets
            Try
                ' Adds filter dropdowns to the header row through the selection at A1.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' Removes the temporary file read by the fallback parse, if it exists.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                ' Cuts the group column E and inserts it before B, giving the order name, group,
                ' quantity, rate, amount.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Catch ex As Exception
            End Try
            Try
                ' Selects rows 2 through the used-range row count, filters field 5 (the amount,
                ' after the move) for values <= 0, deletes the selected rows and then clears the
                ' filter with ShowAllData.
                Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rowcount & "").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$E$" & rowcount & "").AutoFilter(Field:=5, Criteria1:="<=0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any error in the export and formatting steps ends the progress display and skips the
            ' rest of that block. The empty-sheet check below still runs.
            EndProgressBar()
        End Try
        Try
            ' If the first five cells of row 2 are all empty, no data rows remain, either because
            ' none were pasted or because all were deleted. The whole sheet is cleared and only
            ' "No Records Found" is left in A1.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            End If
        Catch ex As Exception
        End Try
        ' Leaves A1 selected on the active sheet.
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
    End Sub
#End Region

End Class
'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
