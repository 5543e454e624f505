' Builds a negative-stock report in Excel. It checks the chosen period, sends a fixed XML export
' request, parses the XML reply, and fills Dgv_Display with one row per item: its name, closing
' quantity, rate and negated value. The grid then decides the output: either a new sheet saying No
' Records Found, or a new sheet whose header row comes from the grid columns and whose body is
' pasted through the clipboard as tab-separated text. That sheet is then cut down to its useful
' columns, aligned, styled, filtered and frozen. Module-level state links the steps: RequestXML
' and gReSecFld carry the request, GFName names the sheet and the log entry, and
' Ary_Exception_NegativeStock collects every item name found.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.Drawing
Imports System.Xml


Partial Public Class Frm_NegativeStock
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole report in one pass. The catch blocks for the connection and the parsing, and
    ''' the outermost catch, each show a message and close the progress bar.
    ''' </summary>
    Public Sub NegativeStock()

        ' Screen updating stays off while the sheet is built. The connection-failure and outer
        ' catch blocks switch it back on before leaving.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date parts are compared, so equal start and end days are accepted. A start
            ' after the end stops the run before any request is sent.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' Emptied so that names from an earlier run are not mixed with this one. It is refilled
        ' below with each item name that is found.
        Ary_Exception_NegativeStock.Clear()

        Try
            Dim xmlResponse As String = Nothing
            RequestXML = Nothing
            Try
                ' The request asks for data in XML form with several display flags set to No, and
                ' alters the report inline by setting two flags, one of them item-wise.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>NegativeStock</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>No</DSPShowAllAccounts><DSPShowOpening>No</DSPShowOpening><DSPShowInwards>No</DSPShowInwards><DSPShowOutwards>No</DSPShowOutwards><ShowConsumption>No</ShowConsumption></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""NegativeStock"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: IsItemWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


                ' Keeps a copy of the request text, which is later copied into ALgReSecFld for the
                ' activity log.
                gReSecFld = RequestXML
                xmlResponse = Nothing

                xmlResponse = Response_TallyRequest()
                Try
                    ' Removes every question-mark character from the reply text before it is
                    ' parsed.
                    xmlResponse = xmlResponse.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, a String compared with Nothing using = is also true for an empty
            ' string, so an empty reply stops the run here too.
            If xmlResponse = Nothing Then
                EndProgressBar()
                MessageBox.Show("Negative Stock: No response received.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try

                ' Declare variables
                Dim nodeLists As Xml.XmlNodeList
                Dim xmlDoc As New Xml.XmlDocument
                Try
                    ' The reply is parsed straight from memory first.
                    xmlDoc.Load(New IO.StringReader(xmlResponse))
                Catch ex As Exception
                    ' If the text does not parse, GetNewXMLFile receives the raw reply and the
                    ' document is read from test_Db.XML under pfFolderPath instead. A failure
                    ' there goes to the catch below, which reports it.
                    GetNewXMLFile(xmlResponse)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path matches only a root element named ENVELOPE. Any other root
                ' yields no nodes, the grid stays empty, and the no-records sheet is produced.
                nodeLists = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim RmngTo As String = ""
                Dim ary_RmngTo_string As New ArrayList
                Dim UOM As String = ""
                Dim array_UOM As New ArrayList
                Dim Dsp_Disp_Name As String = ""

                For Each ChildNode As XmlNode In nodeLists

                    Dim index As Integer = 0


                    ' Each DSPACCNAME element directly under the envelope stands for one item, and
                    ' index counts them in document order.
                    Dim DSPACCNAM As XmlNodeList = ChildNode.SelectNodes("DSPACCNAME")

                    For Each ccn As XmlNode In DSPACCNAM
                        Dsp_Disp_Name = ""

                        Try
                            ' If DSPDISPNAME is absent, reading InnerText throws. The name stays
                            ' empty and is not added to the list, but a row can still be added for
                            ' this item.
                            Dsp_Disp_Name = ccn.SelectSingleNode("DSPDISPNAME").InnerText
                            Ary_Exception_NegativeStock.Add(Dsp_Disp_Name)
                        Catch ex As Exception
                        End Try

                        Dim n As Integer = 0
                        ' The closing-stock nodes are selected from the envelope, not from the
                        ' current item, so the full list is read again for every item.
                        Dim ChildNodeList As XmlNodeList = ChildNode.SelectNodes("DSPSTKINFO/DSPSTKCL")



                        For Each rnode As XmlNode In ChildNodeList

                            ' Pairs the item at position index with the closing-stock node at the
                            ' same position. With items A, B, C, item B (index 1) takes the second
                            ' DSPSTKCL node. An item beyond the last stock node gets no row.
                            If index = n Then

                                Dim DSPCLQTY As String = Nothing
                                Dim DSPCLRATE As String = Nothing
                                Dim DSPCLAMTA As String = Nothing


                                ' A missing sub-element leaves its variable Nothing, which shows
                                ' as a blank cell.
                                Try
                                    DSPCLQTY = rnode.SelectSingleNode("DSPCLQTY").InnerText
                                Catch ex As Exception
                                End Try

                                Try
                                    DSPCLRATE = rnode.SelectSingleNode("DSPCLRATE").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    DSPCLAMTA = rnode.SelectSingleNode("DSPCLAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                ' GFName serves as the base sheet name and as the function name in
                                ' the activity log.
                                GFName = "NegativeStock"


                                Try
                                    ' The new row is always the last one, so each cell below is
                                    ' addressed through RowCount - 1.
                                    Dgv_Display.Rows.Add()

                                    Try
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = Dsp_Disp_Name
                                    Catch ex As Exception

                                    End Try


                                    Try
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = array_UOM(index)
                                    Catch ex As Exception

                                    End Try


                                    Try
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ary_RmngTo_string(index)
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DSPCLQTY
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = DSPCLRATE
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ' A Nothing value also counts as equal to "" here, so a
                                        ' missing amount leaves the cell blank. Otherwise the
                                        ' amount is shown negated as text, e.g. 1500.00 becomes
                                        ' -1500.00.
                                        If DSPCLAMTA = "" Then
                                        Else
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = "-" + DSPCLAMTA
                                        End If
                                    Catch ex As Exception

                                    End Try

                                Catch ex As Exception
                                End Try

                            Else
                            End If

                            n = n + 1
                        Next
                        index = index + 1
                    Next

                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            GFName = "NegativeStock"
            Try
                ' On a rerun no activity entry is written. Otherwise the company name, function
                ' name, request and active workbook details are gathered before
                ' TCAAT_AddTo_Table(1) records them. Each detail that cannot be read keeps its
                ' earlier value.
                If TCAAT_Rerun_Status = "Yes" Then

                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try

                    ''Add to the table which user started the utility and when 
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
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try

            If Dgv_Display.RowCount = 0 Then
                ' The second argument of Worksheets.Add is After, so the new sheet is placed after
                ' the current active sheet and becomes the active one.
                Dim tyh1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)

                Dim sheetName As String = GFName
                Try
                    ' ListOfSheetNames turns GFName into the sheet name that is actually used.
                    Dim ListOfSheetName_Details As String = ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetName_Details
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Leaves only when naming and writing succeed. If they fail, control falls
                    ' through to the shared formatting below, whose empty-row check writes No
                    ' Records Found again.
                    Exit Sub
                Catch
                End Try
            Else
                Dim Tyh As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                Dim i As Integer
                Dim sheetName As String = GFName

                Try
                    Dim ListOfSheetName_Details As String = ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetName_Details
                Catch ex As Exception
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Grid column i goes to sheet column i + 1 in row 1, so the data pasted from row 2
                ' lines up under these headers.
                For i = 0 To Dgv_Display.Columns.Count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()

                Next

                Dim oSheet As Object

                oSheet = Globals.ThisAddIn.Application.ActiveSheet

                Dim oMissing As Object = System.Reflection.Missing.Value

                Dim xlSheet As Object = oSheet

                xlSheet.Range("A1", oMissing).EntireRow.Font.Bold = True

                Dim yu As String

                'First DataGridView's content copies to Clipboard.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' Copying without header text after SelectAll gives every grid row as
                ' tab-separated Unicode text, one line per row, ready to paste.
                Dgv_Display.SelectAll()
                yu = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                Clipboard.SetText(yu, TextDataFormat.UnicodeText)

                'The Clipboard content paste into the Excel range
                xlSheet.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, oMissing).Select()

                xlSheet.Paste()

                'Again allows the user to copy the clipboard
                Clipboard.Clear()


                xlSheet = Nothing
                releaseObject1(oSheet)

                ' Applies the tab colour, fits the columns, aligns the used range to top-left, and
                ' freezes everything above row 2 so the header row stays visible.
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

                ' Any used column wider than 80 after autofit is capped at 80 and wrapped, so long
                ' item names do not make the sheet too wide.
                For jm = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, jm + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, jm + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, jm + 1).select()
                Next

                Try
                    ' C is deleted before B. Deleting B first would shift the third grid column
                    ' into B, and the second deletion would then remove the quantity column
                    ' instead.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete()
                Catch ex As Exception

                End Try

            End If

            Try
                ' After the two deletions, A and B are aligned left and C to E to the right, which
                ' puts the numeric columns on the right.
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

                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Scans the first 50 header cells, from right to left, and applies the Comma style
                ' to each whole column whose header is exactly Rate or Value.
                For icol = 50 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, icol).Value = "Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(icol).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, icol).Value = "Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(icol).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Next icol

            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is set on the region around A1, which is the header row and the
                ' pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' If A2 to E2 are all empty, no data row made it onto the sheet. The whole sheet
                ' is then cleared and replaced by the No Records Found message.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                End If
            Catch ex As Exception

            End Try
            ' Row 1 is centred last, after the column alignments above, so the headers stay
            ' centred.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select
            Catch ex As Exception

            End Try

            ' These two settings are left off when the method returns normally.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            EndProgressBar()

        Catch ex As Exception

            ' A failure anywhere in the steps above ends here, and screen updating is turned back
            ' on before the message has been dismissed.
            EndProgressBar()
            MessageBox.Show("Negative Stock: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()

        End Try

    End Sub


End Class
