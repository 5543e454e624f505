' Sends a fixed XML export request for the "TNetSA Pending Advances" report through
' Response_TallyRequest and cleans the reply text. It then parses the reply into parallel
' per-field lists and fills Dgv_Display with one row per particulars node. Next it inserts a
' worksheet after the active one and copies the grid into it through the clipboard. It formats the
' columns, strips minus signs from the balance columns and writes "No Records Found" when nothing
' usable arrives. Module-level state carries run details to the helpers: RequestXML and gReSecFld
' hold the request, GFName holds the sheet base name, and the ALgRe and ActivityLog fields feed
' TCAAT_AddTo_Table.
Imports System.IO
Imports System.Xml

Partial Public Class Frm_PendingAdvances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in a fixed order: date check, request, text cleanup, XML parse, grid fill, activity
    ''' log, sheet creation, then formatting. Several steps end the routine early, so the later
    ''' formatting and EndProgressBar only run when every earlier step reaches them.
    ''' </summary>
    Public Sub PendingAdvances()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' Only the date parts are compared, so equal days with different times pass. For
                ' example, a start of 5 March and an end of 4 March shows the message and exits.
                ' An error while reading the pickers is swallowed and the run continues.
                If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                    MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Catch ex As Exception

            End Try


            Dim response As String = Nothing
            RequestXML = Nothing
            Try
                ' The picked dates are not placed in the request, which is a fixed envelope asking
                ' for the report by ID in XML format with EXPLODEFLAG set to Yes.
                RequestXML = "<ENVELOPE>" & _
                    "<HEADER>" & _
                    " <VERSION>1</VERSION>" & _
                    "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                    "<TYPE>DATA</TYPE>" & _
                    "<ID>TNetSA Pending Advances</ID>" & _
                    "</HEADER>" & _
                    "<BODY>" & _
                    "<DESC>" & _
                    "<STATICVARIABLES>" & _
                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                    "</STATICVARIABLES>" & _
                    "</DESC>" & _
                    "</BODY>" & _
                    "</ENVELOPE>"

                ' The request text is kept in gReSecFld and is copied to ALgReSecFld for the
                ' activity log further down.
                gReSecFld = RequestXML
                response = Nothing
                ' If this call throws, the Catch below ends the progress bar, turns screen
                ' updating back on, reports a connection error and exits.
                response = Response_TallyRequest()

                Try
                    ' Every "?" in the reply is removed. If the reply is Nothing, Replace throws,
                    ' the error is swallowed, and the reply stays Nothing.
                    response = response.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In VB, comparing a String to Nothing with = treats Nothing as an empty string, so
            ' both a missing reply and an empty reply end the run here.
            If response = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try

                Dim strInput As String = response
                ' Encoded line breaks and &quot; entities are removed, so party names lose their
                ' quotes and line breaks before parsing.
                Dim objRegex2 = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                ' For example, "A&quot;B&quot;&#13;&#10;C" becomes "ABC". A failure here leaves
                ' the uncleaned reply in place.
                Dim result As String = objRegex2.Replace(strInput, "")
                response = result
            Catch ex As Exception

            End Try

            Try
                Dim vXmlDoc As XmlDocument
                vXmlDoc = New XmlDocument()
                Try
                    vXmlDoc.Load(New StringReader(response))

                Catch ex As Exception

                    ' If the reply text does not parse, the document is read from test_Db.XML
                    ' under pfFolderPath after GetNewXMLFile is given the response. If that load
                    ' fails as well, the outer Catch ends the progress bar, shows the error and
                    ' ends the run.
                    GetNewXMLFile(response)
                    vXmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                Dim strParticularsXN As String = Nothing
                ' These lists are matched only by position: index i in each list is taken to
                ' belong to the i-th particulars node. No key links them.
                Dim AL_Particulars As New ArrayList
                Dim strOpBalXN As String = Nothing
                Dim strCreditXN As String = Nothing
                Dim strDebitXN As String = Nothing
                Dim AL_OpBal As New ArrayList
                Dim AL_Credit As New ArrayList
                Dim AL_Debit As New ArrayList
                Dim strCloBalXN As String = Nothing
                Dim strCloBal As String = Nothing
                Dim strOpBal As String = Nothing
                Dim AL_ClBal As New ArrayList
                Dim AL_OpBal1 As New ArrayList
                Dim AL_ClBal1 As New ArrayList
                Dim strDebit As String = Nothing
                Dim Al_Debit1 As New ArrayList
                Dim strCredit As String = Nothing
                Dim AL_Credit1 As New ArrayList


                Dim DocumentsXN As XmlNodeList
                ' The absolute path can match at most the document's single root, so the outer
                ' loop runs once for an ENVELOPE root and not at all for any other root.
                DocumentsXN = vXmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each xn As XmlNode In DocumentsXN

                    ' Only direct children of ENVELOPE are read. InnerText joins the text of all
                    ' descendants of each node.
                    Dim Particular_itr As XmlNodeList = xn.SelectNodes("TNETSAPENDINGADVANCEPARTICULARS")
                    For Each ParticularsXN As XmlNode In Particular_itr
                        Try
                            strParticularsXN = ParticularsXN.InnerText
                            AL_Particulars.Add(strParticularsXN)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim get_hust As Integer = 0
                    Dim CL As Integer = 0
                    Dim Op_itr As XmlNodeList = xn.SelectNodes("TNETSAPENDINGADVANCEOPBAL")
                    For Each OpXN As XmlNode In Op_itr
                        Try
                            strOpBalXN = OpXN.InnerText
                            AL_OpBal.Add(strOpBalXN)
                        Catch ex As Exception

                        End Try

                    Next


                    ' Leading minus signs are dropped from credits, so "-1,500.00" is stored as
                    ' "1,500.00". Rows stay aligned only if each transactions element yields
                    ' exactly one credit node.
                    Dim Credit_Itr As XmlNodeList = xn.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCECREDIT")
                    For Each CreditXN As XmlNode In Credit_Itr
                        Try
                            strCredit = CreditXN.InnerText
                            strCredit = strCredit.Replace("-", "")
                            AL_Credit1.Add(strCredit)
                        Catch ex As Exception

                        End Try

                    Next


                    ' Debits are treated the same way as credits. A transactions element without a
                    ' debit node shifts every later debit up by one row.
                    Dim Debit_Itr As XmlNodeList = xn.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCEDEBIT")
                    For Each DebitXN As XmlNode In Debit_Itr
                        Try
                            strDebit = DebitXN.InnerText
                            strDebit = strDebit.Replace("-", "")
                            Al_Debit1.Add(strDebit)
                        Catch ex As Exception

                        End Try


                    Next

                    Dim Cl_Itr As XmlNodeList = xn.SelectNodes("TNETSAPENDINGADVANCECLBAL")
                    For Each ClXN As XmlNode In Cl_Itr
                        Try
                            strCloBalXN = ClXN.InnerText
                            AL_ClBal.Add(strCloBalXN)
                        Catch ex As Exception

                        End Try

                    Next


                    ' The row count follows the particulars list. When another list is shorter,
                    ' indexing it throws ArgumentOutOfRangeException, which is swallowed, so that
                    ' cell is left blank.
                    For i = 0 To Particular_itr.Count - 1

                        Dgv_Display.Rows.Add()
                        Try

                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = AL_Particulars(i)
                        Catch ex As Exception

                        End Try

                        Try
                            ' The sign decides the column. "-2,000.00" goes to cell 1 (sheet
                            ' column B) and "2,000.00" goes to cell 2 (column C), so each row
                            ' fills only one of the two. The minus is removed later on the sheet.
                            If AL_OpBal(i).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = AL_OpBal(i)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = AL_OpBal(i)
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = AL_Credit1(i)
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = Al_Debit1(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Closing balances are split the same way, with negatives in cell 5
                            ' (column F) and the rest in cell 6 (column G).
                            If AL_ClBal(i).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = AL_ClBal(i)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = AL_ClBal(i)
                            End If
                        Catch ex As Exception

                        End Try


                    Next
                Next
                ' GFName is the base name passed to ListOfSheetNames for the new sheet and is
                ' recorded as the activity's function name.
                GFName = "PendingAdvances"
                Try
                    ' When the run is a rerun, nothing is logged. Otherwise the company, workbook,
                    ' sheet and path are gathered before TCAAT_AddTo_Table(1). Each capture sits
                    ' in its own Try, so a failed read leaves that field holding its earlier
                    ' value.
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
            Catch ex As Exception
                ' Parse or grid errors end the run here, before any worksheet is added.
                EndProgressBar()
                MessageBox.Show("Pending Advances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            GFName = "PendingAdvances"
            If Dgv_Display.RowCount = 0 Then
                ' Passing the active sheet as the After argument places the new sheet just after
                ' it, and the new sheet becomes active, so the rename below applies to it.
                Dim ks1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tmpWs1 = GFName

                Try
                    Dim strListOfSheetAndNames1 As String = ListOfSheetNames(tmpWs1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strListOfSheetAndNames1
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' This Exit Sub skips all formatting below and the final EndProgressBar. If a
                    ' step in this Try throws, the Catch swallows it and execution falls through
                    ' to the formatting code.
                    Exit Sub
                Catch
                End Try
            Else
                Dim Newlibrary = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim TempWorksheet = GFName
                Try
                    Dim strListOfSheetAndName As String = ListOfSheetNames(TempWorksheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strListOfSheetAndName
                Catch
                End Try

                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try

                'Write the column headers 
                For itr_Col As Integer = 0 To Dgv_Display.Columns.Count - 1
                    ' Excel cells are 1-based, so grid column 0 becomes sheet column 1 in header
                    ' row 1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, itr_Col + 1) = Dgv_Display.Columns(itr_Col).HeaderText.ToString
                Next

                Dim objApp_Exp_d As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim objMissing_Exp_d As Object = System.Reflection.Missing.Value
                Dim objApp_Exp_d1 As Object = objApp_Exp_d

                Dim objApp_Exp_d2 As Object = objApp_Exp_d1.Range("A1", objMissing_Exp_d)
                Dim objApp_Exp_d3 As Object = objApp_Exp_d2.EntireRow
                Dim objApp_Exp_d4 As Object = objApp_Exp_d3.Font
                objApp_Exp_d4.Bold = True
                Dim result As String

                ' Header text is left out of the copy because the headers were already written to
                ' row 1. SelectAll makes GetClipboardContent return every cell as tab-separated
                ' Unicode text.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()

                result = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)
                ' The target starts at A2 and spans RowCount rows, so 10 grid rows fill sheet rows
                ' 2 through 11.
                objApp_Exp_d1.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, objMissing_Exp_d).Select()
                objApp_Exp_d1.Paste()


                ' Whatever the user had on the clipboard was replaced by SetText above and is not
                ' restored.
                Clipboard.Clear()

                objApp_Exp_d1 = Nothing
                releaseObject1(objApp_Exp_d)


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()


                ' With row 2 selected, FreezePanes keeps header row 1 visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                Dim cnt As Object
                ' Any used column wider than 80 is cut to 80 and set to wrap, so long party names
                ' wrap instead of stretching the sheet.
                For cnt = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt + 1).select()
                Next
            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' Columns B through E hold amounts, so they are right-aligned, while column A
                ' keeps the left alignment set above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.select()
                ' The Comma number style is applied to every amount column from B to G.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"


            Catch ex As Exception

            End Try


            ' Alerts stay off for the three replacements below and are turned back on after them.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                ' Column B holds only negative opening balances, so removing every hyphen leaves
                ' plain amounts; "-2,000.00" becomes "2,000.00". xlPart means a hyphen anywhere in
                ' a cell's text is removed.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
       SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Catch ex As Exception

            End Try

            Try
                ' Credits in column D were already stripped when read, so this pass only touches
                ' hyphens that are still left.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
       SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
                ' Column F holds only negative closing balances, so the column now carries the
                ' sign that the text loses.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
       SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = True

            Try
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
                ' Only columns A through E of row 2 are checked, so a first data row with values
                ' only in F or G still counts as empty. `And` evaluates all five reads, so one
                ' failing read sends control to the Catch.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 covers the whole grid of a current-format sheet, so headers
                    ' and the AutoFilter contents are cleared too.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' This is the only EndProgressBar call on the successful path. It runs after all
            ' formatting is finished.
            EndProgressBar()
        Catch ex As Exception
            ' Any error not caught by an inner Try ends the progress bar, reports the message and
            ' turns screen updating back on before exiting.
            EndProgressBar()
            MessageBox.Show("Pending Advances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Exit Sub
        End Try
    End Sub

End Class
