' Rerun_Periodic takes the request held in GlobalVariable1.gReSecFld, gets a reply from
' Response_TallyRequest, strips unwanted characters and parses the reply as XML into rows of
' Dgv_Display, one row per account whose current-year, previous-year and variance nodes follow its
' name node. The grid is then copied through the clipboard into a new worksheet placed after the
' active sheet. That sheet is renamed from ListOfSheetNames, formatted, cut down to four columns
' and passed to the shared header and sheet-name helpers. GlobalVariable1 carries the state
' between these steps: the request, the folder for a fallback XML file, GFName and the progress
' bar. On the normal path the fallback file is deleted and the form closes.
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting
Imports PRISAREX_Tab
Imports PRISAREX_PF
Partial Public Class Frm_Periodic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and appends to Dgv_Display without clearing it, so any rows already in
    ''' the grid take part in the zero-row check and the paste.
    ''' </summary>
    Public Sub Rerun_Periodic()
        ' The Finally block at the end turns this and DisplayAlerts back on for every exit,
        ' including those after a connection error, an empty response, a parse error or zero rows.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            Dim responseString As String = Nothing

            GlobalVariable1.RequestXML = Nothing
            Try
                GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld


                responseString = Nothing

                ' Any exception from this call reaches the Catch of this block, is shown as a
                ' connection error and ends the method before the grid is touched.
                responseString = GlobalVariable1.Response_TallyRequest()

                Try
                    ' If the reply is Nothing, Replace throws and the error is ignored, so Nothing
                    ' reaches the check below unchanged.
                    responseString = responseString.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' HttpReplace runs here and again just after this block, and errors from both
                    ' calls are ignored.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB, comparing a String to Nothing with = also matches the empty string. A null
            ' reply and an empty reply both leave here with no message and without EndProgressBar.
            If responseString = Nothing Then
                Exit Sub
            End If
            Try
                Dim input As String = responseString
                ' Removes encoded CR/LF pairs, lone CR or LF, and &quot; entities before parsing.
                ' For example, "A&quot;B&#13;&#10;C" becomes "ABC", so quote characters in values
                ' are dropped entirely.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim components As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = components.Replace(input, "")
                responseString = result
            Catch ex As Exception

            End Try
            Try

                Dim doc As New XmlDocument()
                ' If the cleaned text does not parse, GetNewXMLFile gets the same text and the
                ' document is loaded from test_Db.XML under pfFolderPath instead. A failure there
                ' reaches the Catch further down, which reports it and exits.
                Try
                    doc.Load(New StringReader(responseString))
                Catch ex As Exception
                    GetNewXMLFile(responseString)
                    doc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path /ENVELOPE matches the document element only when it is named
                ' ENVELOPE, so this loop runs zero times or once.
                Dim TallyCompanyNode As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DispName As String = ""
                Dim DisplayName As String = ""
                For Each RootNode As XmlNode In TallyCompanyNode
                    ' j advances once per previous-year node and i once per variance node; both
                    ' are reset per account name. A row is written only when they are equal.
                    Dim j As Integer = 0
                    ' The current-year, previous-year and variance lists below take only the node
                    ' that follows the account name before the next account name, so with one of
                    ' each per account, i = j = 0 gives each account its own row.
                    Dim TblScr_120_Node As XmlNodeList = RootNode.SelectNodes("TNETSAACCNAME")
                    For Each TblScr_120Node As XmlNode In TblScr_120_Node
                        ' DisplayName is reset for each account so that a missing TNETSADISPNAME
                        ' child leaves the first cell empty instead of repeating the previous
                        ' account's name.
                        DisplayName = ""
                        Try
                            DisplayName = TblScr_120Node.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim i As Integer = 0
                        j = 0
                        ' The XPath picks the first following sibling that is either an account
                        ' name or a current-year balance, and keeps it only if it is the balance.
                        ' For siblings NAME1, CUR, PREV, VAR, NAME2, NAME3, the list for NAME1
                        ' holds CUR's closing-balance children, while NAME2 gets an empty list and
                        ' produces no row.
                        Dim TblScr_120_1_Node As XmlNodeList = TblScr_120Node.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBCURRYRBAL][1][self::TNETSATBCURRYRBAL]/TNETSATBCURRYRCLBAL")
                        For Each TblScr_120_1Node As XmlNode In TblScr_120_1_Node
                            ' The debit defaults to "" so the Replace below still works when the
                            ' debit element is missing. The credit defaults to Nothing.
                            Dim TBCurDBAmt As String = ""
                            Dim TBCurCRAmt As String = Nothing
                            Try
                                TBCurDBAmt = TblScr_120_1Node.SelectSingleNode("TNETSATBCURRYRCLDRBAL").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                TBCurCRAmt = TblScr_120_1Node.SelectSingleNode("TNETSATBCURRYRCLCRBAL").InnerText
                            Catch ex As Exception

                            End Try

                            ' This query and the variance query are run again inside each
                            ' enclosing loop, so every current-year entry is paired with every
                            ' previous-year and variance entry of the same account.
                            Dim TblScr_120_2_Node As XmlNodeList = TblScr_120Node.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBPREVYRBAL][1][self::TNETSATBPREVYRBAL]/TNETSATBPREVYRCLBAL")
                            For Each TblScr_120_2Node As XmlNode In TblScr_120_2_Node
                                Dim TBPrevDBAmt As String = ""
                                Dim TBPrevCRAmt As String = ""
                                Try
                                    TBPrevDBAmt = TblScr_120_2Node.SelectSingleNode("TNETSATBPREVYRCLDRBAL").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    TBPrevCRAmt = TblScr_120_2Node.SelectSingleNode("TNETSATBPREVYRCLCRBAL").InnerText
                                Catch ex As Exception

                                End Try

                                Dim TblScr_120_3_Node As XmlNodeList = TblScr_120Node.SelectNodes("following-sibling::*[self::TNETSAACCNAME or self::TNETSATBVARIANCE][1][self::TNETSATBVARIANCE]")
                                For Each TblScr_120_3Node As XmlNode In TblScr_120_3_Node
                                    ' With two previous-year and two variance nodes, i is 0 and 1
                                    ' while j is 0, then 2 and 3 while j is 1. The test therefore
                                    ' passes only once, at i = j = 0.
                                    If j = i Then
                                        Dim LineVariance As String = ""
                                        Dim LinePercentage As String = ""
                                        Dim LineVariance1 As String = ""
                                        Try
                                            LineVariance = TblScr_120_3Node.SelectSingleNode("TNETSATBVARIANCEAMT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            LinePercentage = TblScr_120_3Node.SelectSingleNode("TNETSATBVARIANCEPERCANTAGE").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            LineVariance1 = TblScr_120_3Node.SelectSingleNode("TNETSATBVARIANCEPERC").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' GFName is used later both as the key into
                                        ' ListOfSheetNames and as the sheet name deleted when A1
                                        ' turns out empty.
                                        GlobalVariable1.GFName = "PeriodicPayments"
                                        Try
                                            ' Cells are filled by position 0 to 7: name, current
                                            ' debit with its minus signs removed, current credit,
                                            ' previous debit, previous credit, variance amount,
                                            ' and the two percentage values. The Catch drops any
                                            ' cell write that fails.
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = DisplayName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = TBCurDBAmt.Replace("-", "")
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = TBCurCRAmt
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = TBPrevDBAmt
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = TBPrevCRAmt
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = LineVariance
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = LinePercentage
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = LineVariance1
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    i += 1
                                Next
                                j += 1
                            Next
                        Next
                    Next
                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                System.Windows.Forms.MessageBox.Show("Periodic Payments & Receipts: " & ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
            ' The grid stays empty when the document root is not ENVELOPE or no account has all
            ' three following nodes.
            If Dgv_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Periodic Payments & Receipts: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim worksheet As Object
            ' Worksheets.Add makes the new sheet the active sheet, and every later ActiveSheet
            ' reference relies on that.
            worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim nameOfTab As String = GlobalVariable1.GFName
            Try
                ' If the lookup or the rename throws, the sheet keeps the name Excel gave it.
                Dim ShName As String = GlobalVariable1.ListOfSheetNames(nameOfTab)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ShName
            Catch
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            For columnIndex As Integer = 0 To Dgv_Display.Columns.Count - 1
                ' Headers come from all grid columns, including the four that are deleted further
                ' down.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnIndex + 1) = Dgv_Display.Columns(columnIndex).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim Str_Value As String
            With xlWorkSheet

                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are left out of the copy because row 1 already holds them. The copied
                ' text has tab-separated cells and one line per grid row, so pasting at A2 fills
                ' the sheet from row 2.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText


                Dgv_Display.SelectAll()
                ' SelectAll is needed because GetClipboardContent returns only the selected cells.
                Str_Value = TryCast(Me.Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Str_Value, TextDataFormat.UnicodeText)
                ' The target starts at A2 and ends on row RowCount + 1, so with 10 grid rows it
                ' ends on row 11.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), misValue).Select()
                .Paste()

                ' Clearing removes the grid text set above. Whatever the user had copied before
                ' was already replaced by SetText.
                Clipboard.Clear()
            End With
            ' Later steps reach the sheet again through ActiveSheet, not through xlWorkSheet.
            releaseObject1(xlWorkSheet)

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
            ' A column still wider than 80 after AutoFit is capped at 80 and set to wrap, so long
            ' text breaks onto several lines instead of widening the sheet.
            For l = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1).select()
            Next

            Try

                ' Columns are deleted from right to left (G, F, E, D) so each letter still names
                ' the intended column; deleting D first would move G's content into F. What
                ' remains in A to D is the name, both current-year amounts and the
                ' TNETSATBVARIANCEPERC value.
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

                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                ' Only column B, the current-year debit, gets the Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' B2:G2 covers columns B to G, including columns left empty by the deletions.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Row 1 is centred again because the column-wide alignments just applied also
                ' cover the header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try

                ' Errors from either helper are ignored and the sheet is kept as it is.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' Deleting the sheet by the name in GFName happens with DisplayAlerts off, so
                ' Excel asks for no confirmation.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.GFName).Delete()
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Periodic Payments & Receipts: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception

            End Try
            Try

                ' The fallback file is removed if it exists, whether or not this run created it.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' The form closes only on the normal path and after the empty-sheet deletion. The
            ' earlier exits leave it open.
            Me.Close()
        Catch ex As Exception
            ' Catches failures from Excel steps that have no Try of their own, such as adding the
            ' sheet when no workbook is active.
            GlobalVariable1.EndProgressBar()
            System.Windows.Forms.MessageBox.Show("Periodic Payments & Receipts: " & ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()

        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub
End Class
