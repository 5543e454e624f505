' Pulls a sales extract reply through Response_TallyRequest, cleans the text and parses it as XML,
' then pairs each DSPACCNAME entry with its matching EXTRACTAMOUNT entry to fill DGV_Display_Ext
' with a party name, a debit amount and a credit amount. The grid is then copied through the
' clipboard onto a new worksheet, which is formatted. Form state is shared throughout: GFName
' picks the report kind and the sheet name, and the grid is both the parse target and the paste
' source. The progress bar and Excel's ScreenUpdating and DisplayAlerts are restored on each exit
' path.
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.ComponentModel

Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form

    Public Sub Sales_Extract()
        Try
            STartProgressBar()
            Dim Result As String
            Result = Nothing
            RequestXML = Nothing
            Try
                ' A failure to read gReSecFld is ignored, so the request still runs with
                ' RequestXML left as Nothing.
                RequestXML = gReSecFld
            Catch ex As Exception
            End Try
            Try
                Result = Nothing
                Result = Response_TallyRequest()
                Try
                    ' Strips every question mark from the reply before it is parsed.
                    Result = Result.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Only a failure of the request itself ends here; errors from the Replace and
                ' HttpReplace calls are swallowed by their own inner Try blocks.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' A VB string compared with Nothing is also true for an empty string, so an empty
            ' reply stops the run just like a missing one.
            If Result = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = Result
                ' Removes encoded CR, LF and CRLF entities and &quot; so that text values reach
                ' the grid without line breaks or quote marks.
                Dim regex1 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim output As String = regex1.Replace(input, "")
                Result = output
            Catch ex As Exception

            End Try
            Try
                Dim Datadoc As New XmlDocument
                Try
                    Datadoc.Load(New System.IO.StringReader(Result))
                Catch ex As Exception
                    ' If the text does not parse directly, GetNewXMLFile is given the reply and
                    ' the document is loaded from a fixed file path instead; that file is deleted
                    ' near the end of a successful run.
                    GetNewXMLFile(Result)
                    Datadoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path matches the root only when it is named ENVELOPE; otherwise no
                ' rows are added and the "No Records" message follows.
                Dim nodes As XmlNodeList = Datadoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim PartyName As String = ""
                For Each nd As XmlNode In nodes
                    ' Count is the index of the current DSPACCNAME within the envelope, and it
                    ' selects which EXTRACTAMOUNT belongs to that name.
                    Dim Count As Integer = 0
                    For Each nd1 As XmlNode In nd.SelectNodes("DSPACCNAME")
                        Try
                            PartyName = nd1.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim Count1 As Integer = 0
                        Try
                            For Each nd2 As XmlNode In nd.SelectNodes("EXTRACTAMOUNT")
                                ' EXTRACTAMOUNT nodes are skipped until Count1 reaches Count, and
                                ' one is used only when they match. For names A and B with amounts
                                ' a1 and a2, B has Count 1, so a1 is skipped (Count1 goes from 0
                                ' to 1) and a2 is used. After a match Count1 is incremented, so
                                ' every later amount is skipped.
                                If Count <> Count1 Then
                                    Count1 += 1
                                    Continue For
                                End If
                                Dim DAmt As String = Nothing
                                Dim CAmt As String = Nothing

                                Try
                                    DAmt = nd2.SelectSingleNode("EXTRACTDRAMT").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    CAmt = nd2.SelectSingleNode("EXTRACTCRAMT").InnerText
                                Catch ex As Exception
                                End Try
                                ' Both report kinds fill the same three cells. For any other
                                ' GFName no row is added and Count1 stays equal to Count.
                                If GFName = "Tally_SalesExtract_Details" Then
                                    Try
                                        DGV_Display_Ext.Rows.Add()
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = PartyName
                                        ' The minus sign is stripped so the debit is shown as a
                                        ' positive figure. If EXTRACTDRAMT was missing, DAmt is
                                        ' Nothing, the Replace throws, and the catch leaves the
                                        ' row holding only the party name.
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = DAmt.Replace("-", "")
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = CAmt
                                    Catch ex As Exception

                                    End Try
                                    Count1 += 1
                                ElseIf GFName = "Tally_SalesExtract_Summary" Then
                                    Try
                                        DGV_Display_Ext.Rows.Add()
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = PartyName
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = DAmt.Replace("-", "")
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = CAmt
                                    Catch ex As Exception

                                    End Try
                                    Count1 += 1
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        Count += 1
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            If DGV_Display_Ext.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Dim wksnww As Object

            ' The new sheet is inserted after the active sheet and becomes active, so every later
            ' ActiveSheet call refers to it.
            wksnww = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim wOth As String = GFName
            Try
                ' The sheet name is looked up from GFName; if the lookup or rename fails, Excel's
                ' default name is kept.
                Dim GFNameSht_Name = ListOfSheetNames(wOth)
                Globals.ThisAddIn.Application.ActiveSheet.Name = GFNameSht_Name
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 receives the grid's header texts, so the data paste starts at row 2.
            For col = 0 To DGV_Display_Ext.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_Display_Ext.Columns(col).HeaderText.ToString
            Next

            Dim ws = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            ws.Range("A1", missing).EntireRow.Font.Bold = True

            ' Headers are left out of the copy because they were already written. The grid is
            ' copied as Unicode tab-separated text, which Excel splits into cells when it is
            ' pasted.
            DGV_Display_Ext.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display_Ext.SelectAll()
            Dim dataObj2 As DataObject = DGV_Display_Ext.GetClipboardContent
            Dim bm As String = TryCast(dataObj2.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(bm, TextDataFormat.UnicodeText)
            ' The target runs from A2 to the last grid column and row RowCount + 1; for example,
            ' 10 grid rows end at row 11.
            ws.Range("A2:" & ConvertToLetter(DGV_Display_Ext.ColumnCount) & DGV_Display_Ext.RowCount + 1, missing).Select()
            ws.Paste()
            Clipboard.Clear() '' CLEAR CLIPBOARD AFTER PASTE IN EXCEL
            releaseObject1(ws)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before FreezePanes keeps the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim xx As Object
            ' Any column that autofit makes wider than 80 is capped at 80, and its text is wrapped
            ' so long values stay readable.
            For xx = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, xx + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, xx + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, xx + 1).select()
            Next
            Try
                ' Columns B and C hold the debit and credit amounts, so they get the Comma number
                ' style. A missing style only skips that step.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            ' Column A is aligned left and columns B through Z right, so amounts line up.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try
                ' This runs after the earlier centering of row 1, so the header row ends up left
                ' aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try
                EmpCol()
            Catch ex As Exception

            End Try
            Try
                EmpRow() ' Empty Rows
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' Deletes the fallback file written when the reply did not parse directly, so a
                ' later run cannot load stale data.
                If System.IO.File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            ' The form closes only after the sheet is complete; Excel alerts and screen updating
            ' are then switched back on.
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Any unexpected error still restores alerts, screen updating and the progress bar
            ' before the message is shown.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Exit Sub
        End Try
    End Sub

End Class
