' Lists ledgers that carry no opening, debit, credit or closing amount in a Tally trial-balance
' export, and writes them to a new Excel worksheet. UnUsedLedgersList sends an XML export request
' through GlobalVariable1.Response_TallyRequest and parses the reply. It pairs each DSPACCNAME
' with the DSPACCINFO at the same position and loads the pairs into Dgv_Display. The grid is then
' pasted into a new sheet through the clipboard, and everything but the ledger-name column and the
' non-blank rows is removed. The method shares state with the rest of the add-in through globals
' such as gReSecFld, the activity-log fields, Act_ShtName and Deleted_ShtName1.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Partial Public Class Frm_Queries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid must be filled completely before any Excel work begins, because the sheet is built
    ''' by pasting the grid's contents. Unused ledgers keep their name in the grid, and every other
    ''' row is left blank so that Excel can delete it later.
    ''' </summary>
    Public Sub UnUsedLedgersList()
        ' Screen updating stays off while the sheet is built; it is turned back on in the error
        ' paths and at the normal end of the method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' ListOfLedgers runs first, and any failure in it is ignored so that the query still
            ' runs.
            ListOfLedgers()
        Catch ex As Exception

        End Try
        ' The grid is cleared so it holds only this run's rows; the RowCount checks further down
        ' depend on this.
        Dgv_Display.Rows.Clear()

        Dim ChecklatestResponse1 As String = Nothing
        RequestXML = Nothing

        Try

            ' Asks Tally for the Trial Balance in XML, with opening, closing, all-account and
            ' transaction amounts shown. The inline TDL modifies the report to set ExplodeFlag No
            ' and IsLedgerWise Yes, so that ledgers rather than groups are listed.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>" + "Trial Balance" + "</ID></HEADER>" + "<BODY><DESC><STATICVARIABLES>" + "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>Yes</DSPShowOpening><DSPShowClosing>Yes</DSPShowClosing><DSPShowAllAccounts>Yes</DSPShowAllAccounts><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE>" +
            "<REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""No""</ADD><ADD>  SET: IsLedgerWise :""Yes""</ADD></REPORT>" +
            "</TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ' The request text is kept in gReSecFld, because the call below takes no arguments.
            ' The same value is copied into the activity log later as ALgReSecFld.
            gReSecFld = RequestXML
            ChecklatestResponse1 = Nothing
            ChecklatestResponse1 = GlobalVariable1.Response_TallyRequest()
            Try
                ' Strips "?" characters from the reply. The Try absorbs the exception raised when
                ' the reply is Nothing.
                ChecklatestResponse1 = ChecklatestResponse1.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' A failed request closes the progress bar, restores screen updating and reports the
            ' error before any sheet is touched.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        ' In VB a String compared with Nothing is also True for "", so an empty reply ends the
        ' method here without a message, and the form stays open.
        If ChecklatestResponse1 = Nothing Or ChecklatestResponse1 = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            Try

                ' Chr(5) is a control character that XML 1.0 does not allow, so it is replaced
                ' before parsing; otherwise XmlDocument.Load would throw and fall into the error
                ' handler.
                ChecklatestResponse1 = ChecklatestResponse1.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xml As XmlDocument
                xml = New XmlDocument()
                xml.Load(New StringReader(ChecklatestResponse1))

                Dim xmlnode As XmlNodeList
                ' The absolute path matches only the root element when that element is ENVELOPE,
                ' so the outer loop runs at most once.
                xmlnode = xml.DocumentElement.SelectNodes("/ENVELOPE")
                Dim AccName As String = ""
                Dim OpBal As String = ""
                Dim CloseBal As String = ""

                Dim Accname_loopcount As Integer
                For Each node As XmlNode In xmlnode
                    ' Accname_loopcount is the position of the current DSPACCNAME among its
                    ' siblings, and it is used to find the matching DSPACCINFO.
                    Accname_loopcount = 0
                    ' Names and amounts arrive as flat sibling sequences, so the nth name belongs
                    ' to the nth info block. For example, the third name (index 2) is matched with
                    ' the info block where loopcount reaches 2. The info list is rescanned for
                    ' every name.
                    For Each node1 As XmlNode In node.SelectNodes("DSPACCNAME")
                        AccName = ""
                        Try
                            ' A name block without DSPDISPNAME leaves AccName as "", which still
                            ' produces a row.
                            AccName = node1.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim loopcount As Integer = 0
                        Try
                            For Each node2 As XmlNode In node.SelectNodes("DSPACCINFO")
                                ' A row is added only when the positions match, so each name
                                ' yields at most one row.
                                If Accname_loopcount = loopcount Then

                                    Dim OpenBal As String = Nothing
                                    Dim CloseBall As String = Nothing
                                    Dim drBall As String = Nothing
                                    Dim crBall As String = Nothing
                                    Try
                                        ' A missing amount element leaves the value as Nothing;
                                        ' the separate Try blocks keep one missing amount from
                                        ' losing the others.
                                        OpenBal = node2.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        drBall = node2.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        crBall = node2.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText

                                    Catch ex As Exception

                                    End Try

                                    Try
                                        CloseBall = node2.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                    Catch ex As Exception

                                    End Try
                                    ' Rows(RowCount - 1) refers to the row just appended.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = AccName
                                    ' Concatenating "" turns Nothing into "" so that Replace
                                    ' cannot fail. The minus sign is dropped from the opening,
                                    ' debit and closing amounts, so "-1500.00" becomes "1500.00".
                                    ' The credit amount is stored unchanged.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = (OpenBal & "").Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = (drBall & "").Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = crBall
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = (CloseBall & "").Replace("-", "")

                                    ' A ledger counts as unused only when all four amount cells
                                    ' are empty, and it then keeps its name. Any amount blanks the
                                    ' whole row instead of removing it; for example, a ledger with
                                    ' a closing amount of 500 becomes an empty row, which Excel
                                    ' deletes later as a blank.
                                    If (Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = AccName
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If
                                    ' The Profit & Loss ledger is blanked even when it has no
                                    ' amounts, so it is never reported.
                                    If AccName.Contains("Profit & Loss A/c") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                    End If
                                End If

                                loopcount = loopcount + 1
                            Next
                        Catch ex As Exception

                        End Try

                        Accname_loopcount = Accname_loopcount + 1
                    Next
                Next
                ' Every column after the name column is right-aligned.
                For i As Integer = 1 To Dgv_Display.Columns.Count - 1
                    Dgv_Display.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
                GlobalVariable1.GFName = "Queries_UnusedLedgers"
                Try
                    ' On a rerun the activity log is skipped; otherwise the function name, the
                    ' request fields and the active workbook and sheet are recorded.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        'Activity-Log
                        ALgReActualFuncName = "Queries_UnusedLedgers"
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
                        ALgReintFld = "Queries"
                        ' Writes the gathered activity-log fields with argument 1.
                        GlobalVariable1.TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try
                ' RowCount is 0 only when no name/info pairs were parsed. Blank rows still count,
                ' so a report where every ledger has amounts goes to the Else branch and is caught
                ' by the row-2 check there.
                If Dgv_Display.RowCount = 0 Then
                    ' Worksheets.Add with an After argument inserts the new sheet after the active
                    ' one and makes it active, so every later ActiveSheet refers to the new sheet.
                    Dim addSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim FunName = "UnusedLedgers"
                    Try
                        Dim SheetName = GlobalVariable1.ListOfSheetNames(FunName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & SheetName
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                        Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        ' The method returns here without saving the workbook or closing the form.
                        Exit Sub
                    Catch ex As Exception
                    End Try

                Else
                    Try
                        Dim addSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                        Dim FunName = "UnusedLedgers"
                        Dim SheetName = ""
                        Try


                            SheetName = GlobalVariable1.ListOfSheetNames(FunName)
                            ' If Excel rejects the name, for example because it is a duplicate,
                            ' the current minute is appended; at 10:07 the name becomes "Mst" &
                            ' SheetName & "_7".
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst" & SheetName
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst" & SheetName & "_" & (Now.Minute)
                        End Try
                        Try
                            GlobalVariable1.Delimiters()
                        Catch ex As Exception
                        End Try
                        ' Row 1 receives the grid's column headers, so the pasted data begins at
                        ' row 2.
                        For j As Integer = 0 To Dgv_Display.Columns.Count - 1
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = Dgv_Display.Columns(j).HeaderText.ToString
                        Next
                        Dim wsCpy = Globals.ThisAddIn.Application.ActiveSheet
                        Dim missing As Object = Reflection.Missing.Value
                        With wsCpy
                            .Range("A1", missing).EntireRow.Font.Bold = True
                            ' The grid is copied without its headers as Unicode tab-separated text
                            ' and pasted into a block that starts at A2. For 5 columns and 40 rows
                            ' the block is A2:E41. This replaces whatever was on the clipboard,
                            ' and the clipboard is cleared afterwards.
                            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                            Dgv_Display.SelectAll()
                            Dim dataObj As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                            System.Windows.Forms.Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
                            .Range("A" & 2 & ":" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), missing).Select()
                            .Paste()
                            System.Windows.Forms.Clipboard.Clear()

                        End With
                        releaseObject1(wsCpy)
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        ' After autofit, any column wider than 80 is capped at 80.
                        For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                        Next
                        Try
                            ' Columns are deleted from G back to B so that each letter still names
                            ' its original column; deleting B first would shift C into B. Only
                            ' column A, the ledger names, remains.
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
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete()
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete()
                        Catch ex As Exception

                        End Try


                        Try
                            ' Deletes the rows of blanked ledgers, those with amounts and Profit &
                            ' Loss. SpecialCells throws when there are no blank cells, and the Try
                            ' absorbs that.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try
                        Try
                            ' An empty row 2 after the deletions means no unused ledger was found,
                            ' so the sheet is cleared and shows "No Records Found".
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        ' Alerts are turned off before Save so that no prompt interrupts the
                        ' workbook save.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Catch ex As Exception
                        ' A failure while building the sheet only closes the progress bar, and
                        ' execution carries on to the steps below.
                        EndProgressBar()
                    End Try
                End If
                EndProgressBar()
            Catch ex As Exception
                ' Parse or grid errors restore screen updating and report the error before
                ' returning, so the sheet steps never run.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                EndProgressBar()
                MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            EndProgressBar()

            ' The result sheet's name is stored in Act_ShtName before AddParentAndPrimaryGroup
            ' runs.
            Act_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            AddParentAndPrimaryGroup()
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Concatenating "" turns a Nothing name into "". Alerts are off so the delete asks
                ' for no confirmation, and an error from a missing sheet is ignored.
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1 & "").Delete
            Catch ex As Exception
            End Try
            EndProgressBar()
            ' The form closes and screen updating is restored only on this normal path.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub


End Class
