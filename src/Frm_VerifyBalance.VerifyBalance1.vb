' Builds an XML export request for an account-balances report covering gReMinVal to gReMaxVal and
' sends it through Response_TallyRequest. It cleans the reply and parses it into rows of
' Dgv_Display, then records an activity-log entry unless the run is a rerun. It inserts a new
' worksheet, writes the grid's headers, pastes the rows through the clipboard, formats the sheet
' and closes the form. The procedure depends on shared state: it writes the request to gReSecFld
' for the log and sets GFName. It reads pfFolderPath for the fallback XML file, which it deletes
' at the end.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Text
Partial Public Class Frm_VerifyBalance
    Inherits System.Windows.Forms.Form

    Public Sub VerifyBalance1()
        ' Screen updating stays off for all the sheet work below, and only the outer Catch turns
        ' it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim GStartYear As String = Nothing
            GStartYear = VerifyBalStartYear + 1

            Dim Response As String = Nothing
            RequestXML = Nothing
            Try
                ' The request asks for XML output and overrides the report's from and to dates
                ' with gReMinVal and gReMaxVal, so those must hold dates before this runs.
                RequestXML = "<ENVELOPE>" & "<HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA AccountBalances</ID></HEADER>" & "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" &
                "<TDL><TDLMESSAGE><REPORT NAME=""TNetSA AccountBalances"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""" & gReMaxVal & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ' The request text is kept in gReSecFld so the activity log below can record
                ' exactly what was asked.
                gReSecFld = RequestXML
                ' A Nothing reply makes Replace throw, and that error is swallowed here. Errors
                ' from HttpReplace are ignored too.
                Response = Nothing : Response = Response_TallyRequest() : Try : Response = Response.Replace("?", "") : Catch ex As Exception : End Try : Try : HttpReplace() : Catch ex As Exception : End Try
            Catch ex As Exception
                ' A failed request ends the procedure before any worksheet is added.
                EndProgressBar()
                MessageBox.Show("Error in Tally" & " Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try : HttpReplace() : Catch ex As Exception : End Try
            ' In VB a string compared with Nothing is treated as an empty string, so both a
            ' missing reply and an empty reply end the procedure silently.
            If Response = Nothing Then : EndProgressBar() : Exit Sub
            Else : End If
            Try
                Dim input As String = Response
                ' Encoded line breaks and &quot; entities are removed before parsing. Ledger names
                ' and amounts therefore reach the grid on one line and without double quotes.
                Dim pattern As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim result As String = pattern.Replace(input, "")
                Response = result
            Catch ex As Exception
            End Try
            Try

                Dim xmlfile As New XmlDocument()
                ' If the text will not parse, the file written by GetNewXMLFile is loaded instead.
                ' If that fails too, the error is reported and no sheet is added.
                Try
                    xmlfile.Load(New StringReader(Response))
                Catch ex As Exception
                    Call GetNewXMLFile(Response)
                    xmlfile.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' The path is absolute, so this returns the root only when it is named ENVELOPE.
                ' Any other root gives no nodes, and the empty grid leads to the "No Records
                ' Found" sheet.
                Dim nodes As XmlNodeList = xmlfile.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedgerName As String = "", OpBal As String = ""
                For Each node As XmlNode In nodes
                    Dim index As Integer = 0
                    ' Each TNETSAACCNAME child is matched to a TNETSABAL child by position: the
                    ' first name pairs with the first balance, the second with the second, and so
                    ' on. A name with no balance at its position gets no row.
                    Dim nodesdetails As XmlNodeList = node.SelectNodes("TNETSAACCNAME")
                    For Each node1 As XmlNode In nodesdetails
                        OpBal = ""
                        Try
                            ' Despite its name, OpBal holds the account's display name, and that
                            ' name fills column 0 of the row.
                            OpBal = node1.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            LedgerName = node.SelectSingleNode("SIMPLEFIELD").InnerText
                        Catch ex As Exception
                        End Try

                        Dim elementIndex As Integer = 0
                        Try
                            Dim nodesBalance As XmlNodeList = node.SelectNodes("TNETSABAL")
                            For Each nodeBalance As XmlNode In nodesBalance
                                ' The inner loop walks every balance element but writes only the
                                ' one whose position equals index. For example, with names A and B
                                ' and balances X and Y, A gets X and B gets Y.
                                If index = elementIndex Then
                                    Dim tb_Op_bal As String = "", tb_dr_bal As String = "", tb_cr_bal As String = "", tb_Cl_bal As String = ""
                                    Try
                                        tb_Op_bal = nodeBalance.SelectSingleNode("TNETSAOPBAL").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        tb_dr_bal = nodeBalance.SelectSingleNode("TNETSANETT/TNETSADEBIT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        tb_cr_bal = nodeBalance.SelectSingleNode("TNETSANETT/TNETSACREDIT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        tb_Cl_bal = nodeBalance.SelectSingleNode("TNETSACLBAL").InnerText
                                    Catch ex As Exception
                                    End Try
                                    GFName = Nothing : GFName = "Verification_Balance_Custom"
                                    ' If a balance element is missing, its string stays empty and
                                    ' its cell blank; the other figures are still written.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = OpBal
                                    ' The opening balance is split by sign. "-1500.00" goes to
                                    ' column 1 as "1500.00", while "1500.00" goes to column 2. An
                                    ' empty value has no minus sign, so it lands in column 2 as a
                                    ' blank.
                                    If tb_Op_bal.Contains("-") = True Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = tb_Op_bal.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = tb_Op_bal
                                    End If
                                    ' The minus sign is always stripped from the column 3 figure,
                                    ' and the column 4 figure is written exactly as received.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = tb_dr_bal.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = tb_cr_bal
                                    ' The closing balance uses the same sign split into columns 5
                                    ' and 6.
                                    If tb_Cl_bal.Contains("-") = True Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = tb_Cl_bal.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = tb_Cl_bal
                                    End If
                                Else

                                End If
                                elementIndex += 1
                            Next
                        Catch ex As Exception
                        End Try
                        index += 1
                    Next
                Next
            Catch ex As Exception
                ' Any parsing failure is rethrown to the outer Catch, which reports it and adds no
                ' sheet.
                EndProgressBar()
                Throw
            End Try
            GFName = Nothing : GFName = "Verification_Balance_Custom"
            Try
                ' A rerun skips the activity log. Otherwise the function name, the request and the
                ' workbook details are recorded before TCAAT_AddTo_Table(1) is called. If there is
                ' no active workbook, its guarded reads leave the earlier values in place.
                If TCAAT_Rerun_Status = "Yes" Then

                Else
                    Try : Call GetCompanyName() : Catch ex As Exception : End Try
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try : ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name : Catch ex As Exception : End Try
                    Try : ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name : Catch ex As Exception : End Try
                    Try : ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName : Catch ex As Exception : End Try
                    Call TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try
            If Dgv_Display.RowCount = 0 Then
                ' With no Before argument and the active sheet as After, the new sheet goes right
                ' after the current one and becomes the active sheet. That is why the lines below
                ' work on ActiveSheet.
                Dim wkSheet As Excel.Worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim default_formatename As String = "SummaryOfBalances_Custom"
                Try
                    Dim Sheet_Position As String = Nothing
                    ' The sheet takes whatever name ListOfSheetNames returns for the default name.
                    ' If naming fails, the sheet keeps Excel's own name.
                    Sheet_Position = ListOfSheetNames(default_formatename)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Sheet_Position
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Catch ex As Exception
                End Try
            Else
                Dim wkSheet As Excel.Worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim default_formatename As String = "SummaryOfBalances_Custom"
                Try
                    Dim Sheet_Position As String = Nothing : Sheet_Position = ListOfSheetNames(default_formatename) : Globals.ThisAddIn.Application.ActiveSheet.Name = Sheet_Position
                Catch ex As Exception
                End Try
                Try : Call Delimiters() : Catch ex As Exception : End Try
                ' Row 1 gets the grid's column headers, so the copied data below must leave the
                ' headers out.
                For colIndex As Integer = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1) = Dgv_Display.Columns(colIndex).HeaderText.ToString()
                Next
                Dim oSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                oSheet.Range("A1").EntireRow.Font.Bold = True
                ' The copy is Unicode text without headers. The paste splits it into cells, with
                ' grid column 0 going to A and cells 1 to 6 going to B to G.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim clipData As DataObject = Dgv_Display.GetClipboardContent()
                Dim dataString As String = TryCast(clipData.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataString, TextDataFormat.UnicodeText)
                ' The target starts at row 2 and ends at row RowCount+1 because row 1 holds the
                ' headers. For example, 10 grid rows end at row 11.
                oSheet.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                oSheet.Paste()
                ' The rows travel through the system clipboard, which is cleared afterwards.
                ' Whatever the user had copied before is lost.
                Clipboard.Clear()
                oSheet = Nothing : releaseObject1(wkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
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
                ' After autofit, any column wider than 80 is cut back to 80 and set to wrap text
                ' instead.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
                Next
            End If
            Try
                ' B to G are the six numeric columns filled from grid cells 1 to 6, so only those
                ' get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' If the first five cells of row 2 are all empty, the sheet is wiped and marked
                ' "No Records Found". This catches a sheet whose pasted rows hold no values. Only
                ' columns A to E are tested.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' The account-name column is aligned left and the figures are aligned right. Row 1
                ' is centred afterwards, so the headers keep centre alignment over both.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' The fallback file is written only when the first parse fails. It is removed here
                ' so a later run does not start with a leftover copy.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Me.Close()

        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Verification of Balances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub
End Class
