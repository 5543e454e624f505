' Pulls account balances from Tally for a fiscal-year range, shows them in DGV_SummaryOfBalances,
' and then writes that grid to a new Excel worksheet. SummaryOfBalance sends an XML export request
' through Response_TallyRequest, cleans the reply, and parses it with XmlDocument. It pairs each
' account name node with the balance node at the same position to build grid rows. The grid is
' then pasted into a sheet named through ListOfSheetNames and formatted, and the run is logged
' through TCAAT_AddTo_Table unless a rerun is flagged. The temporary test_Db.XML under
' pfFolderPath is deleted before either the empty or the normal path returns.
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.ComponentModel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one call and reports failures in message boxes rather than to the
    ''' caller; the only rethrow, from the parsing block, is caught by the outermost handler of this
    ''' same method.
    ''' </summary>
    Public Sub SummaryOfBalance()
        ' Screen updating is turned off so the many Select calls below do not redraw Excel; only
        ' the outermost error handler sets it back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Rows are added by hand with Rows.Add below, so the grid must be emptied and unbound
        ' before parsing starts.
        DGV_SummaryOfBalances.Rows.Clear()
        DGV_SummaryOfBalances.DataSource = Nothing
        Dim tinputString As String = Nothing

        Dim Str_Result As String
        Try
            ' Reset first, so if neither radio button is checked the request stays Nothing, and
            ' that value is what gets recorded in gReSecFld.
            GlobalVariable1.RequestXML = Nothing
            Try
                ' Both options build the same request for report TNetSA AccountBalances from 1
                ' April of gReMinVal to 31 March of gReMaxVal, day first; for example 2022 and
                ' 2023 give 01/04/2022 to 31/03/2023.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA AccountBalances</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & """" & "TNetSA AccountBalances" & """" & " ISMODIFY=" & """" & "Yes" & """" & "><ADD> SET: SVFROMDATE :" & """" & "01/04/" & gReMinVal & """" & "</ADD><ADD> SET: SVTODATE :" & """" & "31/03/" & gReMaxVal & """" & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Else
                    If Rb_Custom.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA AccountBalances</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & """" & "TNetSA AccountBalances" & """" & " ISMODIFY=" & """" & "Yes" & """" & "><ADD> SET: SVFROMDATE :" & """" & "01/04/" & gReMinVal & """" & "</ADD><ADD> SET: SVTODATE :" & """" & "31/03/" & gReMaxVal & """" & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                End If
                ' The request text is kept in gReSecFld so the activity log entry written later
                ' through ALgReSecFld records what was sent.
                gReSecFld = GlobalVariable1.RequestXML
                tinputString = Nothing
                ' Whatever Response_TallyRequest returns is the text parsed below; an exception
                ' from it lands in the connection handler, which ends the progress bar, shows the
                ' message and leaves.
                tinputString = Response_TallyRequest()
                Try
                    ' Question marks are stripped from the whole reply; on a Nothing reply Replace
                    ' throws, the error is ignored and the text stays Nothing.
                    tinputString = tinputString.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try
            'Here getting the response xml from the Tally via http request
            If tinputString = Nothing Then
                ' In VB, comparing a String to Nothing with = is also true for an empty string, so
                ' an empty reply ends the method here as well.
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim Str_Html As String = tinputString
                ' Encoded line breaks and &quot; entities are removed before parsing, so any
                ' quotes inside values disappear too.
                Dim _Htmlexpression As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Str_Result = _Htmlexpression.Replace(Str_Html, "")
                tinputString = Str_Result
            Catch ex As Exception
            End Try
            Try
                'Here create the instance of the XMLDocument and inistialize it with the XML string
                Dim doc = New XmlDocument()
                Try
                    ' The reply is parsed from memory first; if that fails, GetNewXMLFile is given
                    ' the same text and the document is reloaded from test_Db.XML under
                    ' pfFolderPath, which is deleted again before the method returns.
                    doc.Load(New StringReader(tinputString))
                Catch
                    GetNewXMLFile(tinputString)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                'Here getting the all child nodes of ENVELOPE tag
                Dim nodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim Main_Name As String = ""
                Dim Sub_Name As String = ""

                ' /ENVELOPE is an absolute path to the root element, so this loop runs at most
                ' once, covering the whole reply.
                For Each node As XmlNode In nodeList
                    ' GdIndex numbers the TNETSAACCNAME nodes in document order. For each one, the
                    ' inner loop walks all TNETSABAL nodes and uses only the one at the same
                    ' position. For example, names A, B with balance blocks b0, b1 give row A from
                    ' b0 and row B from b1; a name past the last balance block adds no row.
                    Dim GdIndex = 0
                    Dim NameList = node.SelectNodes("TNETSAACCNAME")
                    For Each Name As XmlNode In NameList
                        Sub_Name = ""
                        Try
                            ' A name node without TNETSADISPNAME leaves Sub_Name empty, because it
                            ' was reset just above.
                            Sub_Name = Name.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            Main_Name = node.SelectSingleNode("SIMPLEFIELD").InnerText
                        Catch ex As Exception

                        End Try
                        Dim Sub_Index = 0
                        Try
                            Dim Voucher = node.SelectNodes("TNETSABAL")
                            For Each BalNode As XmlNode In Voucher
                                If GdIndex = Sub_Index Then
                                    Dim TNETSAOPBAL As String = Nothing
                                    Dim TNETSANETT_DEBIT As String = Nothing
                                    Dim TNETSANETT_CREDIT As String = Nothing
                                    Dim TNETSACLBAL As String = Nothing
                                    ' A missing child makes SelectSingleNode return Nothing, so
                                    ' InnerText throws, the error is ignored, and the variable
                                    ' stays Nothing.
                                    Try
                                        TNETSAOPBAL = BalNode.SelectSingleNode("TNETSAOPBAL").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        TNETSANETT_DEBIT = BalNode.SelectSingleNode("TNETSANETT/TNETSADEBIT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        TNETSANETT_CREDIT = BalNode.SelectSingleNode("TNETSANETT/TNETSACREDIT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        TNETSACLBAL = BalNode.SelectSingleNode("TNETSACLBAL").InnerText
                                    Catch ex As Exception

                                    End Try

                                    GFName = "Verification_Balance"
                                    ' The row is added before the values are checked. If one of
                                    ' them is Nothing, Contains or Replace below throws, and the
                                    ' handler around the balance loop stops the scan for this
                                    ' name. The row then keeps only the cells written so far.
                                    DGV_SummaryOfBalances.Rows.Add()
                                    DGV_SummaryOfBalances.Rows(DGV_SummaryOfBalances.RowCount - 1).Cells(0).Value = Sub_Name
                                    ' A minus sign anywhere in the opening balance picks the
                                    ' column: "-1500.00" goes to cell 1 as "1500.00", while
                                    ' "2300.00" goes to cell 2.
                                    If TNETSAOPBAL.Contains("-") Then
                                        DGV_SummaryOfBalances.Rows(DGV_SummaryOfBalances.RowCount - 1).Cells(1).Value = TNETSAOPBAL.Replace("-", "")
                                    Else
                                        DGV_SummaryOfBalances.Rows(DGV_SummaryOfBalances.RowCount - 1).Cells(2).Value = TNETSAOPBAL
                                    End If
                                    ' Nett debit always goes to cell 3 with any minus removed, and
                                    ' nett credit goes to cell 4 unchanged.
                                    DGV_SummaryOfBalances.Rows(DGV_SummaryOfBalances.RowCount - 1).Cells(3).Value = TNETSANETT_DEBIT.Replace("-", "")
                                    DGV_SummaryOfBalances.Rows(DGV_SummaryOfBalances.RowCount - 1).Cells(4).Value = TNETSANETT_CREDIT
                                    ' The closing balance is split the same way as the opening
                                    ' one, into cells 5 and 6.
                                    If TNETSACLBAL.Contains("-") Then
                                        DGV_SummaryOfBalances.Rows(DGV_SummaryOfBalances.RowCount - 1).Cells(5).Value = TNETSACLBAL.Replace("-", "")
                                    Else
                                        DGV_SummaryOfBalances.Rows(DGV_SummaryOfBalances.RowCount - 1).Cells(6).Value = TNETSACLBAL
                                    End If

                                End If
                                Sub_Index = Sub_Index + 1

                            Next

                        Catch ex As Exception

                        End Try
                        GdIndex = GdIndex + 1
                    Next
                Next

            Catch ex As Exception
                EndProgressBar()
                ' The rethrow is caught by the outermost handler, which shows the "Verification of
                ' Balances" message.
                Throw
            End Try
            GFName = "Verification_Balance"
            Try
                ' On a rerun (TCAAT_Rerun_Status "Yes"), Exit Try skips the whole activity log
                ' block.
                If TCAAT_Rerun_Status = "Yes" Then
                    Exit Try
                End If
                Try
                    Call GetCompanyName()
                Catch ex As Exception

                End Try

                ' The log globals are filled before a new sheet is added, so the workbook and
                ' sheet names recorded are those active when the method started;
                ' TCAAT_AddTo_Table(1) then stores the entry.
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

                Call TCAAT_AddTo_Table(1)
            Catch ex As Exception

            End Try

            ' Both branches insert a new worksheet after the active one, since the second argument
            ' of Worksheets.Add is After. The new sheet becomes active, so every ActiveSheet call
            ' below targets it.
            If DGV_SummaryOfBalances.RowCount = 0 Then
                Dim wb = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ldgr As String = "LL_SummaryOfBalAsPerGroup"
                Try
                    ' The sheet is named "Vch_" followed by what ListOfSheetNames returns for the
                    ' ledger key.
                    Dim sN As String = ListOfSheetNames(ldgr)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + sN
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Leaving here skips the deletion of test_Db.XML at the end, so it is deleted
                    ' here; the caller ends the progress bar.
                    Try
                        If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                            File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex2 As Exception

                    End Try
                    ' Exit Sub sits inside the Try, so if any sheet step above throws, control
                    ' falls through to the formatting and cleanup after the If instead.
                    Exit Sub
                Catch ex As Exception

                End Try
            Else
                Dim wb = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ldgr As String = "LL_SummaryOfBalAsPerGroup"
                Try
                    Dim sN As String = ListOfSheetNames(ldgr)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + sN
                Catch ex As Exception

                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try

                ' Headers go into row 1 from the grid's column header texts; the clipboard copy
                ' below excludes headers so the data lands from row 2.
                For j As Integer = 0 To (DGV_SummaryOfBalances.Columns.Count() - 1)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_SummaryOfBalances.Columns(j).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    DGV_SummaryOfBalances.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    ' GetClipboardContent copies only selected cells, so SelectAll must come
                    ' first; the copied text replaces whatever the clipboard held and is cleared
                    ' after the paste.
                    Call DGV_SummaryOfBalances.SelectAll()
                    Dim dataObj As DataObject = DGV_SummaryOfBalances.GetClipboardContent()
                    Dim s As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(s, TextDataFormat.UnicodeText)
                    ' The paste range runs from A2 to the column given by ConvertToLetter for the
                    ' column count and to row RowCount + 1; for example, 10 grid rows end at row
                    ' 11.
                    .Range("A2:" + ConvertToLetter(DGV_SummaryOfBalances.ColumnCount) + CStr(DGV_SummaryOfBalances.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                With Globals.ThisAddIn.Application.ActiveSheet
                    .UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Row 2 is selected before FreezePanes so the header row above it stays
                    ' frozen.
                    .Rows(2).Select()
                    .Application.ActiveWindow.FreezePanes = True
                    .cells(1, 1).select()


                    .Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    .Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    .cells(1, 1).EntireRow.font.bold = True
                    .columns.autofit()
                    ' After autofit, any column wider than 80 is capped at 80 with wrapping turned
                    ' on, and the selection returns to that column's header cell each time.
                    For Y = 0 To (.UsedRange.columns.count - 1)
                        .cells(1, Y + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            .cells(1, Y + 1).entirecolumn.WrapText = True
                        End If
                        .cells(1, Y + 1).select()
                    Next
                End With

            End If


            Try
                With Globals.ThisAddIn.Application
                    ' Comma style goes on columns B to G, which hold the six amount cells written
                    ' per row.
                    .ActiveSheet.Columns("B:G").EntireColumn.Select
                    .Selection.Style = "Comma"
                End With
            Catch ex As Exception

            End Try

            With Globals.ThisAddIn.Application
                .ActiveSheet.cells(1, 1).select()
            End With
            Try
                With Globals.ThisAddIn.Application
                    .ActiveSheet.Range("A2").Select
                    .Selection.entirecolumn.select
                    .Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' The name column is left-aligned and amount columns B to G right-aligned;
                    ' this also changes row 1, which is centred again further down.
                    .ActiveSheet.Range("B2:G2").Select
                    .Selection.entirecolumn.select
                    .Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Try
                        .Range("A1").Select()
                        .Selection.AutoFilter
                    Catch ex As Exception

                    End Try
                    Try
                        Call HormoniseColName()
                        Call HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    Try
                        ' If the first five cells of row 2 are all empty after the renaming steps,
                        ' the whole sheet is cleared and replaced by "No Records Found".
                        If .ActiveSheet.Cells(2, 1).Value = Nothing And .ActiveSheet.Cells(2, 2).Value = Nothing And .ActiveSheet.Cells(2, 3).Value = Nothing And .ActiveSheet.Cells(2, 4).Value = Nothing And .ActiveSheet.Cells(2, 5).Value = Nothing Then
                            .ActiveSheet.Range("A1:XFD1048576").Select
                            .Selection.ClearContents
                            .ActiveSheet.cells(1, 1).Value = "No Records Found"
                            .ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception

                    End Try

                    .ActiveSheet.cells(1, 1).select()
                End With

            Catch ex As Exception

            End Try
            Try
                With Globals.ThisAddIn.Application
                    .ActiveSheet.Range("A1").Select
                    .Selection.EntireRow.Select
                    ' The header row is centred last, undoing the column alignments applied to it
                    ' above.
                    .Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    .ActiveSheet.cells(1, 1).select()
                End With
            Catch ex As Exception

            End Try

            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' Removes the file written by the parse fallback, if there was one; a failed
                ' delete is ignored.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any other failure reaches here: the progress bar is ended, the message is shown, and
            ' screen updating is restored before leaving.
            EndProgressBar()
            MessageBox.Show("Verification of Balances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Exit Sub
        End Try
    End Sub

End Class
