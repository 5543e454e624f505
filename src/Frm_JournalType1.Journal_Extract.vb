' Builds a journal extract worksheet in Excel from an XML response. Journal_Extract gets the
' response text from GlobalVariable1.Response_TallyRequest, strips encoded line breaks and quotes,
' and parses it. Under each ENVELOPE it pairs every DSPACCNAME name with the EXTRACTAMOUNT node at
' the same position and fills DGV_Display_Ext with name, debit and credit. The grid is then pasted
' through the clipboard into a new sheet after the active one, named from
' GlobalVariable1.ListOfSheetNames by GFName, and formatted. The main exit paths end the progress
' bar before showing a message.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

    Sub Journal_Extract()

        Try

            ' The progress bar started here is ended by GlobalVariable1.EndProgressBar on each
            ' Exit Sub path and in the outer Catch.
            GlobalVariable1.STartProgressBar()
            Dim getData As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                Try
                    ' RequestXML is filled before Response_TallyRequest runs; if reading gReSecFld
                    ' throws, it stays Nothing and the request still goes ahead.
                    GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                Catch ex As Exception

                End Try

                getData = Nothing
                getData = GlobalVariable1.Response_TallyRequest()
                Try
                    ' If the response is Nothing, Replace throws and the empty Catch swallows it,
                    ' so the Nothing check further down handles that case.
                    getData = getData.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Only failures that escape the inner Try blocks reach here, and they end the
                ' whole method before any parsing.
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB a String compared to Nothing is also equal when empty, so both a missing and
            ' an empty response end the method quietly.
            If getData = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input = getData
                ' The CR+LF pair comes first in the pattern so it is removed as one match; every
                ' encoded CR, LF and &quot; is dropped before parsing.
                Dim regexObj = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result = regexObj.Replace(input, "")
                getData = result
            Catch ex As Exception

            End Try
            Try


                Dim xmldoc As New XmlDocument()
                Try
                    xmldoc.Load(New StringReader(getData))
                Catch ex As Exception
                    ' If the text does not parse, GetNewXMLFile receives it and the document is
                    ' then read from a fixed file under pfFolderPath; that file is deleted after
                    ' the sheet is built.
                    GetNewXMLFile(getData)
                    xmldoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim enveEntry As XmlNodeList = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim vendornameGet As String = Nothing
                Dim VouchDr As String = Nothing
                Dim VouchCr As String = Nothing
                For Each xn As XmlNode In enveEntry

                    ' j is the zero-based position of the current DSPACCNAME inside this ENVELOPE
                    ' and restarts at 0 for each ENVELOPE.
                    Dim j As Integer = 0

                    Dim xnList As XmlNodeList = xn.SelectNodes("DSPACCNAME")
                    For Each xnKm As XmlNode In xnList

                        vendornameGet = Nothing
                        Try
                            ' A missing DSPDISPNAME makes SelectSingleNode return Nothing and
                            ' InnerText throw, leaving the name Nothing so the row's first cell
                            ' stays empty.
                            vendornameGet = xnKm.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try
                        ' Count walks the EXTRACTAMOUNT nodes so that only the one whose position
                        ' equals j is used. For j = 1: node 0 has Count 0 ≠ 1 and is skipped
                        ' (Count becomes 1), node 1 matches and adds a row (Count becomes 2), and
                        ' node 2 is skipped again.
                        Dim Count As Integer = 0
                        Dim xnList1 As XmlNodeList = xn.SelectNodes("EXTRACTAMOUNT")
                        For Each xnKm1 As XmlNode In xnList1
                            If Rb_Details_Ext.Checked = True Then
                                ' In Details mode a skipped node jumps past the Details block to
                                ' the Summary check instead of continuing the loop.
                                If j <> Count Then
                                    Count = Count + 1
                                    GoTo CheckSummary
                                End If

                            ElseIf Rb_Summary_Ext.Checked = True Then
                                ' In Summary mode a skipped node goes straight to the next amount
                                ' node. If neither option is checked, no node is skipped.
                                If j <> Count Then
                                    Count = Count + 1
                                    Continue For
                                End If
                            End If

                            ' VouchDr and VouchCr are declared outside the loops, so they are
                            ' cleared first and an amount node without this child leaves Nothing.
                            VouchDr = Nothing
                            VouchCr = Nothing
                            Try
                                VouchDr = xnKm1.SelectSingleNode("EXTRACTDRAMT").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                VouchCr = xnKm1.SelectSingleNode("EXTRACTCRAMT").InnerText
                            Catch ex As Exception

                            End Try
                            ' The GFName value, not the radio buttons, decides which of the two
                            ' row-adding blocks runs.
                            If GlobalVariable1.GFName = "JournalExtract_Details" Then
                                GlobalVariable1.GFName = "JournalExtract_Details"


                                Try

                                    ' The amounts are read before the row is added, so if a value
                                    ' is still Nothing no row is added.
                                    ' Minus signs are removed, so amounts show unsigned and only
                                    ' the column tells debit from credit.
                                    Dim drAmount As String = VouchDr.Replace("-", "")
                                    Dim crAmount As String = VouchCr.Replace("-", "")
                                    DGV_Display_Ext.Rows.Add()

                                    ' RowCount - 1 addresses the row just added; cells 0, 1 and 2
                                    ' hold name, debit and credit.
                                    DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = vendornameGet

                                    DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = drAmount

                                    DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = crAmount

                                Catch ex As Exception

                                End Try

                                Count = Count + 1
                            End If
CheckSummary:
                            If GlobalVariable1.GFName = "JournalExtract_Summary" Then

                                GlobalVariable1.GFName = "JournalExtract_Summary"


                                Try

                                    Dim drAmount As String = VouchDr.Replace("-", "")
                                    Dim crAmount As String = VouchCr.Replace("-", "")
                                    DGV_Display_Ext.Rows.Add()

                                    DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = vendornameGet

                                    DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = drAmount

                                    DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = crAmount

                                Catch ex As Exception

                                End Try

                                Count = Count + 1
                            End If
                        Next
                        j = j + 1

                    Next
                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Parsing errors inside the loops are swallowed per row, so an empty grid here can
            ' also mean every row failed.
            If DGV_Display_Ext.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' The first argument (Before) is omitted, so the new sheet is placed after the current
            ' active sheet and becomes the active sheet that all later ActiveSheet calls format.
            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


            Dim GFNAME As String = GlobalVariable1.GFName
            Try
                ' If GFName has no entry in ListOfSheetNames or the name is rejected, the empty
                ' Catch keeps the default name Excel gave the new sheet.
                Dim sheetName As String = GlobalVariable1.ListOfSheetNames(GFNAME)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
            Catch

            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try


            Dim i As Integer
            Dim xlWorkSheet As Object
            Dim misValue As Object

            For i = 0 To DGV_Display_Ext.Columns.Count - 1

                ' Row 1 takes the grid's header texts, one per column, starting at column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display_Ext.Columns(i).HeaderText.ToString()

            Next


            xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
            misValue = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Headers are left out of the copy because row 1 already holds them.
                DGV_Display_Ext.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display_Ext.SelectAll()
                Dim CLIPBOARD_HEADERS As String = TryCast(DGV_Display_Ext.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(CLIPBOARD_HEADERS, TextDataFormat.UnicodeText)
                ' The target starts at A2 and ends at the last grid column and row RowCount + 1;
                ' with 3 columns and 25 rows that is A2 to the third column letter in row 26.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display_Ext.ColumnCount) & (DGV_Display_Ext.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)

            ' Tab color, autofit and alignment are applied to the whole used range; the later
            ' steps override parts of it.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, freezing panes locks row 1 so the headers stay visible while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            ' After autofit, any column wider than 80 is capped at 80 and wrapped so long names
            ' stay readable.
            For colIndex As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).select()
            Next
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                ' B and C hold the debit and credit text, and each gets Comma style in its own Try
                ' so a failure on one does not stop the other.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Column A (names) is left-aligned and columns B through Z are right-aligned,
                ' overriding the left alignment set on the used range above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' This runs after the centering set on row 1 earlier, so the header row ends up
                ' left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()
            Try
                ' The fallback file is removed whether or not it was used in this run; a failed
                ' delete is ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                ' Both calls run in one Try, so if the first throws the second is skipped.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes before screen updating and alerts are turned back on.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any failure not caught further in ends here; EndProgressBar is called twice on this
            ' path.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try


    End Sub

End Class
