' Fetches vouchers from the accounting package as XML and puts the type and number of each
' matching voucher on a new worksheet. The request string is built and stored on GlobalVariable1,
' which then sends it. The reply has encoded line breaks and quotes removed and is parsed into
' VOUCHER nodes, which are filtered by Validate_VchType into DGV_Display_old. The grid's text goes
' through the clipboard into a new sheet after the active one, which is then renamed, formatted
' and trimmed according to DB_DisplayResults. Shared fields carry the outcome: norecords,
' Validate_ShtName, tabname and GFName.
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ValidateTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Requests every voucher from the accounting package and keeps those matching
    ''' Validate_VchType. It lists type and number in DGV_Display_old, then copies the grid to a new
    ''' formatted worksheet. Sets norecords to True only when the grid ends up empty; any other
    ''' failure ends with a message.
    ''' </summary>
    Public Sub Accounting_Transaction_New()

        ' Reset first so that every early exit except the empty-grid check below leaves norecords
        ' False.
        norecords = False

        Try

            Dim ResponseXML As String = Nothing

            GlobalVariable1.RequestXML = Nothing

            Try

                ' The collection asks for objects of type Voucher with the listed FETCH fields and
                ' has no voucher-type filter, so the package returns all vouchers despite the
                ' collection's name; filtering happens in the loop below.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                Try
                    ' Keeps a second copy of the request in gReSecFld; a failure here is ignored
                    ' and does not stop the request.
                    GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception
                End Try

                ResponseXML = Nothing

                ' Any exception from sending lands in the Catch below, so the post-processing
                ' steps after this block only run after a reply arrived without error.
                ResponseXML = GlobalVariable1.Response_TallyRequest()

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' A connection failure closes the progress bar, shows the exception text and turns
                ' screen updating back on before leaving, with norecords still False.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic, comparing a String to Nothing with = also matches an empty string,
            ' so both a missing and an empty reply end here without a message and without setting
            ' norecords.
            If ResponseXML = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim str As String
                str = ResponseXML
                ' Strips encoded line breaks and &quot; before parsing, so quotes inside values
                ' disappear: "A&quot;B" becomes "AB".
                Dim regEx = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim result As String = regEx.Replace(str, "")
                ResponseXML = result
            Catch ex As Exception
            End Try

            Try
                ' Load the XML string into an XML document
                Dim doc As New XmlDocument()

                Try
                    ' Parses straight from the string first; if the parser throws, the reply goes
                    ' to GetNewXMLFile and the document is loaded from the per-user test_Db.XML
                    ' path under pfFolderPath instead, the same file deleted at the end.
                    doc.Load(New IO.StringReader(ResponseXML))
                Catch ex As Exception
                    GetNewXMLFile(ResponseXML)
                    doc.Load(pfFolderPath & "\WINCER\" & "T_CAAT" & "\" & System.Environment.UserName & "\" & "test_" & "Db" & ".XML")
                End Try

                ' Select all the VOUCHER nodes
                Dim voucherNodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' If the path matches no node, the loop adds nothing and the empty-grid check
                ' below ends the method.
                For Each node As XmlNode In voucherNodes

                    Dim VchTypeName As String = ""
                    Dim VchNo As String = ""

                    ' Errors here are swallowed, so a VOUCHER lacking VOUCHERTYPENAME still gets a
                    ' row with two empty cells, and one lacking only VOUCHERNUMBER gets a row with
                    ' its type and an empty number.
                    Try
                        ' Extract the desired information from each VOUCHER node
                        VchTypeName = node.SelectSingleNode("VOUCHERTYPENAME").InnerText

                        Try
                            ' Matching is a case-sensitive substring test, so Sales Vouchers keeps
                            ' a type named Sales Return as well as Sales; All VchType, CC, BW and
                            ' any other value have no rejecting branch and keep every voucher.
                            If Validate_VchType = "All VchType" Then
                            ElseIf Validate_VchType = "Sales Vouchers" Then
                                If VchTypeName.Contains("Sales") Then
                                Else
                                    ' Continue For leaves the Try blocks and skips this node
                                    ' before any grid row is added.
                                    Continue For
                                End If
                            ElseIf Validate_VchType = "Purchase Vouchers" Then
                                If VchTypeName.Contains("Purchase") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Validate_VchType = "Journal Vouchers" Then
                                If VchTypeName.Contains("Journal") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Validate_VchType = "Payment Vouchers" Then
                                If VchTypeName.Contains("Payment") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Validate_VchType = "Receipt Vouchers" Then
                                If VchTypeName.Contains("Receipt") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Validate_VchType = "Contra Vouchers" Then
                                If VchTypeName.Contains("Contra") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Validate_VchType = "CreditNote" Then
                                If VchTypeName.Contains("Credit Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf Validate_VchType = "DebitNote" Then
                                If VchTypeName.Contains("Debit Note") Then
                                Else
                                    Continue For
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        VchNo = node.SelectSingleNode("VOUCHERNUMBER").InnerText

                    Catch ex As Exception
                    End Try

                    ' Column 0 receives the type name and column 1 the number; the paste below
                    ' relies on this order for sheet columns A and B.
                    Try
                        ' Add the voucher information to the DataGridView
                        DGV_Display_old.Rows.Add()

                        ' Add the voucher information to the DataGridView
                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(0).Value = VchTypeName
                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = VchNo
                    Catch ex As Exception
                    End Try

                Next
            Catch ex As Exception
            End Try

            ' An empty grid sets norecords and leaves before any worksheet is created; the Finally
            ' block still runs.
            If DGV_Display_old.RowCount = 0 Then
                norecords = True
                Exit Sub
            End If

            ' The second argument of Worksheets.Add is After, so the new sheet sits right after
            ' the current one, and Excel makes it active; every later ActiveSheet call targets it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            ' CC and BW get names here though the filter above has no branch for them; any
            ' unlisted value leaves GFName as it was.
            If Validate_VchType = "All VchType" Then
                GFName = "DB_All"
            ElseIf Validate_VchType = "Sales Vouchers" Then
                GFName = "DB_Sales"
            ElseIf Validate_VchType = "Purchase Vouchers" Then
                GFName = "DB_Purchase"
            ElseIf Validate_VchType = "Journal Vouchers" Then
                GFName = "DB_Journal"
            ElseIf Validate_VchType = "Payment Vouchers" Then
                GFName = "DB_Payment"
            ElseIf Validate_VchType = "Receipt Vouchers" Then
                GFName = "DB_Receipt"
            ElseIf Validate_VchType = "Contra Vouchers" Then
                GFName = "DB_Contra"
            ElseIf Validate_VchType = "CreditNote" Then
                GFName = "DB_CrNote"
            ElseIf Validate_VchType = "DebitNote" Then
                GFName = "DB_DrNote"
            ElseIf Validate_VchType = "CC" Then
                GFName = "CC_Transaction"
            ElseIf Validate_VchType = "BW" Then
                GFName = "BW_Transaction"
            End If

            Dim GFFieldName As String = "Tally_VchNo_Available"
            Dim gRecord As String = Nothing

            Try
                ' If ListOfSheetNames or the rename throws, the sheet keeps Excel's default name
                ' while Validate_ShtName and tabname keep their earlier values.
                gRecord = ListOfSheetNames(GFFieldName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = gRecord
                Validate_ShtName = gRecord

                tabname = gRecord & "$"
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            '-----------Headers---------
            For i As Integer = 0 To DGV_Display_old.Columns.Count - 1
                ' Header texts fill row 1, one cell per grid column, which is why data is pasted
                ' from row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display_old.Columns(i).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Without header text the clipboard holds only data rows, one line per row with
                ' tab-separated cells, so the paste lines up with the A2 target.
                DGV_Display_old.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display_old.SelectAll()

                Dim NumString As String = TryCast(DGV_Display_old.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(NumString, TextDataFormat.UnicodeText)

                ' In Visual Basic + binds tighter than &, so the end row is RowCount plus one: for
                ' a two-column grid of 50 rows the range ends at row 51 in the column
                ' ConvertToLetter gives for 2.
                .Range("A2:" & ConvertToLetter(DGV_Display_old.ColumnCount) & DGV_Display_old.RowCount + 1, misValue).Select()
                .Paste()
                ' Clearing afterwards leaves the clipboard empty rather than holding the grid
                ' text.
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)

            '---------AutoFit--------
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, freezing panes fixes row 1, keeping the headers visible while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' 'Applicable for First Row
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Dim X As Object
            ' Each used column wider than 80 after autofit is capped at 80 with wrapping on, so
            ' long values grow downward; narrower columns keep their autofit width.
            For X = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, X + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, X + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, X + 1).select()
            Next

            ' Columns A, D, E and F are right-aligned one at a time through the selection;
            ' Application.Cells refers to the active sheet.
            Try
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

            Try
                ''''Accounting Columns
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("W:X").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Columns("W:X").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                ' Column B, where voucher numbers land, is set to text format.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the contiguous block around it, with row 1 as the
                ' filter headers.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            '---------Delete Files---------
            Try
                ' Removes the temporary parse file on the normal path; the Finally block repeats
                ' this for every other exit.
                If IO.File.Exists(pfFolderPath & "\WINCER\" & "T_CAAT" & "\" & System.Environment.UserName & "\" & "test_" & "Db" & ".XML") Then IO.File.Delete(pfFolderPath & "\WINCER\" & "T_CAAT" & "\" & System.Environment.UserName & "\" & "test_" & "Db" & ".XML")
            Catch ex As Exception
            End Try

            '---------FillDown--------
            Try
                ' Row-Wise deletes each row whose column B cell is blank, that is rows without a
                ' voucher number; Column-Wise calls FillFromAbove instead; other values leave the
                ' rows as they are. SpecialCells raises an error when it finds no blank cell,
                ' which the Catch absorbs.
                If DB_DisplayResults = "Row-Wise" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                ElseIf DB_DisplayResults = "Column-Wise" Then
                    FillFromAbove()
                End If
            Catch ex As Exception
            End Try

            Try
                ' Comma style on E:F is set again after the fill-down step, which may have removed
                ' rows or filled cells.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try

            Try
                ' Both helpers share one Try, so if the first throws the second does not run.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' Closing the form does not end this method; the three lines after it still format row
            ' 1 of the new sheet.
            Close()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


        Catch ex As Exception
            ' Errors from any step end the method with a message, and norecords stays False.
            MessageBox.Show("Error: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Finally
            ' Runs after every exit, including each Exit Sub inside the Try and the Catch, so the
            ' temporary file is removed unless its deletion itself fails, which is ignored.
            Try
                If IO.File.Exists(pfFolderPath & "\WINCER\" & "T_CAAT" & "\" & System.Environment.UserName & "\" & "test_" & "Db" & ".XML") Then IO.File.Delete(pfFolderPath & "\WINCER\" & "T_CAAT" & "\" & System.Environment.UserName & "\" & "test_" & "Db" & ".XML")
            Catch ex As Exception
            End Try
        End Try

    End Sub
End Class
