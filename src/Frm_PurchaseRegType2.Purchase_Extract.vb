' Pulls a purchase register from a Tally response, fills the DGV_Display_Ext grid with one row per
' account name, then copies that grid into a new Excel worksheet and formats it. Purchase_Extract
' runs straight through in stages: fetch the response text, strip encoded line breaks and quote
' entities, parse the ENVELOPE XML, pair each DSPACCNAME with the EXTRACTAMOUNT at the same
' position, paste the rows into a sheet, then format, delete the temporary XML file and close the
' form. Shared state lives on GlobalVariable1: GFName picks the report and the sheet name, and
' pfFolderPath locates the fallback file.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Whatever the outcome, the progress bar started below is ended on each return path. Most
    ''' Excel and cleanup steps sit in their own empty Try blocks, so one failed step does not stop
    ''' the steps after it.
    ''' </summary>
    Public Sub Purchase_Extract()
        Try

            GlobalVariable1.STartProgressBar()

            Dim TallyConnection As String = Nothing
            ' RequestXML is cleared and then set from gReSecFld before Response_TallyRequest runs.
            ' If reading gReSecFld throws, RequestXML stays Nothing.
            GlobalVariable1.RequestXML = Nothing

            Try
                Try
                    GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                Catch ex As Exception

                End Try
                TallyConnection = Nothing
                ' Only an exception from this call reaches the outer Catch, which reports a
                ' connection error. Failures in the inner Try blocks are swallowed.
                TallyConnection = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Removes every question mark in the response. If the response is Nothing, the
                    ' NullReferenceException is caught and ignored.
                    TallyConnection = TallyConnection.Replace("?", "")


                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' In VB a String compared with = Nothing is also True for "", so an empty response
            ' ends the run here.
            If TallyConnection = Nothing Then GlobalVariable1.EndProgressBar() : Exit Sub

            Try
                Dim str As String = TallyConnection
                ' Encoded CR/LF and &quot; entities are removed before parsing, so quotes inside
                ' ledger names are dropped too.
                Dim cleanRegex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim cleanedText As String = cleanRegex.Replace(str, "")
                TallyConnection = cleanedText
            Catch ex As Exception

            End Try

            '''''''''''''''reading Node and Passing Values ALue

            Try
                Dim doc As XmlDocument = New XmlDocument

                Try

                    ' Parses the cleaned text in memory first. If that fails, the raw text goes to
                    ' GetNewXMLFile, and test_Db.XML under pfFolderPath is loaded instead; the
                    ' same file is deleted near the end.
                    doc.Load(New StringReader(TallyConnection))
                Catch ex As Exception
                    GetNewXMLFile(TallyConnection)
                    doc.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim nodeList As XmlNodeList
                Dim nodeListSub As XmlNodeList
                ' The absolute path matches only a root element named ENVELOPE. Any other root
                ' gives an empty list, adds no rows and leads to the "No Records" message.
                nodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim unitName As String = ""


                For Each node As XmlNode In nodeList
                    ' j counts DSPACCNAME nodes within the envelope and selects which
                    ' EXTRACTAMOUNT to read for the current name.
                    Dim j As Integer = 0


                    For Each nodeSub As XmlNode In node.SelectNodes("DSPACCNAME")
                        Try

                            ' A DSPACCNAME without DSPDISPNAME gets an empty name.
                            unitName = nodeSub.SelectSingleNode("DSPDISPNAME").InnerText


                        Catch ex As Exception
                            unitName = ""
                        End Try
                        Dim i As Integer = 0
                        Try
                            ' Names and amounts are sibling lists, paired only by position. For
                            ' each name the amount list is walked again from the start.
                            nodeListSub = node.SelectNodes("EXTRACTAMOUNT")
                            For Each nodeSub1 As XmlNode In nodeListSub
                                ' Skips amounts until position i reaches j, so name j gets amount
                                ' j. With names A,B and amounts X,Y: j=0 gives row A,X; j=1 skips
                                ' X (i becomes 1), then gives row B,Y. Names beyond the number of
                                ' amounts produce no row.
                                If j <> i Then i = i + 1 : Continue For

                                Dim s1 As String = Nothing
                                Dim S2 As String = Nothing
                                Try
                                    s1 = nodeSub1.SelectSingleNode("EXTRACTDRAMT").InnerText
                                Catch ex As Exception
                                End Try

                                Try
                                    S2 = nodeSub1.SelectSingleNode("EXTRACTCRAMT").InnerText
                                Catch ex As Exception

                                End Try

                                ' Both report names fill the same three columns the same way. For
                                ' any other GFName no row is added, and the check falls through to
                                ' the "No Records" message.
                                If GlobalVariable1.GFName = "Tally_PurRegExtract_Details" Then
                                    Try
                                        DGV_Display_Ext.Rows.Add()
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = unitName
                                        ' The minus sign is stripped from the debit, so debits
                                        ' show unsigned. If EXTRACTDRAMT is absent, s1 is Nothing
                                        ' and the debit cell is left empty.
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = If(s1, "").Replace("-", "")
                                        ' The credit amount is copied as read, keeping any sign.
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = S2


                                    Catch ex As Exception

                                    End Try

                                    ' Advancing i past the matched amount makes every later amount
                                    ' fail the i = j test for this name.
                                    i = i + 1
                                ElseIf GlobalVariable1.GFName = "Tally_PurRegExtract_Summary" Then
                                    Try
                                        DGV_Display_Ext.Rows.Add()
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = unitName
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = If(s1, "").Replace("-", "")
                                        DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = S2


                                    Catch ex As Exception

                                    End Try

                                    i = i + 1
                                End If
                            Next


                        Catch ex As Exception

                        End Try
                        j = j + 1
                    Next

                Next

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try


            If DGV_Display_Ext.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' Worksheets.Add with only the After argument inserts the sheet right after the active
            ' sheet and makes it active. All later writes go through ActiveSheet and depend on
            ' this.
            Dim newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim GFName As String = GlobalVariable1.GFName

            Try

                ' If the lookup or the rename fails, the sheet keeps Excel's default name.
                Dim listofsheetnames = GlobalVariable1.ListOfSheetNames(GFName)

                Globals.ThisAddIn.Application.ActiveSheet.Name = listofsheetnames
            Catch ex As Exception
            End Try


            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try


            For c As Int32 = 0 To DGV_Display_Ext.Columns.Count - 1

                ' Row 1 gets the grid's column headers, so the data paste below starts at row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = (DGV_Display_Ext.Columns(c)).HeaderText.ToString()

            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            ''Heading Line 
            With xlWorkSheet
                'Font Bold
                .Range("A1", misValue).EntireRow.Font.Bold = True


                ' Headers are already in row 1, so they are left out of the copied text.
                DGV_Display_Ext.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText


                DGV_Display_Ext.SelectAll()
                ' Selecting all cells and reading the grid's Unicode text gives tab-separated
                ' rows. Placing that text on the system clipboard replaces whatever the user had
                ' copied, and Clear empties it afterwards.
                Dim sClipData As String = TryCast(DGV_Display_Ext.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(sClipData, System.Windows.Forms.TextDataFormat.UnicodeText)

                ' The target runs from A2 down to row RowCount + 1. With 10 grid rows it ends at
                ' row 11, because row 1 holds the headers.
                .Range("A2:" & ConvertToLetter(DGV_Display_Ext.ColumnCount) & DGV_Display_Ext.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

            ' Set all cells for left alignment
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Widths have already been fitted to content. Any column wider than 80 is capped at 80
            ' and wraps its text instead.
            For i = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1) Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next


            Try

                ' Columns B and C hold the debit and credit amounts from cells 1 and 2, so both
                ' get the number format of the workbook's "Comma" style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex1 As Exception
            End Try

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex1 As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting B2:Z2 by whole column right-aligns B through Z. Column A stays
                ' left-aligned for names.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex1 As Exception
            End Try


            Try

                ' Sets row 1 back to left alignment, which overrides the centring applied to the
                ' header row earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex1 As Exception
            End Try
            GlobalVariable1.EndProgressBar()


            '' To delete temp file created by Purchase Register Extract
            Try
                ' Removes the fallback file whether or not this run created it.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form is closed only on the success path, after the sheet is built. Alerts and
            ' screen updating are then switched back on.
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Catches anything not handled inside, such as a failed sheet insert or clipboard
            ' copy. Alerts and screen updating are restored before the message is shown.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub


End Class
