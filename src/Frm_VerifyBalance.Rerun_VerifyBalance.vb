' Requests balance data through Response_TallyRequest with RequestXML set from gReSecFld, cleans
' the reply, and parses it as XML whose ENVELOPE root holds account names and balance blocks in
' parallel order. Each name is paired with the balance block at the same position, and that
' block's opening, debit, credit and closing figures fill one row of Dgv_Display, with each signed
' balance split between two columns. The grid is then pasted through the clipboard into a new
' worksheet added after the active one, which is renamed, formatted and frozen below its header
' row. The run ends early on a failed request, an empty reply, a failure while reading the XML or
' an empty grid, and the Finally block restores Excel's alert and screen-updating settings in
' every case.
Imports System.Drawing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text.RegularExpressions
Partial Public Class Frm_VerifyBalance
    Inherits System.Windows.Forms.Form

    Public Sub Rerun_VerifyBalance()

        ' Screen updating stays off for the whole run; the Finally block turns it back on even
        ' after an Exit Sub.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            STartProgressBar()

            Dim TallyDbResponse As String = Nothing

            RequestXML = Nothing

            Try
                ' RequestXML is set before Response_TallyRequest is called; any failure in the
                ' request itself hides the progress bar, shows the connection error and leaves the
                ' method.
                RequestXML = gReSecFld
                TallyDbResponse = Nothing

                TallyDbResponse = Response_TallyRequest()

                Try
                    ' Question marks are stripped from the reply; if the reply is Nothing the
                    ' resulting error is swallowed and the empty check below ends the run.
                    TallyDbResponse = TallyDbResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic a string compared with Nothing using = is also equal when it is
            ' empty, so both a null and an empty reply end the run here without a message.
            If TallyDbResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim Input As String = TallyDbResponse
                ' Encoded line breaks and &quot; are removed before parsing, so "A&#13;&#10;B"
                ' becomes "AB" and quotes vanish from names.
                Dim CommentRemover = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim Output As String = CommentRemover.Replace(Input, "")
                TallyDbResponse = Output
            Catch ex As Exception

            End Try


            Try


                Dim root As XmlElement
                Dim readdoc As New System.Xml.XmlDocument

                Try

                    ' The cleaned reply is parsed in memory first; if that fails, GetNewXMLFile is
                    ' handed the reply and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead, a file deleted again near the end of this method. A
                    ' failure of this second load reaches the outer Catch and shows the
                    ' verification error.
                    readdoc.Load(New StringReader(TallyDbResponse))
                Catch ex As Exception
                    GetNewXMLFile(TallyDbResponse)
                    readdoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                root = readdoc.DocumentElement

                Dim node As XmlNode
                Dim node2 As XmlNode
                Dim nodelist, nodelist2 As XmlNodeList
                Dim GroupName As String = ""
                Dim LedgerName As String = ""

                ' The path is absolute, so only a document element named ENVELOPE is read; any
                ' other root gives no rows and leads to the no-records message.
                nodelist = root.SelectNodes("/ENVELOPE")
                For Each node In nodelist

                    ' Occurence counts account names within one ENVELOPE and is reset for each
                    ' envelope, giving the position used to pick the matching balance block.
                    Dim Occurence As Integer = 0
                    nodelist2 = node.SelectNodes("TNETSAACCNAME")
                    For Each node2 In nodelist2

                        ' Reset so that a missing display name does not carry the previous
                        ' ledger's name into this row.
                        LedgerName = ""

                        Try
                            LedgerName = node2.SelectSingleNode("TNETSADISPNAME").InnerText()
                        Catch ex As Exception

                        End Try

                        Try
                            GroupName = node.SelectSingleNode("SIMPLEFIELD").InnerText()
                        Catch ex As Exception

                        End Try

                        Dim occur3 As Integer = 0
                        Dim nodelist3 As XmlNodeList
                        Try

                            Dim node3 As XmlNode
                            ' All balance blocks of the envelope are walked for every account
                            ' name, and only the one whose position equals the name's position is
                            ' used. For example the third TNETSAACCNAME (Occurence 2) takes the
                            ' third TNETSABAL (occur3 2); a name with no block at its position
                            ' adds no row.
                            nodelist3 = node.SelectNodes("TNETSABAL")

                            For Each node3 In nodelist3

                                If Occurence = occur3 Then


                                    ' A missing element leaves its value empty, so its cell stays
                                    ' blank and the other figures of the block are still written.
                                    Dim OpeningBal As String = "" : Dim DrAmt As String = "" : Dim CrAmt As String = "" : Dim ClosingBal As String = ""
                                    Try
                                        OpeningBal = node3.SelectSingleNode("TNETSAOPBAL").InnerText()
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DrAmt = node3.SelectSingleNode("TNETSANETT/TNETSADEBIT").InnerText()
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        CrAmt = node3.SelectSingleNode("TNETSANETT/TNETSACREDIT").InnerText()
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ClosingBal = node3.SelectSingleNode("TNETSACLBAL").InnerText()
                                    Catch ex As Exception

                                    End Try



                                    ' GFName later names the new worksheet and is used to delete
                                    ' it if it ends up empty.
                                    GFName = "SummaryOfBalances"
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = LedgerName
                                    ' A minus sign decides the column: an opening balance of
                                    ' "-1500.00" goes to cell 1 as "1500.00", while "200.00" goes
                                    ' to cell 2, and the closing balance is split the same way
                                    ' between cells 5 and 6. Debits lose any minus sign and
                                    ' credits are written as received.
                                    If OpeningBal.Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OpeningBal.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = OpeningBal
                                    End If
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DrAmt.Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = CrAmt
                                    If ClosingBal.Contains("-") Then
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClosingBal.Replace("-", "")
                                    Else
                                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ClosingBal
                                    End If

                                End If

                                occur3 += 1
                            Next
                        Catch ex As Exception

                        End Try


                        Occurence += 1
                    Next

                Next


            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Verification of Balances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            ' Reached only when parsing finished; an empty grid ends the run here before any
            ' worksheet is added.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("Verification of Balances: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            Dim xlWokSheet1 As Object
            ' Excel makes the sheet it adds the active one, so every later ActiveSheet call works
            ' on this new sheet.
            xlWokSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim Sparam1 As String = GFName

            '' RENAME NEW SHEET
            Try
                ' If ListOfSheetNames fails or Excel rejects the name, the sheet keeps the name
                ' Excel gave it.
                Dim Newname As String = ListOfSheetNames(Sparam1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = Newname
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            '*********Seting Column Headers In Excel Sheet

            For Z = 0 To Dgv_Display.Columns.Count - 1
                ' Row 1 takes the grid's header texts so the data pasted below lines up column for
                ' column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Z + 1) = Dgv_Display.Columns(Z).HeaderText.ToString
            Next Z


            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True


                ' Headers are left out of the copy because row 1 is already filled; the grid goes
                ' to the clipboard as tab-separated Unicode text and is pasted from A2, so seven
                ' columns and ten rows target A2 through row 11 of the column letter
                ' ConvertToLetter gives for 7. The clipboard is cleared after pasting.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim SelectResult As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(SelectResult, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' Later steps reach the sheet again through ActiveSheet rather than through xlSheet.
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            ' Selecting row 2 before freezing panes keeps the header row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            Dim j As Object
            ' Any used column wider than 80 after autofit is capped at 80 and set to wrap text, so
            ' long ledger names grow in height instead of width.
            For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
            Next

            Try

                ' Columns B to G hold the six amount cells of each grid row, so they get the Comma
                ' style while column A keeps the names.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' EXCEL SHEET Formatting


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Try
                    ' Failures in these two calls are ignored so the alignment already applied
                    ' stays.
                    HormoniseColName()
                    HormoniseWorksheetName()

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            EndProgressBar()


            ' Alerts are off so deleting the sheet below does not ask the user to confirm.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try

                ' An empty A1 is taken to mean nothing reached the new sheet, so the sheet named
                ' GFName is deleted and the user is told no records were found.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty) Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete

                    EndProgressBar()
                    MessageBox.Show("Verification of Balances: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception

            End Try

            Try
                ' The temporary file is removed whether or not the fallback load used it.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' The form closes only after a completed run; the early exits above leave it open.
            Close()

        Catch ex As Exception
            ' Any error not handled by the inner blocks ends here with a message; the Finally
            ' block still resets the Excel settings.
            EndProgressBar()
            MessageBox.Show("Verification of Balances: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        Finally
            ' Runs after every path, including each Exit Sub, so DisplayAlerts and ScreenUpdating
            ' are always switched back on.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
