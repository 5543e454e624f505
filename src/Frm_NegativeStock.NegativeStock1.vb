' Runs the Negative Stock check from the form: it sends a Tally XML export request for the
' NegativeStock report over an April-to-March year, parses the reply, and fills Dgv_Display with
' one row per item holding its name, closing quantity, rate and negated closing value. The grid is
' then pasted through the clipboard into a new worksheet placed after the active one, where it is
' formatted, stripped of the grid's second and third columns, and filtered. Shared state carries
' the run: NSYearStartYear sets the period, gReSecFld and GFName feed the activity log and sheet
' name, and Ary_Exception_NegativeStock collects item names. Most steps sit in their own Try
' blocks with empty handlers, so a failing step is skipped and the run goes on, while a Tally
' connection failure, an empty reply or an XML load failure ends it early with a message.
Imports System.IO
Imports System.Xml
Imports System.Threading.Thread
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_NegativeStock
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows are appended to Dgv_Display and the grid is never cleared here, so its columns must
    ''' already exist and any earlier rows are kept and exported along with the new ones.
    ''' </summary>
    Sub NegativeStock1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim NSYearEndYear As String = Nothing
        ' The period always spans one April-to-March year: a start year N gives an end year N+1,
        ' so the request covers 01-Apr-N through 31-Mar-(N+1).
        NSYearEndYear = CStr(NSYearStartYear + 1)
        Try
            ' The two pickers are only checked against each other here; their dates are not put
            ' into the request, which uses the fixed year above.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : GoTo exitprocess
            End If
        Catch ex As Exception
        End Try

        ' Cleared so the list holds only this run's item names, which are added below as each
        ' DSPACCNAME is read.
        Ary_Exception_NegativeStock.Clear()

Line1:  Try
            Dim rough1 As String = Nothing
            RequestXML = Nothing
            Try
                ' The TDL block modifies the NegativeStock report for this request only, turning
                ' on item-wise output and setting SVFROMDATE and SVTODATE, so the reply carries
                ' one DSPACCNAME entry per item with a matching closing-stock entry.
                RequestXML = "<ENVELOPE>" & "<HEADER>" & " <VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>DATA</TYPE>" & "<ID>NegativeStock</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & "<DSPShowOpening>No</DSPShowOpening>" & "<DSPShowInwards>No</DSPShowInwards>" & "<DSPShowOutwards>No</DSPShowOutwards>" & "<ShowConsumption>No</ShowConsumption>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=" & Chr(34) & "NegativeStock" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" & "<ADD> SET: IsItemWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" & "<ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & NSYearStartYear & Chr(34) & "</ADD>" & "<ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & NSYearEndYear & Chr(34) & "</ADD>" & "</REPORT>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>" & ""
                ' Kept so the activity log can record the exact request sent (copied to
                ' ALgReSecFld further down).
                gReSecFld = RequestXML
                rough1 = Nothing
                rough1 = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws, the error is swallowed and rough1
                    ' stays Nothing, so the run stops at the no-data check below instead of
                    ' failing here.
                    rough1 = rough1.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch Tallyex As Exception
                ' Any failure while building or sending the request is reported as a connection
                ' error; screen updating is restored and the method returns before the grid or
                ' workbook is touched.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & Tallyex.Message, "eCAAT",
                       MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' With a String operand, = Nothing also matches an empty string, so both a missing and
            ' an empty reply end the run here.
            If rough1 = Nothing Then
                EndProgressBar()
                MessageBox.Show("Negative Stock: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                Dim xmldoc1 As New XmlDocument
                Try
                    ' If the text does not parse directly, it goes through GetNewXMLFile and is
                    ' loaded from test_Db.XML under pfFolderPath. If that load also fails, the
                    ' outer Catch shows the error and ends the run.
                    xmldoc1.Load(New IO.StringReader(rough1))
                Catch ex As Exception
                    GetNewXMLFile(rough1)
                    xmldoc1.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim xmlnode1 As XmlNodeList
                ' "/ENVELOPE" is an absolute path, so it matches the document root only when the
                ' root element is ENVELOPE; with any other root no rows are added and the
                ' empty-grid branch runs.
                xmlnode1 = xmldoc1.DocumentElement.SelectNodes("/ENVELOPE")

                Dim LeName As String = "" : Dim LeNameArray As New ArrayList
                Dim LeQty As String = "" : Dim LeQtyArray As New ArrayList
                Dim LeState As String = ""

                For Each xmlnod As XmlNode In xmlnode1


                    Dim LeVCCount As Integer = 0
                    ' Each DSPACCNAME child is one item, and LeVCCount records its position among
                    ' them so it can be paired with a closing-stock node by index.
                    Dim testLevel As XmlNodeList = xmlnod.SelectNodes("DSPACCNAME")
                    For Each xmlnod2 As XmlNode In testLevel

                        LeState = ""
                        Try

                            LeState = xmlnod2.SelectSingleNode("DSPDISPNAME").InnerText
                            Ary_Exception_NegativeStock.Add(LeState)

                        Catch ex As Exception
                        End Try

                        Dim LeBatchCount As Integer = 0
                        ' Every item rescans all DSPSTKINFO/DSPSTKCL nodes of the envelope and
                        ' uses only the one whose position equals LeVCCount, e.g. for the third
                        ' item (LeVCCount 2) nodes 0 and 1 are skipped, node 2 is read, and the
                        ' later nodes are skipped because LeBatchCount has moved past 2.
                        Dim testLevel1 As XmlNodeList = xmlnod.SelectNodes("DSPSTKINFO/DSPSTKCL")
                        For Each xmlnod3 As XmlNode In testLevel1
                            If LeVCCount <> LeBatchCount Then
                                LeBatchCount = LeBatchCount + 1
                                Continue For
                            End If
                            Dim LeCA As String = Nothing : Dim LeCR As String = Nothing : Dim LeCV As String = Nothing

                            Try
                                ' A missing child makes SelectSingleNode return Nothing, so
                                ' InnerText throws; the error is swallowed, the value stays
                                ' Nothing, and the matching cell is left empty.
                                LeCA = xmlnod3.SelectSingleNode("DSPCLQTY").InnerText
                            Catch ex As Exception
                            End Try

                            Try
                                LeCR = xmlnod3.SelectSingleNode("DSPCLRATE").InnerText
                            Catch ex As Exception
                            End Try

                            Try
                                LeCV = xmlnod3.SelectSingleNode("DSPCLAMTA").InnerText
                            Catch ex As Exception
                            End Try

                            GFName = "NegativeStock_Custom"
                            Try
                                ' One row is added for each item that has a closing-stock node at
                                ' its position, so an item with no such node produces no row.
                                Dgv_Display.Rows.Add()
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LeState
                                Catch ex As Exception
                                End Try
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = LeQtyArray(LeVCCount)
                                Catch ex As Exception
                                End Try
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = LeNameArray(LeVCCount)
                                Catch ex As Exception
                                End Try
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = LeCA
                                Catch ex As Exception
                                End Try
                                Try
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = LeCR
                                Catch ex As Exception
                                End Try

                                Try
                                    ' An empty or Nothing value leaves the cell blank; otherwise
                                    ' the text gets a leading minus, e.g. "1250.00" becomes
                                    ' "-1250.00".
                                    If LeCV = "" Then
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = "-" & LeCV
                                    End If
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                            LeBatchCount = LeBatchCount + 1
                        Next
                        LeVCCount = LeVCCount + 1
                    Next

                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            GFName = "NegativeStock_Custom"
            Try
                ' On a rerun nothing is logged; otherwise the log values are gathered and passed
                ' on through TCAAT_AddTo_Table(1).
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try
                        ' These are read before the output sheet is added, so they name the
                        ' workbook and sheet that were active when the run started.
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
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try
            If Dgv_Display.RowCount = 0 Then

                ' Passing only the After argument puts the new sheet directly after the active one
                ' and makes it active, so every later ActiveSheet call works on it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tempWSName1 = GFName
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(tempWSName1)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' This exit skips all later formatting; if naming or writing fails, the Catch
                    ' falls through to the shared formatting steps below instead.
                    Exit Sub
                Catch ex As Exception
                End Try
            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tempWSName1 = GFName
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(tempWSName1)
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 takes the grid's header texts because the clipboard copy below leaves
                ' headers out.
                For i = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
                Next
                Dim ws = Globals.ThisAddIn.Application.ActiveSheet
                ws.Range("A1").EntireRow.Font.Bold = True
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                ' The grid is selected and copied as Unicode text so a single Paste fills the
                ' sheet, which is quicker than writing each cell through Excel.
                Dim oDataObject As DataObject = Dgv_Display.GetClipboardContent()
                Dim sCopiedData As String = TryCast(oDataObject.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(sCopiedData, TextDataFormat.UnicodeText)
                ' The target starts at A2 and spans ColumnCount columns and RowCount rows, e.g. 6
                ' columns and 10 rows give A2 through row 11 of the sixth column's letter.
                ws.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                ws.Paste()
                ' The clipboard is cleared once the paste is done so the copied grid text is not
                ' left on it.
                Clipboard.Clear()
                releaseObject1(ws)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Each used column wider than 80 is capped at 80 and set to wrap so long item
                ' names do not make the sheet too wide.
                For K1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, K1 + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, K1 + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, K1 + 1).select()
                Next

                Try
                    ' C is deleted before B because deleting B first would shift the old column D
                    ' into C and remove the wrong data; these two are the grid's second and third
                    ' columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete()
                Catch ex As Exception
                End Try
            End If

            Try
                ' The ranges refer to the layout after the deletions: A and B are left-aligned and
                ' C through E right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                ' Only the first 50 header cells are checked; any column headed "Rate" or "Value"
                ' gets the Comma style.
                For Row As Integer = 50 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Row).Value = "Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Row).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Row).Value = "Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Row).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Next
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName() : HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' Covers a grid that had rows but wrote nothing to the first data row; the whole
                ' sheet is then cleared and marked as having no records.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And _
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And _
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And _
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And _
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 is the full worksheet grid of current Excel versions, so every
                    ' cell is cleared.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Alerts and screen updating stay off while the header row is centred.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' Any other error ends the run with a message and restores screen updating.
            EndProgressBar()
            MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try

        Exit Sub
' Reached only from the date check at the start; the normal path leaves through the Exit Sub just
' above.
exitprocess:
    End Sub

End Class
