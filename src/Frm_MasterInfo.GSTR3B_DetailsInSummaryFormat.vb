' Pulls a GSTR-3B summary export as XML through Response_TallyRequest and loads its parallel
' element lists into the Dgv_GSTR3B grid, one grid row per GSTVCHPARTICULARS element. It then
' copies the grid into a new worksheet of the active workbook through the clipboard. The worksheet
' is then formatted, its first column is deleted, and the sheet is renamed, filtered and
' harmonised. Shared state moves through form-level fields: RequestXML carries the request, GFName
' names the sheet, and pfFolderPath locates a fallback XML file. Excel screen updating and alerts
' are switched off at the start. Each exit path then calls EndProgressBar.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Xml
Imports System.IO

Imports System.Web
Imports System.Security
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools

Imports System.Text.RegularExpressions


Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid doubles as a staging table here. Rows are added cell by cell from the parsed XML
    ''' and later read back as clipboard text, so the grid's column order decides the sheet's column
    ''' order.
    ''' </summary>
    Public Sub GSTR3B_DetailsInSummaryFormat()


        ' DataSource is cleared first because a bound DataGridView refuses Rows.Clear. Each step
        ' has its own empty catch, so a grid that is already unbound or empty does not stop the
        ' run.
        Try
            Dgv_GSTR3B.DataSource = Nothing
        Catch ex As Exception
        End Try

        Try
            Dgv_GSTR3B.Rows.Clear()
        Catch ex As Exception
        End Try

        ' Both flags stay off while sheets are added, renamed and pasted. Only the
        ' connection-failure handler and the outer handler set ScreenUpdating back to True, and
        ' only the outer handler resets DisplayAlerts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        WINCER_PF.processThread.Show("Extracting GSTR-3B Details in Summary format...Please Wait")

        Try


            Dim Response As String
            Response = Nothing
            ' RequestXML is a shared field and Response_TallyRequest takes no argument, so the
            ' request text is assigned to the field before that call.
            RequestXML = Nothing

            Try
                ' The envelope asks for a data export of the report with ID GSTR3B Trgl in XML
                ' format. The inline TDL modifies that report to set ExplodeFlag to Yes and
                ' vIsGSTTableWiseView to No before export.
                RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>GSTR3B Trgl</ID>" & "</HEADER>" & "<BODY>" _
      & "<DESC>" _
      & "<STATICVARIABLES>" _
     & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
      & "</STATICVARIABLES>" _
      & "<TDL>" _
      & "<TDLMESSAGE>" _
      & "<REPORT NAME=""GSTR3B Trgl"" ISMODIFY=""Yes"">" _
       & "<ADD> SET  : ExplodeFlag : ""Yes"" </ADD>" _
       & "<ADD> SET : vIsGSTTableWiseView : ""No"" </ADD>" _
       & "</REPORT>" _
       & "</TDLMESSAGE>" _
       & "</TDL>" _
       & "</DESC>" _
       & "</BODY>" _
       & "</ENVELOPE>"
                Response = Nothing
                ' Any exception from the request itself lands in the catch below, which shows a
                ' connection error and returns before any parsing is done.
                Response = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the whole response text, including any
                    ' inside element values. A Nothing response makes Replace throw, and the empty
                    ' catch lets the check further down handle it.
                    Response = Response.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Return
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic, comparing a String with Nothing also matches an empty string. So
            ' both a null response and a zero-length response end the run here, without a message
            ' and without a new sheet.
            If Response = Nothing Then
                EndProgressBar()

                Return
            End If

            Try
                Dim input As String
                input = Response
                Dim pattern As String
                Dim rgx As Regex
                ' Encoded line breaks and &quot; are deleted before parsing, not decoded. A
                ' quotation mark inside a particular's text disappears rather than becoming a
                ' quote character.
                pattern = "&#13;&#10;|&#10;|&#13;|&quot;"
                rgx = New Regex(pattern, RegexOptions.Compiled)
                Dim replacement As String
                replacement = ""

                Dim output As String
                output = rgx.Replace(input, replacement)
                Response = output
            Catch ex As Exception
            End Try

            Try
                ' Character 5 is a control character that XML 1.0 does not allow in documents. It
                ' is turned into a space so that the in-memory load below can succeed.
                Response = Response.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                ' -------------------------------------------------------------------------------------------
                ' GET TALLY output  file in XML FORMAT 
                ' -------------------------------------------------------------------------------------------
                Dim doc As New XmlDocument()

                ' The response is parsed from memory first. If that fails, GetNewXMLFile is handed
                ' the text and the document is loaded from test_Db.XML under pfFolderPath instead.
                ' If that second load also fails, the exception reaches the catch that shows
                ' ex.Message and exits.
                Try
                    doc.Load(New System.IO.StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path matches only the root ENVELOPE, so this loop runs once at
                ' most. Each SelectNodes call below reads direct children of the envelope by
                ' element name, in document order.
                Dim QueryCollection As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each dosprtNode As XmlNode In QueryCollection


                    Dim GSTTABLENUMBER As XmlNodeList = dosprtNode.SelectNodes("GSTTABLENUMBER")
                    Dim GSTTABLENUMBERValue As String = Nothing
                    ' Each value list is an ArrayList filled in document order. The row loop later
                    ' pairs the i-th entry of every list into a single grid row.
                    Dim GSTTABLENUMBERArr As New ArrayList
                    For Each sprtNode1 As XmlNode In GSTTABLENUMBER
                        Try
                            GSTTABLENUMBERValue = sprtNode1.InnerText
                            GSTTABLENUMBERArr.Add(GSTTABLENUMBERValue)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim GSTVCHPARTICULARS As XmlNodeList = dosprtNode.SelectNodes("GSTVCHPARTICULARS")
                    Dim GSTVCHPARTICULARSValue As String = Nothing
                    Dim GSTVCHPARTICULARSArr As New ArrayList
                    For Each sprtNode1 As XmlNode In GSTVCHPARTICULARS
                        Try
                            GSTVCHPARTICULARSValue = sprtNode1.InnerText
                            GSTVCHPARTICULARSArr.Add(GSTVCHPARTICULARSValue)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim GSTVCHASSESSABLEVALUE As XmlNodeList = dosprtNode.SelectNodes("GSTVCHASSESSABLEVALUE")
                    Dim GSTVCHASSESSABLEVALUEValue As String = Nothing
                    Dim GSTVCHASSESSABLEVALUEArr As New ArrayList
                    For Each sprtNode1 As XmlNode In GSTVCHASSESSABLEVALUE
                        Try
                            GSTVCHASSESSABLEVALUEValue = sprtNode1.InnerText
                            Try
                                ' Every minus sign is stripped from the text, so amounts are shown
                                ' unsigned. For example, "-1500.00" becomes "1500.00". The same
                                ' stripping is applied to each of the amount lists below; the
                                ' table numbers and particulars keep theirs.
                                GSTVCHASSESSABLEVALUEValue = GSTVCHASSESSABLEVALUEValue.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTVCHASSESSABLEVALUEArr.Add(GSTVCHASSESSABLEVALUEValue)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GSTVCHIGSTAMOUNT As XmlNodeList = dosprtNode.SelectNodes("GSTVCHIGSTAMOUNT")
                    Dim GSTVCHIGSTAMOUNTValue As String = Nothing
                    Dim GSTVCHIGSTAMOUNTArr As New ArrayList
                    For Each sprtNode1 As XmlNode In GSTVCHIGSTAMOUNT
                        Try
                            GSTVCHIGSTAMOUNTValue = sprtNode1.InnerText
                            Try
                                GSTVCHIGSTAMOUNTValue = GSTVCHIGSTAMOUNTValue.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTVCHIGSTAMOUNTArr.Add(GSTVCHIGSTAMOUNTValue)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GSTVCHCGSTAMOUNT As XmlNodeList = dosprtNode.SelectNodes("GSTVCHCGSTAMOUNT")
                    Dim GSTVCHCGSTAMOUNTValue As String = Nothing
                    Dim GSTVCHCGSTAMOUNTArr As New ArrayList
                    For Each sprtNode1 As XmlNode In GSTVCHCGSTAMOUNT
                        Try
                            GSTVCHCGSTAMOUNTValue = sprtNode1.InnerText
                            Try
                                GSTVCHCGSTAMOUNTValue = GSTVCHCGSTAMOUNTValue.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTVCHCGSTAMOUNTArr.Add(GSTVCHCGSTAMOUNTValue)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GSTVCHSGSTAMOUNT As XmlNodeList = dosprtNode.SelectNodes("GSTVCHSGSTAMOUNT")
                    Dim GSTVCHSGSTAMOUNTValue As String = Nothing
                    Dim GSTVCHSGSTAMOUNTArr As New ArrayList
                    For Each sprtNode1 As XmlNode In GSTVCHSGSTAMOUNT
                        Try
                            GSTVCHSGSTAMOUNTValue = sprtNode1.InnerText
                            Try
                                GSTVCHSGSTAMOUNTValue = GSTVCHSGSTAMOUNTValue.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTVCHSGSTAMOUNTArr.Add(GSTVCHSGSTAMOUNTValue)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim GSTVCHADDCESSAMOUNT As XmlNodeList = dosprtNode.SelectNodes("GSTVCHADDCESSAMOUNT")
                    Dim GSTVCHADDCESSAMOUNTValue As String = Nothing
                    Dim GSTVCHADDCESSAMOUNTArr As New ArrayList
                    For Each sprtNode1 As XmlNode In GSTVCHADDCESSAMOUNT
                        Try
                            GSTVCHADDCESSAMOUNTValue = sprtNode1.InnerText
                            Try
                                GSTVCHADDCESSAMOUNTValue = GSTVCHADDCESSAMOUNTValue.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTVCHADDCESSAMOUNTArr.Add(GSTVCHADDCESSAMOUNTValue)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim GSTVCHTOTALTAXAMOUNT As XmlNodeList = dosprtNode.SelectNodes("GSTVCHTOTALTAXAMOUNT")
                    Dim GSTVCHTOTALTAXAMOUNTValue As String = Nothing
                    Dim GSTVCHTOTALTAXAMOUNTArr As New ArrayList
                    For Each sprtNode1 As XmlNode In GSTVCHTOTALTAXAMOUNT
                        Try
                            GSTVCHTOTALTAXAMOUNTValue = sprtNode1.InnerText
                            Try
                                GSTVCHTOTALTAXAMOUNTValue = GSTVCHTOTALTAXAMOUNTValue.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTVCHTOTALTAXAMOUNTArr.Add(GSTVCHTOTALTAXAMOUNTValue)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The row count comes from the number of GSTVCHPARTICULARS elements alone. If
                    ' another list is shorter, indexing past its end throws, that cell's catch
                    ' swallows it, and the cell stays empty. For example, 5 particulars with 4
                    ' total-tax values gives a fifth row with no value in cell 7.
                    For i = 0 To GSTVCHPARTICULARS.Count - 1
                        ' Rows.Add appends at the end, so RowCount - 1 below always addresses the
                        ' row just added.
                        Dgv_GSTR3B.Rows.Add()

                        Try
                            ' Cell indexes 0 to 7 follow the order of the lists above: table
                            ' number, particulars, assessable value, IGST, CGST, SGST, cess, total
                            ' tax.
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(0).Value = GSTTABLENUMBERArr(i)


                        Catch ex As Exception
                        End Try


                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(1).Value = GSTVCHPARTICULARSArr(i)


                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(2).Value = GSTVCHASSESSABLEVALUEArr(i)


                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(3).Value = GSTVCHIGSTAMOUNTArr(i)


                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(4).Value = GSTVCHCGSTAMOUNTArr(i)


                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(5).Value = GSTVCHSGSTAMOUNTArr(i)


                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(6).Value = GSTVCHADDCESSAMOUNTArr(i)


                        Catch ex As Exception
                        End Try

                        Try
                            Dgv_GSTR3B.Rows(Dgv_GSTR3B.RowCount - 1).Cells(7).Value = GSTVCHTOTALTAXAMOUNTArr(i)


                        Catch ex As Exception
                        End Try


                    Next


                Next

                ' GFName is set only after parsing has finished without an exception. It becomes
                ' the base of the new sheet's name in both branches below.
                GFName = "GSTR3B_Details_SummaryFormat"
            Catch ex As Exception

                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try


            Dim FilePath As String = Nothing


            ' A grid with no rows gets a sheet holding only the text "No Record Found", so the
            ' user still receives a result sheet.
            If Dgv_GSTR3B.RowCount = 0 Then

                ' Passing the active sheet as the After argument inserts the new sheet right after
                ' it, and Excel makes the new sheet active. Every later ActiveSheet reference
                ' therefore points at this new sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim baseName As String
                baseName = GFName
                ' A rename that Excel rejects, such as a duplicate name or one longer than 31
                ' characters, is ignored here. The sheet keeps the name Excel gave it.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & baseName
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()


            Else

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim baseName As String
                baseName = GFName
                Try
                    Dim aaaa As String
                    aaaa = ListOfSheetNames(baseName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & aaaa


                Catch ex As Exception
                    Dim bbbb As String
                    bbbb = ListOfSheetNames(baseName)
                    ' The retry adds Now.Millisecond, a number from 0 to 999, to the name. This
                    ' makes a clash with an existing sheet less likely. If this rename also
                    ' throws, the exception goes to the outer handler.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & bbbb & Now.Millisecond
                End Try

                Try
                    Delimiters()

                Catch ex As Exception
                End Try

                Dim counter As Object
                Dim counter1 As Integer

                ' Row 1 gets the grid's header texts, one per column from A onward. The paste
                ' below deliberately leaves headers out, so this is the only header row.
                For counter1 = 0 To Dgv_GSTR3B.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, counter1 + 1) = Dgv_GSTR3B.Columns(counter1).HeaderText.ToString
                Next

                Dim xlsSht = Globals.ThisAddIn.Application.ActiveSheet
                xlsSht.Range("A1").EntireRow.Font.Bold = True

                ' With headers excluded, SelectAll followed by GetClipboardContent yields
                ' tab-separated text of just the cell values. Only the Unicode text form is put
                ' back on the clipboard, so Excel pastes plain values.
                Dgv_GSTR3B.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_GSTR3B.SelectAll()

                Dim ClipboardContent = Dgv_GSTR3B.GetClipboardContent()
                Dim newTextRepresentation As String = TryCast(ClipboardContent.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(newTextRepresentation, TextDataFormat.UnicodeText)

                ' The target starts at row 2 and spans one sheet row per grid row. For example, 10
                ' grid rows fill sheet rows 2 to 11 under the header in row 1.
                xlsSht.Range("A2:" & ConvertToLetter(Dgv_GSTR3B.ColumnCount) & Dgv_GSTR3B.RowCount + 1).Select()

                xlsSht.Paste
                Clipboard.Clear()

                releaseObject1(xlsSht)
                xlsSht = Nothing

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap text.
                ' Long particulars then grow downward instead of widening the sheet.
                For counter = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, counter + 1).entirecolumn.select()

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, counter + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, counter + 1).select()

                Next

            End If


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            ' These steps run for both branches. In the "No Record Found" sheet they act on empty
            ' columns, and each one is wrapped so that a failure does not stop the others.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception
            End Try

            ' C:J is right-aligned while the table-number column is still column A. After the
            ' delete below, the same cells sit in B:I.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:J2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception
            End Try

            ' Deleting column A removes the first grid column, the table numbers, from the sheet.
            ' Every column reference after this point is shifted one letter to the left.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Delete()

            Catch ex As Exception
            End Try

            ' Row 1 is centred again after the delete, so the header row is centred across the
            ' shifted layout.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                ' This runs after column A was deleted. B:G here therefore covers the columns that
                ' were C:H before the delete, and it starts with the assessable values.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception
            End Try



            ' The progress display ends before the clean-up, filter and rename steps that follow.
            EndProgressBar()

            Try


                ' The fallback path above loads test_Db.XML, and the file is removed here after
                ' the sheet is built. When the in-memory parse succeeded, the Exists check usually
                ' skips the delete.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is applied to the region around A1, so the header row gets filter
                ' buttons over the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                ' If the first five cells of row 2 are all empty, the sheet is treated as having
                ' no data rows. The whole sheet is then cleared and replaced with "No Records
                ' Found". Because And is used, all five cells are read even when the first one
                ' already has a value.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 is every cell of a worksheet in the current Excel grid, so
                    ' ClearContents wipes the headers as well as the data.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception

            ' Exceptions from later steps land here, including the sheet-add, paste and clipboard
            ' calls, which have no catch of their own. The handler shows the message and restores
            ' Excel's screen updating and alerts.
            EndProgressBar()

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndProgressBar()

        End Try

    End Sub
End Class
