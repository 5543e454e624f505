' Builds a pending advances worksheet from an XML reply. Response_TallyRequest fetches the reply,
' and encoded line breaks and quotes are stripped from it. Each child list of the ENVELOPE root is
' then read into its own ArrayList, and Dgv_Display gets one row per particulars node, joined to
' the other lists by position. The grid is copied to the clipboard as text and pasted under a
' header row on a new worksheet. That sheet is then named, aligned, frozen and number-formatted.
' Form state such as RequestXML, GFName and Dgv_Display is read and written along the way.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Text.RegularExpressions
Partial Public Class Frm_PendingAdvances
    Inherits Form

    ''' <summary>
    ''' Rebuilds the pending advances report. It checks the date range, sends the request, reads the
    ''' XML reply into Dgv_Display, then copies the grid onto a new formatted worksheet. Screen
    ''' updating stays off for the run, and every exit switches it back on.
    ''' </summary>
    Public Sub Rerun_PendingAdvances1()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Dim Prior_EndYr As String = Nothing

            Prior_EndYr = PendAdvStartYear + 1

            Try
                ' Only the date parts are compared, so equal dates or times on the same day pass.
                ' If the comparison itself throws, the error is swallowed and the run goes on.
                ' This exit comes before the progress bar starts, so it does not need to end it.
                If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                    MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            ' From here on, every exit path calls EndProgressBar as well as restoring
            ' ScreenUpdating.
            STartProgressBar()
            Dim XMlTallyRes As String = Nothing
            RequestXML = Nothing
            Try
                ' RequestXML is assigned just before Response_TallyRequest, which takes no
                ' arguments, so keep this order when changing the request setup.
                RequestXML = gReSecFld
                XMlTallyRes = Nothing
                XMlTallyRes = Response_TallyRequest()
                Try
                    ' Every question mark in the reply is removed, including ones inside names, so
                    ' "A?B" becomes "AB". If the reply is Nothing, Replace throws, the catch
                    ' swallows it, and the reply stays Nothing.
                    XMlTallyRes = XMlTallyRes.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only an exception from Response_TallyRequest reaches this handler, because
                ' failures from Replace and HttpReplace are caught by their own inner blocks.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, a string compared with Nothing treats Nothing as "", so an empty
            ' reply also ends the run here. This exit is silent, with no message box.
            If XMlTallyRes = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else
            End If

            Try
                Dim input As String = XMlTallyRes
                ' Encoded line breaks and &quot; entities are removed before parsing, so names and
                ' amounts come through as one line. For example, "ABC&#13;&#10;Ltd" becomes
                ' "ABCLtd". The CR+LF pair is listed first so it is removed in one match.
                Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = pattern.Replace(input, "")
                XMlTallyRes = result
            Catch ex As Exception
            End Try
            Try
                Dim doc As New Xml.XmlDocument()
                Try
                    ' If the reply will not parse from memory, GetNewXMLFile is called with it and
                    ' a fixed file under pfFolderPath is loaded instead. If that load also fails,
                    ' the outer handler shows the error and exits.
                    doc.Load(New StringReader(XMlTallyRes))
                Catch ex As Exception
                    GetNewXMLFile(XMlTallyRes)
                    doc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim TNETSAPLEDGERNAMENODETEXT As String = Nothing
                Dim arLEDGERNAME As New ArrayList

                Dim TNETSAPADDOPBALDRTEXT As String = Nothing
                Dim TNETSAPADDOPBALCRTEXT As String = Nothing
                Dim TNETSAPADDOPBALTEXT As String = Nothing
                Dim arTNETSAPADDOPBAL As New ArrayList
                Dim arTNETSAPADDOPBALDR As New ArrayList
                Dim arTNETSAPADDOPBALCR As New ArrayList

                Dim TNETSAPADDCLOSINGBALTEXT As String = Nothing
                Dim TNETSAPADDCLINGBALDR As String = Nothing
                Dim TNETSAPADDCLINGBALCR As String = Nothing
                Dim arTNETSAPADDCLINGBAL As New ArrayList
                Dim arTNETSAPADDCLINGBALDR As New ArrayList
                Dim arTNETSAPADDCLINGBALCR As New ArrayList

                Dim TNETSAPADDCLOSINGBALDRTEXT As String = Nothing
                Dim ARTNETSAPADDCLOSINGBALDR As New ArrayList
                Dim TNETSAPADDCLOSINGBALCRTEXT As String = Nothing
                Dim ARTNETSAPADDCLOSINGBALCR As New ArrayList

                ' "/ENVELOPE" is an absolute path, so it matches at most the root element, and
                ' only if the root is named ENVELOPE. Otherwise the loop body never runs and no
                ' rows are added.
                Dim xmlBookLists As Xml.XmlNodeList = doc.DocumentElement().SelectNodes("/ENVELOPE")
                For Each xmlBook As Xml.XmlNode In xmlBookLists
                    ' Each node kind is gathered into its own list in document order. Later, the
                    ' nth particulars node is paired with the nth opening balance, credit, debit
                    ' and closing balance node purely by that order.
                    Dim TNETSAPLEDGERNAMENode As Xml.XmlNodeList = xmlBook.SelectNodes("TNETSAPENDINGADVANCEPARTICULARS")
                    For Each TNETSAPLEDGERNAME As Xml.XmlNode In TNETSAPLEDGERNAMENode
                        Try
                            TNETSAPLEDGERNAMENODETEXT = TNETSAPLEDGERNAME.InnerText
                            arLEDGERNAME.Add(TNETSAPLEDGERNAMENODETEXT)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim I As Integer = 0
                    Dim J As Integer = 0
                    Dim TNETSAPADDOPBALDRNode As Xml.XmlNodeList = xmlBook.SelectNodes("TNETSAPENDINGADVANCEOPBAL")
                    For Each TNETSAPADDOPBALDR As Xml.XmlNode In TNETSAPADDOPBALDRNode
                        Try
                            TNETSAPADDOPBALDRTEXT = TNETSAPADDOPBALDR.InnerText
                            arTNETSAPADDOPBAL.Add(TNETSAPADDOPBALDRTEXT)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Credit and debit amounts sit one level down, under the transactions node.
                    ' Every hyphen is removed from them, so "-1500.00" is stored as "1500.00".
                    Dim TNETSAPADDCLOSINGBALCRNode As Xml.XmlNodeList = xmlBook.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCECREDIT")
                    For Each TNETSAPADDCLOSINGBALCR As Xml.XmlNode In TNETSAPADDCLOSINGBALCRNode
                        Try
                            TNETSAPADDCLOSINGBALCRTEXT = TNETSAPADDCLOSINGBALCR.InnerText
                            TNETSAPADDCLOSINGBALCRTEXT = TNETSAPADDCLOSINGBALCRTEXT.Replace("-", "")
                            ARTNETSAPADDCLOSINGBALCR.Add(TNETSAPADDCLOSINGBALCRTEXT)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim TNETSAPADDCLOSINGBALDRNode As Xml.XmlNodeList = xmlBook.SelectNodes("TNETSAPENDINGADVANCETRANSACTIONS/TNETSAPENDINGADVANCEDEBIT")
                    For Each TNETSAPADDCLOSINGBALDR As Xml.XmlNode In TNETSAPADDCLOSINGBALDRNode
                        Try
                            TNETSAPADDCLOSINGBALDRTEXT = TNETSAPADDCLOSINGBALDR.InnerText
                            TNETSAPADDCLOSINGBALDRTEXT = TNETSAPADDCLOSINGBALDRTEXT.Replace("-", "")
                            ARTNETSAPADDCLOSINGBALDR.Add(TNETSAPADDCLOSINGBALDRTEXT)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Closing balances keep their minus sign, because the sign decides which of
                    ' two grid columns they go into.
                    Dim TNETSAPADDCLOSINGBALNode As Xml.XmlNodeList = xmlBook.SelectNodes("TNETSAPENDINGADVANCECLBAL")
                    For Each TNETSAPADDCLOSINGBAL As Xml.XmlNode In TNETSAPADDCLOSINGBALNode
                        Try
                            TNETSAPADDCLOSINGBALTEXT = TNETSAPADDCLOSINGBAL.InnerText
                            arTNETSAPADDCLINGBAL.Add(TNETSAPADDCLOSINGBALTEXT)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The row count follows the particulars list. If any other list is shorter,
                    ' indexing it throws ArgumentOutOfRangeException, the catch swallows it, and
                    ' that cell stays blank. Columns are 0 name, 1 or 2 opening balance, 3 credit,
                    ' 4 debit, and 5 or 6 closing balance.
                    For idx As Integer = 0 To TNETSAPLEDGERNAMENode.Count - 1
                        Dgv_Display.Rows.Add()
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = arLEDGERNAME(idx)
                        Catch ex As Exception
                        End Try
                        Try
                            ' ArrayList items are Object, so Contains is bound late at run time. A
                            ' signed opening balance such as "-250.00" goes to cell 1, and
                            ' "250.00" goes to cell 2. The minus sign stays in the grid and is
                            ' stripped from sheet column B later.
                            If arTNETSAPADDOPBAL(idx).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = arTNETSAPADDOPBAL(idx)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = arTNETSAPADDOPBAL(idx)
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ARTNETSAPADDCLOSINGBALCR(idx)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ARTNETSAPADDCLOSINGBALDR(idx)
                        Catch ex As Exception
                        End Try
                        Try
                            If arTNETSAPADDCLINGBAL(idx).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = arTNETSAPADDCLINGBAL(idx)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = arTNETSAPADDCLINGBAL(idx)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next
                ' GFName is set only after parsing succeeds. It is the base for the sheet name and
                ' the name used in the delete further down.
                GFName = "PendingAdvances_Custom"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Pending Advances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' RowCount counts every row in the grid, so this test passes if any row is present.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("Pending Advances: No records meet the criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else
            End If

            ' The Worksheets.Add arguments are Before, After, Count and Type. Before is left
            ' missing and After is the active sheet, so the new sheet goes right after it and
            ' becomes active. Every later ActiveSheet call targets that new sheet.
            Dim NewWorksheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            Dim ListOfWKs As String = GFName
            Try
                ' If the rename fails, the error is swallowed and the sheet keeps the default name
                ' that Add gave it.
                Dim ListSheetNames As String = ListOfSheetNames(ListOfWKs)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListSheetNames
            Catch ex As Exception
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try
            For k As Integer = 0 To Dgv_Display.Columns.Count - 1
                ' Excel cells are 1-based, so grid column k becomes sheet column k + 1 in the
                ' header row.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = Dgv_Display.Columns(k).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                With Dgv_Display
                    ' Header text is left out of the copy because the headers are already in row
                    ' 1. The grid text goes to the clipboard as rows of tab-separated values, and
                    ' the clipboard is cleared after the paste.
                    .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    .SelectAll()
                    Dim result As String = TryCast(.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(result, TextDataFormat.UnicodeText)
                End With
                ' The + binds tighter than &, so with 7 columns and 10 rows the range is "A2:G11".
                ' The + 1 is needed because data starts on row 2.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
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
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            ' A1 holds a header, so the used range starts at column A and Xco + 1 maps straight to
            ' a sheet column. Any column that autofit made wider than 80 characters is capped at
            ' 80 and set to wrap.
            For Xco = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Xco + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Xco + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Xco + 1).select()
            Next

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Columns B through E are right-aligned as whole columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try


            Try
                ' B:G covers the six amount columns with the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try


            ' Alerts are turned off so that a Replace finding nothing does not show a prompt.
            ' Every hyphen in columns B, D and F is removed, including any in header cells. Column
            ' B only ever holds values that contained "-", so after this they all display without
            ' a sign.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True


            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' If A1 is empty at this point, the sheet whose name equals GFName is deleted. If
                ' no sheet has that name, the error is swallowed. ScreenUpdating is switched back
                ' on at the end of the method either way.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete
                    EndProgressBar()
                    MessageBox.Show("Pending Advances: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Else
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        Catch ex As Exception
            ' Any exception not handled by an inner block ends here. The handler closes the
            ' progress bar, shows the message and restores screen updating.
            EndProgressBar()
            MessageBox.Show("Pending Advances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub

End Class
