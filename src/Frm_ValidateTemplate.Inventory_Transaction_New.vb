' Fetches every voucher through an XML export request, keeps those whose type name matches the
' Inv_Validate_VchType setting, and lists each one's type and number in DGV_Display2. The grid is
' then copied into a newly added worksheet, which is renamed, formatted and filtered. Control runs
' in a fixed order: build and send the request, strip entities, parse (falling back to a file in
' the user's folder), fill the grid, stop if it is empty, otherwise write the sheet and close the
' form. Form-level state such as norecords, GFName, Validate_ShtName and pfFolderPath is read or
' set along the way.
#Region "Imports"
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Newtonsoft.Json
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
#End Region

Partial Public Class Frm_ValidateTemplate
    Inherits System.Windows.Forms.Form

#Region "Inventory_Transaction_New"
    ''' <summary>
    ''' Rows are appended to whatever DGV_Display2 already holds and the grid is never cleared here,
    ''' so rows present before the call are exported too; the grid's columns must already exist
    ''' because their header texts become the sheet headings.
    ''' </summary>
    Sub Inventory_Transaction_New()
        Dim Response_TallyRequest_Inv As String
        Dim xmlDoc As XmlDocument
        Dim tp As XmlNodeList, row As XmlNode
        Dim strVchNumber As String, strVchType As String, strAltVchType As String
        Dim strNarration As String, strPartyName As String
        Dim strAltVchNumber As String
        ' Reset first so a previous run's result cannot carry over; it becomes True only when the
        ' grid ends up empty.
        norecords = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Response_TallyRequest_Inv = Nothing
            RequestXML = Nothing
            Try
                ' The collection has TYPE Voucher and no filter, so vouchers of every type come
                ' back despite its name, and the type filtering happens in the loop below.
                RequestXML = "<ENVELOPE>" & _
                  "<HEADER>" & _
               "<VERSION>1</VERSION>" & _
               "<TALLYREQUEST>Export</TALLYREQUEST>" & _
               "<TYPE>Collection</TYPE>" & _
               "<ID>List of All Sales Vouchers</ID>" & _
              "</HEADER>" & _
              "<BODY>" & _
              "<DESC>" & _
               "<STATICVARIABLES>" & _
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
               "</STATICVARIABLES>" & _
               "<TDL>" & _
                "<TDLMESSAGE>" & _
              "<COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                    "<TYPE>Voucher</TYPE>" & _
                "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration</FETCH>" & _
              "</COLLECTION>" & _
                "</TDLMESSAGE>" & _
               "</TDL>" & _
              "</DESC>" & _
              "</BODY>" & _
             "</ENVELOPE>"

                Try
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                Response_TallyRequest_Inv = Nothing
                ' Any exception from sending the request lands in the catch below, which restores
                ' screen updating, reports the connection error and leaves before anything is
                ' parsed.
                Response_TallyRequest_Inv = Response_TallyRequest()
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' For strings, VB treats an empty string as equal to Nothing, so an empty response
            ' also ends the run here.
            If Response_TallyRequest_Inv = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
            Dim StrBody As String
            StrBody = Response_TallyRequest_Inv
            ' Encoded line breaks and &quot; entities are stripped before parsing, so double
            ' quotes vanish from every text value. For example, A&quot;B is stored as AB.
            Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
            ' Encoded breaks inside a value are removed rather than replaced by a space, so
            ' "Line1&#13;&#10;Line2" becomes "Line1Line2".
            Dim newstring As String = rgx.Replace(StrBody, "")
                Response_TallyRequest_Inv = newstring
            Catch ex As Exception

            End Try
            Try
                xmlDoc = New XmlDocument()
                Try
                    ' If the cleaned text is not well-formed XML, the response is passed to
                    ' GetNewXMLFile and the document is loaded from test_Db.XML under the user's
                    ' folder instead; that file is deleted near the end.
                    xmlDoc.Load(New StringReader(Response_TallyRequest_Inv))
                Catch ex As Exception
                    GetNewXMLFile(Response_TallyRequest_Inv)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\test_Db.XML")
                End Try
                ' An absolute XPath, so only VOUCHER elements at exactly this depth are visited.
                tp = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                For Each row In tp
                    ' Every field is reset per voucher so a failed lookup leaves the cell empty
                    ' instead of repeating the previous voucher's value.
                    strAltVchNumber = Nothing
                    strVchType = Nothing
                    strVchNumber = Nothing
                    strAltVchType = Nothing
                    strPartyName = Nothing
                    strNarration = Nothing
                    Try
                        ' If VOUCHERTYPENAME is missing, the exception skips both the type filter
                        ' and the number lookup, and the voucher is still added as a row with
                        ' empty cells.
                        strVchType = row.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' "All VchType" and any unrecognised setting keep every voucher. The
                            ' tests are case-sensitive substring matches, so a type named "Local
                            ' Sales" passes the Sales filter while "local sales" does not.
                            If Inv_Validate_VchType = "All VchType" Then
                            ElseIf Inv_Validate_VchType = "Sales" Then
                                If strVchType.Contains("Sales") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Inv_Validate_VchType = "Purchase" Then

                                If strVchType.Contains("Purchase") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Inv_Validate_VchType = "DebitNote" Then
                                If strVchType.Contains("Debit Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Inv_Validate_VchType = "CreditNote" Then
                                If strVchType.Contains("Credit Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Inv_Validate_VchType = "DeliveryNote" Then
                                If strVchType.Contains("Delivery Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Inv_Validate_VchType = "ReceiptNote" Then
                                If strVchType.Contains("Receipt Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Inv_Validate_VchType = "StockJournal" Then
                                If strVchType.Contains("Stock Journal") Then
                                Else
                                    Continue For
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        strVchNumber = row.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' The new row is the last one, so its cells are addressed through RowCount
                        ' - 1.
                        DGV_Display2.Rows.Add()
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = strVchType
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = strVchNumber

                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Try
                    ' Failures from GetCompanyName are ignored and do not stop the export.
                    GetCompanyName()
                Catch ex As Exception
                End Try
            Catch ex As Exception

            End Try


            ''To find no records #
            If DGV_Display2.RowCount = 0 Then
                ' Leaves before any worksheet is added, and the form stays open.
                norecords = True
                Exit Sub
            End If

            Dim objnewBook As Object, objselection As Object
            Dim tempback As String, tempastype As String
            ' Adding a worksheet also makes it the active sheet, so every later ActiveSheet
            ' reference targets this new sheet.
            objnewBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            If Inv_Validate_VchType = "All VchType" Then
                GFName = "Inv_AllTrans"
            ElseIf Inv_Validate_VchType = "Sales" Then
                GFName = "Inv_Sales"
            ElseIf Inv_Validate_VchType = "Purchase" Then
                GFName = "Inv_Purchase"
            ElseIf Inv_Validate_VchType = "DebitNote" Then
                GFName = "Inv_DebitNote"
            ElseIf Inv_Validate_VchType = "CreditNote" Then
                GFName = "Inv_CreditNote"
            ElseIf Inv_Validate_VchType = "DeliveryNote" Then
                GFName = "Inv_DelNote"
            ElseIf Inv_Validate_VchType = "ReceiptNote" Then
                GFName = "Inv_RecNote"
            ElseIf Inv_Validate_VchType = "StockJournal" Then
                GFName = "Inv_Stkjournal"
            End If


            tempastype = "Tally_VchNo_Dup"
            Try
                ' The name returned by ListOfSheetNames is applied to the sheet and kept in
                ' Validate_ShtName; if either step throws, the sheet keeps its default name.
                tempback = ListOfSheetNames(tempastype)
                Globals.ThisAddIn.Application.ActiveSheet.Name = tempback
                Validate_ShtName = tempback
            Catch ex As Exception

            End Try


            Try
                Delimiters()
            Catch ex As Exception

            End Try
            'To add cell heading#
            For k As Integer = 0 To DGV_Display2.Columns.Count - 1
                ' Row 1 holds the grid's header texts, one column per grid column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = DGV_Display2.Columns(k).HeaderText.ToString()
            Next
            objselection = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With objselection
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' copy the grid rows to the clipboard and paste them below the heading
                DGV_Display2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display2.SelectAll()
                ' The grid's text clipboard format is tab-separated, which lets the paste split
                ' each grid row across sheet columns.
                Dim dataInClipboard As String = TryCast(DGV_Display2.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)
                ' The target starts at row 2, so its last row is RowCount + 1; with 50 grid rows
                ' the paste fills rows 2 to 51. The end column comes from ConvertToLetter applied
                ' to the column count.
                .Range("A2:" & ConvertToLetter(DGV_Display2.ColumnCount) & CInt(DGV_Display2.RowCount + 1), misValue).Select()
                .Paste()
                ' Whatever the user had on the clipboard before this step is overwritten and then
                ' cleared.
                System.Windows.Forms.Clipboard.Clear()
            End With

            releaseObject1(objselection)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Freezing with row 2 selected keeps the heading row visible while the rows scroll.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim icount As Object
            ' Each used column is autofitted and then capped: a width above 80 is set to 80 and
            ' the column switches to wrapped text, so long values grow in height instead.
            For icount = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, icount + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, icount + 1).entirecolumn.wraptext = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, icount + 1).select()
            Next
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Columns A, D, E and F are right-aligned. This overrides the left alignment set
                ' on the used range above, but row 1 was already centred and keeps the new setting
                ' only where it applies.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select()
            Try
                ' The fallback file is removed whether or not this run created it, so a stale copy
                ' is never loaded next time.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter for the block of data that starts at A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' Both calls share one Try, so an exception in HormoniseColName means
                ' HormoniseWorksheetName is never run.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' When the first five cells of row 2 are all empty, the whole sheet grid is
                ' cleared and only a "No Records Found" message is left in A1.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' The form closes only on this path; early exits and the outer error handler leave it
            ' open.
            Me.Close()


        Catch ex As Exception
            ' Any error not caught by an inner block ends here, where the message is shown and the
            ' form is not closed.
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try

    End Sub
#End Region
End Class
