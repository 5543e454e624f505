' Fetches the Receipts and Payments report as XML, loads it into the form's DGV_Display grid, and
' copies the grid to a new formatted worksheet in the active Excel workbook. RecPay puts the
' request in the shared RequestXML field and reads the reply through Response_TallyRequest. It
' cleans the reply and parses it, either in memory or from a temporary file written by
' GetNewXMLFile. Each ledger name is paired with its amounts by position, and the amount signs are
' inverted before the rows reach Excel through the clipboard. Every exit from RecPay ends the
' progress bar and switches Excel screen updating and alerts back on.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Reflection
Imports System.Windows.Forms
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class Frm_RecPay
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' RecPay runs the whole export in one pass. Screen updating and alerts are switched off first,
    ''' so the many sheet selections below do not redraw and Excel does not prompt.
    ''' </summary>
    Sub RecPay()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        Try
            STartProgressBar()
            Dim tdlString As String = Nothing

            ' The envelope asks for the Receipts and Payments report in XML. An inline TDL block
            ' modifies the report to set IsLedgerWise and ExplodeFlag to Yes. The text is stored
            ' in the shared RequestXML field before Response_TallyRequest, which takes no
            ' argument, is called.
            RequestXML = Nothing
            Try
                RequestXML = "<ENVELOPE>" & _
                                 "<HEADER>" & _
                                    "<VERSION>1</VERSION>" & _
                                    "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                    "<TYPE>Data</TYPE>" & _
                                    "<ID>Receipts and Payments</ID>" & _
                                "</HEADER>" & _
                                "<BODY>" & _
                                    "<DESC>" & _
                                        "<STATICVARIABLES>" & _
                                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                            "<DSPShowNett>Yes</DSPShowNett>" & _
                                        "</STATICVARIABLES>" & _
                                        "<TDL><TDLMESSAGE>" & _
                                              "<REPORT NAME=""Receipts and Payments"" ISMODIFY=""Yes"">" & _
                                               "<ADD> SET: IsLedgerWise :""Yes""</ADD>" & _
                                               "<ADD> SET: ExplodeFlag :""Yes""</ADD>" & _
                                             "</REPORT>" & _
                                        "</TDLMESSAGE></TDL>" & _
                                    "</DESC>" & _
                                "</BODY>" & _
                             "</ENVELOPE>"
                tdlString = Nothing
                tdlString = Response_TallyRequest()
                Try
                    ' Every "?" is removed from the reply. If the reply is Nothing, Replace
                    ' throws, the empty catch swallows it, and tdlString stays Nothing, so the
                    ' check below ends the run.
                    tdlString = tdlString.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any failure while building the request or reading the reply ends the run here
                ' with a connection message. Nothing has been added to the grid or the workbook at
                ' this point.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, a string compared to Nothing with = is also equal when it is empty.
            ' So both a missing reply and an empty reply end the run quietly, with no message.
            If tdlString = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Try
                Dim input As String = tdlString
                ' Encoded line breaks and &quot; are stripped before parsing, so quote characters
                ' disappear from ledger names.
                Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regex.Replace(input, "")
                tdlString = result

            Catch ex As Exception

            End Try
            Try


                Dim xmlDoc As New Xml.XmlDocument()
                Try
                    xmlDoc.Load(New StringReader(tdlString))
                Catch ex As Exception
                    ' When the text will not parse in memory, GetNewXMLFile is called with the
                    ' same text, and test_Db.XML is then loaded from the WINCER folder. That file
                    ' is removed after the sheet is built, or when the run stops with no sheet.
                    GetNewXMLFile(tdlString)

                    ' If this load fails too, control goes to the catch further down, which shows
                    ' the error and deletes the temporary file.
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                ' The query is absolute, so it returns the root only when the root is named
                ' ENVELOPE. Any other root gives an empty list, no rows are added, and the run
                ' ends with the no-records message.
                Dim Nodes As Xml.XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim ledName As String = ""
                For Each Node1 As Xml.XmlNode In Nodes

                    ' counter is the position of the current DSPACCNAME under the envelope. It
                    ' picks which RPAMT belongs to that ledger, and it advances once per ledger at
                    ' the end of the outer loop.
                    Dim counter As Integer = 0
                    For Each n As Xml.XmlNode In Node1.SelectNodes("DSPACCNAME")
                        Try
                            ' If a ledger has no DSPDISPNAME, ledName is cleared and this row has
                            ' an empty name.
                            ledName = n.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                            ledName = ""
                        End Try


                        Dim counter1 As Integer = 0

                        Try
                            ' Every RPAMT is walked for each ledger, but only the one at the
                            ' ledger's position is used. For the second DSPACCNAME (counter 1),
                            ' the first RPAMT is skipped through nextstep, and the second
                            ' (counter1 1) fills the row. If there are fewer RPAMT than DSPACCNAME
                            ' nodes, the later ledgers get no row.
                            For Each n1 As Xml.XmlNode In Node1.SelectNodes("RPAMT")
                                If Not counter = counter1 Then
                                    GoTo nextstep
                                End If

                                Dim SubOpBal As String = Nothing
                                Dim MainOpBal As String = Nothing
                                Try
                                    ' A missing RPSUBAMT or RPMAINAMT leaves its value Nothing.
                                    ' The Contains call below then throws, the catch swallows it,
                                    ' and that cell stays empty.
                                    SubOpBal = n1.SelectSingleNode("RPSUBAMT").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    MainOpBal = n1.SelectSingleNode("RPMAINAMT").InnerText
                                Catch ex As Exception

                                End Try
                                ' GFName is later passed to ListOfSheetNames to choose the new
                                ' sheet's name.
                                GFName = "Tally_Rec_Pay"
                                Try
                                    ' Each row added here holds the ledger name in column 0, the
                                    ' RPSUBAMT text in column 1 and the RPMAINAMT text in column
                                    ' 2.
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(0).Value = ledName
                                    Try
                                        ' The sign is inverted: "-2500.00" is stored as "2500.00",
                                        ' and "2500.00" as "-2500.00". Replace removes every
                                        ' hyphen in the text, not only a leading one.
                                        If SubOpBal.Contains("-") Then
                                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = SubOpBal.Replace("-", "")
                                        Else
                                            If SubOpBal = "" Then
                                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                            Else
                                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = "-" + SubOpBal
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ' The main amount gets the same sign inversion as the sub
                                        ' amount. An empty text stays empty.
                                        If MainOpBal.Contains("-") Then
                                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(2).Value = MainOpBal.Replace("-", "")
                                        Else
                                            If MainOpBal = "" Then
                                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(2).Value = ""
                                            Else
                                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(2).Value = "-" + MainOpBal
                                            End If

                                        End If
                                    Catch ex As Exception

                                    End Try
                                Catch ex As Exception

                                End Try

' counter1 advances for skipped and used RPAMT nodes alike, so it always equals the position of
' n1.
nextstep:
                                counter1 += 1
                            Next
                        Catch ex As Exception

                        End Try

                        counter += 1

                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                Exit Sub
            End Try

            ' When parsing produced no rows, no sheet is created. The temporary file is removed
            ' before leaving.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                Exit Sub
            End If

            Dim xlWorkSheet1 As Object
            ' The new sheet is inserted directly after the active sheet and becomes the active
            ' sheet. Every later ActiveSheet reference therefore writes to it.
            xlWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim currentCompany As String = GFName
            Try
                ' If ListOfSheetNames fails or Excel rejects the name, the error is swallowed and
                ' the sheet keeps Excel's default name.
                Dim SheetName As String = ListOfSheetNames(currentCompany)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 takes the grid's header texts, one per column, starting at column A.
            For i As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Header text is left out of the copy because row 1 is already filled. The paste
                ' range starts at A2 and ends in the last grid column on row RowCount + 1. For
                ' example, a grid with 3 columns and 10 rows fills rows 2 to 11.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim dataString As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataString, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                ' The clipboard is cleared so the grid text does not stay there after the paste.
                Clipboard.Clear()
            End With

            ' From here on, the sheet is reached through ActiveSheet, not through the xlWorkSheet
            ' variable handed to releaseObject1.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Row 2 is selected before FreezePanes, so the split falls under row 1 and the header
            ' row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            With Globals.ThisAddIn.Application.ActiveSheet
                .Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                .Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .cells(1, 1).EntireRow.font.bold = True
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Dim iCol, colCount As Object
            ' colCount is one less than the used column count, so the loop from 0 to colCount
            ' visits each used column once. With three used columns, iCol takes the values 0, 1
            ' and 2.
            colCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

            For iCol = 0 To colCount
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.select()


                ' Columns wider than 80 after autofit are narrowed to 80 and set to wrap, so long
                ' text breaks across lines instead of widening the column.
                If Globals.ThisAddIn.Application.selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).select()
            Next

            Try
                ' Column A is left aligned and columns B through E are right aligned. Selecting
                ' whole columns also changes the header cells in row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.selection.entirecolumn.select()
                Globals.ThisAddIn.Application.selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.selection.entirecolumn.select()
                Globals.ThisAddIn.Application.selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' Columns B and C hold the two amount columns and get Excel's built-in Comma
                ' style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                ' The header row is centered again because the whole-column alignments above also
                ' changed row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.selection.EntireRow.Select()
                Globals.ThisAddIn.Application.selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            EndProgressBar()

            Try
                ' This removes the temporary file that exists only when the in-memory parse
                ' failed. The Exists check skips the delete when the file was never written.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' The form closes before screen updating and alerts are switched back on.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any error not caught above, including one raised while building the sheet, ends the
            ' run here. The message is shown and Excel's screen updating and alerts are restored.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
    End Sub

End Class
