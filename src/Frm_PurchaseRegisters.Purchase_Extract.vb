' Builds a purchase-register extract worksheet in Excel from a Tally XML response.
' Purchase_Extract sends the request held in gReSecFld through Response_TallyRequest, strips
' characters and entities that would stop the XML from parsing, and loads the result; if that
' fails, it loads a copy written to disk by GetNewXMLFile instead. Each DSPACCNAME name is paired
' by position with an EXTRACTAMOUNT debit/credit pair and added as a row in DGV_Display_Ext. The
' grid is then pasted through the clipboard into a new sheet placed after the active one, the
' sheet is formatted, and the form closes. Each early exit ends the progress bar first.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GFName decides whether any rows are produced: only "Tally_PurRegExtract_Details" and
    ''' "Tally_PurRegExtract_Summary" add grid rows, so any other value ends at the "No Records"
    ''' message.
    ''' </summary>
    Public Sub Purchase_Extract()
        Try
            Call STartProgressBar()
            Dim Response As String = Nothing

            RequestXML = Nothing

            Try
                Try
                    ' RequestXML must be set before Response_TallyRequest runs, since the request
                    ' is built from it.
                    RequestXML = gReSecFld

                Catch ex As Exception

                End Try


                Response = Nothing
                ' An exception from the request lands in the outer handler below, which reports a
                ' Tally connection error and leaves without touching the workbook.
                Response = Response_TallyRequest()

                Try
                    ' Question marks are removed from the raw response before parsing. A Nothing
                    ' response throws here, and the empty handler swallows it.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' For a String, comparing with Nothing using = is also true for "", so an empty
            ' response exits here as well.
            If Response = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            ' Encoded CR/LF entities and &quot; are deleted outright, not replaced with spaces, so
            ' text split across lines joins up.
            Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"

            Try
                Dim input As String = Response
                Dim regex As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim output As String = regex.Replace(input, "")
                Response = output
            Catch ex As Exception

            End Try

            Try
                ' Chr(5) is not allowed in XML 1.0, so it is turned into a space before Load.
                Response = Response.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xDoc_D As XmlDocument = New XmlDocument()

                Try
                    xDoc_D.Load(New StringReader(Response))
                Catch ex As Exception
                    ' Fallback path: the response is rewritten to test_Db.XML, and that file is
                    ' loaded instead. The file is deleted near the end of this method.
                    Call GetNewXMLFile(Response)
                    xDoc_D.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path "/ENVELOPE" can match only the document element, so the outer
                ' loop runs at most once.
                Dim eleEnvelope_D As XmlNodeList = xDoc_D.DocumentElement.SelectNodes("/ENVELOPE")
                Dim xMLDMName As String = ""
                For Each eleHeaders_D As XmlNode In eleEnvelope_D
                    Dim i_d12 As Integer = 0

                    For Each nodeVoucher_D As XmlNode In eleHeaders_D.SelectNodes("DSPACCNAME")
                        Try
                            ' If DSPDISPNAME is missing, xMLDMName keeps the previous account's
                            ' name, and that name is written again.
                            xMLDMName = nodeVoucher_D.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception

                        End Try

                        ' i_inn counts EXTRACTAMOUNT siblings so that the nth DSPACCNAME is
                        ' matched with the nth EXTRACTAMOUNT. For example, with i_d12 = 1 the
                        ' first amount is skipped (i_inn 0→1) and the second is used; later
                        ' amounts no longer match because i_inn has passed i_d12.
                        Dim i_inn As Integer = 0

                        Try
                            For Each eleExtract_D As XmlNode In eleHeaders_D.SelectNodes("EXTRACTAMOUNT")

                                If i_d12 = i_inn Then
                                    Dim DrAmt As String = Nothing
                                    Dim CrAmt As String = Nothing

                                    Try
                                        DrAmt = eleExtract_D.SelectSingleNode("EXTRACTDRAMT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        CrAmt = eleExtract_D.SelectSingleNode("EXTRACTCRAMT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' In both modes, column 0 holds the name, column 1 the debit
                                    ' and column 2 the credit. A missing amount node leaves its
                                    ' cell empty.
                                    If GFName = "Tally_PurRegExtract_Details" Then
                                        Try
                                            DGV_Display_Ext.Rows.Add()
                                            DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = xMLDMName

                                            If DrAmt IsNot Nothing Then
                                                ' The minus sign is stripped so debits show as
                                                ' positive figures. The credit is written as
                                                ' received.
                                                DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = DrAmt.Replace("-", "")
                                            End If

                                            DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = CrAmt
                                        Catch ex As Exception

                                        End Try
                                    ElseIf GFName = "Tally_PurRegExtract_Summary" Then
                                        Try
                                            DGV_Display_Ext.Rows.Add()
                                            DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(0).Value = xMLDMName

                                            If DrAmt IsNot Nothing Then DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(1).Value = DrAmt.Replace("-", "")

                                            DGV_Display_Ext.Rows(DGV_Display_Ext.RowCount - 1).Cells(2).Value = CrAmt
                                        Catch ex As Exception

                                        End Try
                                        ' The Summary branch counts the amount itself and skips
                                        ' the shared increment below, so the counter still
                                        ' advances by exactly one.
                                        i_inn += 1
                                        Continue For
                                    Else
                                        ' For any other GFName, i_inn is not advanced and nothing
                                        ' is written.
                                        Continue For
                                    End If
                                End If
                                i_inn += 1
                            Next
                        Catch ex As Exception

                        End Try
                        ' Advances to the next account name. It runs even when the amount loop
                        ' threw, which keeps later names aligned with their amounts.
                        i_d12 += 1
                    Next
                Next
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try

            ' Stops before a sheet is created, so an empty extract leaves the workbook unchanged.
            If DGV_Display_Ext.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If


            Dim sheet As Object
            ' The first argument (Before) is omitted, so the new sheet goes after the current
            ' active sheet and becomes the active sheet.
            sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim SheetName As String = GFName
            Try

                ' If the lookup or the rename fails, for example because the name is already in
                ' use, the sheet keeps Excel's default name.
                Dim newSheetName As String = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & newSheetName
            Catch

            End Try

            Try
                Call Delimiters()
            Catch ex As Exception

            End Try


            ' The headers come from the grid columns, because the clipboard copy below excludes
            ' header text.
            For H = 0 To (DGV_Display_Ext.Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, H + 1) = DGV_Display_Ext.Columns(H).HeaderText.ToString

            Next

            '-------------------Copy to CLipboard -----------------------------
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim ObjSheet_1Excel As Object

            ObjSheet_1Excel = xlWorkSheet
            ObjSheet_1Excel.Range("A1", misValue).EntireRow.Font.Bold = True
            Dim Pasted As String
            ' All cells are copied as tab-separated Unicode text, which Excel splits into cells
            ' when pasted.
            DGV_Display_Ext.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display_Ext.SelectAll()
            Pasted = TryCast(DGV_Display_Ext.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(Pasted, TextDataFormat.UnicodeText)

            ' The target runs from A2 to the column letter of the last grid column, with one extra
            ' row for the header. For example, 3 columns and 10 rows give "A2:C11" when
            ' ConvertToLetter(3) returns "C".
            ObjSheet_1Excel.Range("A2:" & ConvertToLetter(DGV_Display_Ext.ColumnCount) & DGV_Display_Ext.RowCount + 1, misValue).Select()
            ObjSheet_1Excel.Paste()

            ' The clipboard is cleared after pasting so the grid text does not stay available to
            ' other applications.
            Clipboard.Clear()

            ObjSheet_1Excel = Nothing
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Center multiple cells at once
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 first makes FreezePanes lock row 1 as the header.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Dim iColCnt As Object
            ' AutoFit can make long text columns very wide, so any column over 80 is capped at 80
            ' and wrapped.
            For iColCnt = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCnt + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCnt + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColCnt + 1).select()
            Next
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select
                ' Columns B and C hold the debit and credit amounts pasted from grid cells 1 and
                ' 2, so they get number formatting.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try


            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft



                ' This right-aligns whole columns B to Z, header cells included. The step at A1
                ' below resets the header row afterwards.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Catch ex As Exception

            End Try


            Try


                ' This runs after the column alignments, so row 1 ends up left-aligned and not
                ' centred as set earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Catch ex As Exception

            End Try

            Call EndProgressBar()
            Try
                ' This removes the fallback file written by GetNewXMLFile, if one was created
                ' during parsing.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                ' The rename steps run last and on the finished sheet. Their failures are ignored,
                ' so the extract still completes.
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' Excel's DisplayAlerts and ScreenUpdating are turned back on after the form closes,
            ' on the success path as well as in the handler below.
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Any error outside the inner handlers restores the Excel display settings before the
            ' message is shown.
            Call EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Call EndProgressBar()
        End Try
    End Sub

End Class
