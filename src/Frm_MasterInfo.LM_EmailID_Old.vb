' Fetches ledger contact details from an XML export request and lays them out on a new Excel
' worksheet. LM_EmailID_Old sends a request for the "Ledger Email Validation" report and cleans
' the reply. It gathers the texts of five repeated element types into parallel lists and writes
' them row by row into the DGV_EmailID grid. The grid is copied to the clipboard as text and
' pasted under a header row taken from the grid's column titles, and the sheet is then formatted,
' filtered and renamed. When the reply has no e-mail text or gives no rows, a sheet saying "No
' Records Found" is made instead. The code depends on form-level state such as RequestXML,
' gReSecFld, GFName and pfFolderPath, and on helpers such as Response_TallyRequest and
' EndProgressBar.
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole fetch, parse and sheet-building sequence in one pass. Errors rethrown from
    ''' the parsing stage reach the outer Catch at the end, which shows them in a message box.
    ''' </summary>
    Public Sub LM_EmailID_Old()
        ' Screen updating stays off while sheets are added and formatted; the error paths turn it
        ' back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim EnvDBValue As String = Nothing
            'Remove "?" symbol from the response xml
            RequestXML = Nothing
            Try
                ' Chr(34) puts double quotes around the REPORT attribute values. SVEXPORTFORMAT
                ' asks for the reply as XML.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>" _
                    & "Data</TYPE><ID>Ledger Email Validation</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>" _
                    & "$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) _
                    & "Ledger Email Validation" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) _
                    & "></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ' The request text is copied into gReSecFld before Response_TallyRequest is
                ' called.
                gReSecFld = RequestXML
                EnvDBValue = Nothing
                ' If this call throws, the Catch below ends the progress bar, shows a connection
                ' error, restores screen updating and leaves the method.
                EnvDBValue = Response_TallyRequest()
                Try
                    ' A Nothing reply makes Replace throw here; the error is swallowed so the
                    ' Nothing check further down handles it.
                    EnvDBValue = EnvDBValue.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Failures here are ignored, and parsing goes ahead regardless.
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB, comparing a string with Nothing is also true for "", so an empty reply ends
            ' the method here too, with no message.
            If EnvDBValue = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before XmlDocument parses the text.
                EnvDBValue = EnvDBValue.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            ' When set, this flag selects the "No Records Found" branch and stops GFName from
            ' being overwritten with "LM_Email_IDs".
            Dim NoEmailIDs As Boolean = False
            Try

                Dim xmlDoc As XmlDocument = New XmlDocument
                Try
                    ' Parses the reply straight from memory through a StringReader.
                    xmlDoc.Load(New StringReader(EnvDBValue))
                Catch ex As Exception
                    ' If this fallback load also throws, the outer catch ends the progress bar and
                    ' passes the error on, so it is reported and no sheet is built.
                    GetNewXMLFile(EnvDBValue)
                    ' Reloads from test_Db.XML under pfFolderPath after the raw reply is passed to
                    ' GetNewXMLFile.
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim desiredNode As XmlNodeList
                Dim childNode As XmlNodeList
                Dim byChildNode As XmlNodeList
                Dim childNodeContactPerson As XmlNodeList
                Dim childNodeTitle As XmlNodeList
                Dim childNodeEmail As XmlNodeList
                ' The absolute path "/ENVELOPE" matches at most the root element, so the loop
                ' below runs once or not at all. If nothing matches, the grid stays empty and the
                ' no-records branch is taken.
                desiredNode = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Each list holds every occurrence of one element in document order. Rows are
                ' formed by matching positions across the lists, not by a shared parent element.
                Dim _AcctypeName As String = Nothing
                Dim _LedgerGroup As New ArrayList

                Dim _DSPLEDCONTACTPERSON As String = Nothing
                Dim _LedgerPARENT2 As New ArrayList

                Dim _DSPLEDMOBILE As String = Nothing
                Dim _LedgerPARENT3 As New ArrayList

                Dim _DSPLEDCONTACT As String = Nothing
                Dim _LedgerPARENT4 As New ArrayList
                Dim _DSPLEDEMAIL As String = Nothing

                Dim _LM_Email As New ArrayList

                For Each nodeItem As XmlNode In desiredNode
                    ' Relative names select only direct children of ENVELOPE.
                    childNode = nodeItem.SelectNodes("ACCTYPENAME")

                    '----------   ACCTYPENAME

                    For Each ItemGroup As XmlNode In childNode
                        Try

                            _AcctypeName = ItemGroup.InnerText
                            _LedgerGroup.Add(_AcctypeName)
                        Catch ex As Exception

                        End Try
                    Next
                    childNodeContactPerson = nodeItem.SelectNodes("DSPLEDCONTACTPERSON")

                    '----------  Contact Person 

                    For Each ItemPARENT2 As XmlNode In childNodeContactPerson
                        Try
                            _DSPLEDCONTACTPERSON = ItemPARENT2.InnerText
                            _LedgerPARENT2.Add(_DSPLEDCONTACTPERSON)
                        Catch ex As Exception

                        End Try
                    Next
                    ' Mobile values end up in grid column 2, which is sheet column C; that column
                    ' later gets the "0" number format.
                    byChildNode = nodeItem.SelectNodes("DSPLEDMOBILE")

                    '-----------  DSPLEDMOBILE

                    For Each ItemPARENT3 As XmlNode In byChildNode
                        Try
                            _DSPLEDMOBILE = ItemPARENT3.InnerText
                            _LedgerPARENT3.Add(_DSPLEDMOBILE)
                        Catch ex As Exception

                        End Try
                    Next
                    childNodeTitle = nodeItem.SelectNodes("DSPLEDCONTACT")

                    '-----------  DSPLEDCONTACT

                    For Each ItemPARENT4 As XmlNode In childNodeTitle
                        Try
                            _DSPLEDCONTACT = ItemPARENT4.InnerText
                            _LedgerPARENT4.Add(_DSPLEDCONTACT)
                        Catch ex As Exception

                        End Try
                    Next
                    childNodeEmail = nodeItem.SelectNodes("DSPLEDEMAIL")

                    '-----------  DSPLEDEMAIL

                    For Each ItemLMValue As XmlNode In childNodeEmail
                        Try
                            _DSPLEDEMAIL = ItemLMValue.InnerText
                            ' Empty e-mails are added as blanks, so this list stays aligned with
                            ' the other four.
                            _LM_Email.Add(_DSPLEDEMAIL)

                        Catch ex As Exception

                        End Try
                    Next

                    '-----------   GRID

                    If String.Join("", _LM_Email.ToArray()) = "" Then
                        ' Taken when there are no DSPLEDEMAIL elements or all of them are empty.
                        ' For example, three e-mails "", "", "" join to "". Exit For then leaves
                        ' the ENVELOPE loop with the grid still empty.
                        GFName = "Email_IDs"
                        NoEmailIDs = True
                        Exit For
                    Else
                        ' Makes one row per ACCTYPENAME, paired with the other lists by position.
                        ' Each cell has its own Try, so a shorter list leaves that cell blank.
                        ' With 3 ledgers and 2 e-mail entries, row 3 gets no e-mail.
                        For i = 0 To childNode.Count - 1
                            DGV_EmailID.Rows.Add()
                            Try
                                DGV_EmailID.Rows(DGV_EmailID.RowCount - 1).Cells(0).Value = _LedgerGroup(i)
                            Catch : End Try
                            Try
                                DGV_EmailID.Rows(DGV_EmailID.RowCount - 1).Cells(1).Value = _LedgerPARENT2(i)
                            Catch : End Try
                            Try
                                DGV_EmailID.Rows(DGV_EmailID.RowCount - 1).Cells(2).Value = _LedgerPARENT3(i)
                            Catch : End Try
                            Try
                                DGV_EmailID.Rows(DGV_EmailID.RowCount - 1).Cells(3).Value = _LedgerPARENT4(i)
                            Catch : End Try
                            Try
                                DGV_EmailID.Rows(DGV_EmailID.RowCount - 1).Cells(4).Value = _LM_Email(i)
                            Catch : End Try

                        Next
                    End If
                Next


            Catch ex As Exception
                EndProgressBar()
                Throw
            End Try
            If Not NoEmailIDs Then
                ' GFName becomes the key that ListOfSheetNames turns into the sheet name.
                GFName = "LM_Email_IDs"
            End If
            If NoEmailIDs OrElse DGV_EmailID.RowCount = 0 Then
                ' The second argument of Worksheets.Add is After, so the new sheet goes after the
                ' current one. It becomes the active sheet, which every ActiveSheet call below
                ' refers to.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                Dim SheetName As String = GFName
                Try
                    ' The sheet is named "Mst_" followed by whatever ListOfSheetNames returns for
                    ' GFName.
                    Dim NewSheetName As String = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & NewSheetName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Exit Sub is reached only if every step above succeeds. Otherwise the Catch
                    ' swallows the error and control falls through to the shared column formatting
                    ' below.
                    Exit Sub
                Catch : End Try
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                Catch ex As Exception
                    ' The fallback passes Missing for every argument, so Excel adds the sheet
                    ' before the active one.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                End Try
                Dim SheetName As String = GFName
                Try
                    Dim NewSheetName As String = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & NewSheetName
                Catch : End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                For iCntCol As Integer = 0 To DGV_EmailID.Columns.Count - 1
                    ' Row 1 gets one header cell per grid column, taken from the column titles.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCntCol + 1) = (DGV_EmailID.Columns(iCntCol).HeaderText.ToString)
                Next
                Dim oSheet = Globals.ThisAddIn.Application.ActiveSheet
                oSheet.Range("A1").EntireRow.Font.Bold = True
                ' Headers are left out of the copy because row 1 already holds them.
                DGV_EmailID.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_EmailID.SelectAll()
                ' GetClipboardContent returns the selected cells as tab-separated text, one line
                ' per row. Excel splits that text back into cells on Paste.
                Dim s As String = TryCast(DGV_EmailID.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                ' Row 1 is the header, so data starts at row 2 and ends at RowCount + 1. With 3
                ' grid rows the paste range ends on row 4, in the column ConvertToLetter gives for
                ' ColumnCount.
                oSheet.Range("A2:" & ConvertToLetter(DGV_EmailID.ColumnCount) & CStr(DGV_EmailID.RowCount + 1)).Select()
                oSheet.Paste()
                ' Clearing the clipboard keeps the grid text from staying there after the paste.
                Clipboard.Clear()
                releaseObject1(oSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before freezing keeps row 1 fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True   'Freeze the panes in specified row 
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter 'ver align
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'hor align
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' After autofit, any used column wider than 80 is capped at 80 and its text is
                ' wrapped instead.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next i
            End If
            ' Runs for both branches when the no-records branch fails to exit. Columns A:B and E
            ' are left-aligned, and C:D right-aligned.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Adds filter drop-downs to the header row around A1; failures are ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' These are the first five cells of row 2, matching the five grid fields. If
                    ' all are empty, the paste produced nothing, so the whole sheet is reset to
                    ' the no-records message.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing _
                        And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing _
                        And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing _
                        And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing _
                        And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                        ' A1:XFD1048576 spans the full Excel grid, so every cell is cleared.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If

                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                    ' Each assignment replaces the one before, so column C ends with format "0"
                    ' and shows whole numbers.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.0"
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            ' With alerts off, the Delete below does not ask the user to confirm.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' VariantType.Empty has the value 0. An empty cell's Value is Nothing, which VB
                ' treats as equal to 0 here, so the test is true for a blank A1 and also for a
                ' literal 0.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    ' The sheet is looked up by GFName, and any error from the lookup or delete is
                    ' swallowed.
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    EndProgressBar()
                    MessageBox.Show("Email IDs: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'hor align
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
        Catch ex As Exception
            ' Catches the error rethrown from the parsing stage and any other unhandled failure.
            ' It shows the message and restores screen updating.
            EndProgressBar()
            MessageBox.Show("Email IDs: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub

End Class
