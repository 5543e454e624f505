' Builds a GSTR-1 summary from an XML export and writes it to a new Excel worksheet. The request
' envelope is placed in the shared RequestXML field and sent through Response_TallyRequest. The
' reply is cleaned and parsed, and parallel lists of its elements are turned into rows of
' Dgv_GSTR1Summary. The grid is then pasted into a worksheet through the clipboard and formatted,
' so the grid must be filled before any sheet work begins. GFName, the temporary test_Db.XML file
' under pfFolderPath and the Excel application settings are shared with other members of the form.
Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop
Imports CustomTabControl
Imports WINCER_GRD
Imports WINCER_PF
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data
Imports Microsoft.Office.Interop.Word
Imports System.Xml
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole extraction in one pass: request, parse, fill the grid, export to a sheet,
    ''' format. Most steps sit in their own empty Try blocks, so a failing step is skipped and the
    ''' rest still run.
    ''' </summary>
    Sub GSTR1_Summary()

        ' Turning off redraw and prompts keeps the sheet adding, renaming and deleting below from
        ' flickering or stopping on confirmation dialogs.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim ResponseXML As String

        ' The outer Try only swallows what escapes the inner handler, such as a failure inside
        ' that handler's own calls.
        Try
        Try

            ' The early exits below call EndProgressBar so this window does not stay open.
            WINCER_PF.processThread.Show("Extracting GSTR-1 Summary...Please Wait")

            ResponseXML = Nothing
            ' RequestXML is not declared in this method, so it is state shared with other members.
            ' It is set before Response_TallyRequest is called, which takes no arguments.
            RequestXML = Nothing

            Try


                ' Requests the report "GSTR1 Trgl" exported as XML. The TDL block modifies that
                ' report to add a SET of GST ShowNilAmmendments to "No".
                RequestXML = "<ENVELOPE>" &
                   "<HEADER>" &
                   "<VERSION>1</VERSION>" &
                   "<TALLYREQUEST>Export</TALLYREQUEST>" &
                   "<TYPE>Data</TYPE>" &
                   "<ID>GSTR1 Trgl</ID>" &
                   "</HEADER>" &
                   "<BODY>" &
                   "<DESC>" &
                   "<STATICVARIABLES>" &
                   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                   "</STATICVARIABLES>" &
                    "<TDL>" &
                        "<TDLMESSAGE>" &
                             "<REPORT NAME=""GSTR1 Trgl"" ISMODIFY=""Yes"">" &
                  "<ADD> SET: GST ShowNilAmmendments: ""No""</ADD>" &
                                        "</REPORT>" &
                                  "</TDLMESSAGE>" &
                                    "</TDL>" &
                                 "</DESC>" &
                             "</BODY>" &
                         "</ENVELOPE>"

                ResponseXML = Nothing

                ResponseXML = Response_TallyRequest()

                Try
                    ' If the response is Nothing, Replace throws and the empty Catch leaves
                    ' ResponseXML as Nothing for the check further down. Otherwise every "?"
                    ' character is removed.
                    ResponseXML = ResponseXML.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' HttpReplace is called here and again after this block, and its errors are
                    ' ignored in both places.
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Reached when building or sending the request fails. The user sees the connection
                ' message and the method ends before any sheet is created.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB a String compared with "= Nothing" is treated like an empty string, so both a
            ' null reply and "" end the method here.
            If ResponseXML = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                ' Character code 5 is not allowed in XML 1.0 text, so it is turned into a space
                ' before parsing.
                ResponseXML = ResponseXML.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try


            Try
                Dim Doc As XmlDocument = New XmlDocument()

                Try
                    ' Parses straight from the string first. On failure the response is passed to
                    ' GetNewXMLFile, and the file test_Db.XML is loaded instead. If that load also
                    ' fails, the catch below shows the error and exits. The file is deleted near
                    ' the end.
                    Doc.Load(New StringReader(ResponseXML))

                Catch ex As Exception
                    GetNewXMLFile(ResponseXML)
                    Doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try




                ' The absolute path "/ENVELOPE" can match only the document element, so this loop
                ' runs at most once.
                Dim root As XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each chn As XmlNode In root
                    ' SelectNodes with a bare name returns only direct children of ENVELOPE, in
                    ' document order. Each of the lists below is gathered on its own. The i-th
                    ' entry of every list is treated as the same summary row, which relies on the
                    ' reply having one of each element per row.
                    Dim SNo As XmlNodeList = chn.SelectNodes("GSTSERIALNO")
                    Dim SalesSNo As String = Nothing
                    Dim SalesSNo1 As New ArrayList
                    For Each z As XmlNode In SNo
                        Try
                            SalesSNo = z.InnerText
                            SalesSNo1.Add(SalesSNo)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim routetype As XmlNodeList = chn.SelectNodes("GSTVCHPARTICULARS")
                    Dim routetypeData As String = Nothing
                    Dim routetypeData1 As New ArrayList
                    For Each z0 As XmlNode In routetype
                        Try
                            routetypeData = z0.InnerText
                            routetypeData1.Add(routetypeData)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim routetype1 As XmlNodeList = chn.SelectNodes("GSTVCHCOUNT")
                    Dim routetypeData2 As String = Nothing
                    Dim routetypeData3 As New ArrayList
                    For Each z1 As XmlNode In routetype1
                        Try
                            routetypeData2 = z1.InnerText
                            routetypeData3.Add(routetypeData2)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim routetype2 As XmlNodeList = chn.SelectNodes("GSTVCHASSESSABLEVALUE")
                    Dim routetypeData4 As String = Nothing
                    Dim routetypeData5 As New ArrayList
                    For Each z2 As XmlNode In routetype2
                        Try
                            routetypeData4 = z2.InnerText
                            routetypeData5.Add(routetypeData4)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim routetype3 As XmlNodeList = chn.SelectNodes("GSTVCHIGSTAMOUNT")
                    Dim routetypeData6 As String = Nothing
                    Dim routetypeData7 As New ArrayList
                    For Each z3 As XmlNode In routetype3
                        Try
                            routetypeData6 = z3.InnerText
                            routetypeData7.Add(routetypeData6)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim routetype4 As XmlNodeList = chn.SelectNodes("GSTVCHCGSTAMOUNT")
                    Dim routetypeData8 As String = Nothing
                    Dim routetypeData9 As New ArrayList
                    For Each z4 As XmlNode In routetype4
                        Try
                            routetypeData8 = z4.InnerText
                            routetypeData9.Add(routetypeData8)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim routetype5 As XmlNodeList = chn.SelectNodes("GSTVCHSGSTAMOUNT")
                    Dim routetypeData10 As String = Nothing
                    Dim routetypeData11 As New ArrayList
                    For Each z5 As XmlNode In routetype5
                        Try
                            routetypeData10 = z5.InnerText
                            routetypeData11.Add(routetypeData10)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim routetype6 As XmlNodeList = chn.SelectNodes("GSTVCHADDCESSAMOUNT")
                    Dim routetypeData12 As String = Nothing
                    Dim routetypeData13 As New ArrayList
                    For Each z6 As XmlNode In routetype6
                        Try
                            routetypeData12 = z6.InnerText
                            routetypeData13.Add(routetypeData12)
                        Catch ex As Exception

                        End Try
                    Next



                    Dim routetype7 As XmlNodeList = chn.SelectNodes("GSTVCHTOTALTAXAMOUNT")
                    Dim routetypeData14 As String = Nothing
                    Dim routetypeData15 As New ArrayList
                    For Each z7 As XmlNode In routetype7
                        Try
                            routetypeData14 = z7.InnerText

                            routetypeData15.Add(routetypeData14)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim routetype8 As XmlNodeList = chn.SelectNodes("GSTVCHTOTALINVOICEAMOUNT")
                    Dim routetypeData16 As String = Nothing
                    Dim routetypeData17 As New ArrayList
                    For Each z8 As XmlNode In routetype8
                        Try
                            routetypeData16 = z8.InnerText

                            routetypeData17.Add(routetypeData16)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The number of rows comes from the count of GSTVCHPARTICULARS. If another
                    ' list is shorter, indexing its ArrayList throws, the Catch skips it and that
                    ' cell stays empty. For example, with 5 particulars and 4 serial numbers, row
                    ' 5 has a blank first column.
                    For i = 0 To routetype.Count - 1

                        ' Rows are appended to whatever the grid already holds, and RowCount - 1
                        ' addresses the row just added.
                        Dgv_GSTR1Summary.Rows.Add()
                        Try
                            ' Cells 0 to 9 take, in order: serial number, particulars, count,
                            ' assessable value, IGST, CGST, SGST, cess, total tax and invoice
                            ' total.
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(0).Value = SalesSNo1(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(1).Value = routetypeData1(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(2).Value = routetypeData3(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(3).Value = routetypeData5(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(4).Value = routetypeData7(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(5).Value = routetypeData9(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(6).Value = routetypeData11(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(7).Value = routetypeData13(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(8).Value = routetypeData15(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dim TotVal1 As String = Nothing
                            ' Flips the sign of the invoice total by text. "-1500.00" becomes
                            ' "1500.00", and "1500.00" becomes "-1500.00". Every hyphen is
                            ' removed, and an empty value becomes "-".
                            TotVal1 = CStr(routetypeData17(i))

                            If TotVal1.Contains("-") Then
                                TotVal1 = TotVal1.Replace("-", "")
                            Else
                                TotVal1 = "-" & TotVal1
                            End If
                            Dgv_GSTR1Summary.Rows(Dgv_GSTR1Summary.RowCount - 1).Cells(9).Value = TotVal1
                        Catch ex As Exception

                        End Try

                    Next

                Next
                ' GFName is read below as the base of the new sheet's name.
                GFName = "GSTR1_Summary"


            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim WSName As String = Nothing

            ' With no rows, a sheet still gets created, holding only a bold message.
            If Dgv_GSTR1Summary.RowCount = 0 Then

                ' Worksheets.Add with the Before argument omitted and After set to the active
                ' sheet inserts the new sheet right after it and makes it active.
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                End With
                Dim fname_1 As String = GFName
                Try
                    ' Gives the name "Mst_GSTR1_Summary". If the rename fails, for example because
                    ' the name is already taken, the sheet keeps its default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & fname_1
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Select()
                Globals.ThisAddIn.Application.Range("A1",).Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Else ' IF CASE IS TRUE

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                End With

                Dim fname_1 As String = GFName
                Try
                    ' If the mapped name is taken, the current millisecond (0 to 999) is appended,
                    ' e.g. suffix "437". If that rename also fails, the outer handler ends the
                    ' method.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ListOfSheetNames(fname_1)
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ListOfSheetNames(fname_1) & CStr(Now.Millisecond)
                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                Dim b As Integer = 0
                ' Row 1 gets the grid's column header texts. This is why the paste below leaves
                ' out headers and starts at row 2.
                For b = 0 To Dgv_GSTR1Summary.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, b + 1) = Dgv_GSTR1Summary.Columns(b).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' Headers are left out because row 1 already holds them. Only plain Unicode
                    ' text goes on the clipboard, so Excel pastes tab-separated values into cells.
                    ' The user's clipboard content is replaced, and it is emptied after the paste.
                    Dgv_GSTR1Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_GSTR1Summary.SelectAll()
                    Dim dataObj As DataObject = Dgv_GSTR1Summary.GetClipboardContent()
                    Dim TextOfCopiedData As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(TextOfCopiedData, TextDataFormat.UnicodeText)

                    ' The last row is RowCount + 1 because data starts at row 2. For example, 25
                    ' grid rows fill rows 2 to 26.
                    .Range("A2:" & ConvertToLetter(Dgv_GSTR1Summary.ColumnCount) & CStr((Dgv_GSTR1Summary.RowCount) + 1), misValue).Select()
                    .Paste()

                    Clipboard.Clear()
                End With
                ' Only this local reference is released. Later steps reach the sheet again through
                ' ActiveSheet.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' With row 2 selected, FreezePanes keeps the header row fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Caps autofitted widths at 80 and wraps text in those columns. A column that
                ' autofits to 120 becomes 80 wide with wrapped text.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.wraptext = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try

                ' Column A was left-aligned above. This overrides it to right alignment.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Columns C to J hold the count and amount fields from grid cells 2 to 9, so they
                ' are right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:J2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Runs after the column alignments so that the header cells end up centred, not
                ' right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try

                ' Only D to J, the amount columns, get the Comma number style. The count in column
                ' C keeps its plain format.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:J").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            EndProgressBar()
            Try
                ' Removes the temporary file that the fallback parse path loads, so a later run
                ' cannot read a stale copy.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select
                ' Adds filter buttons to the header row of the data block around A1.
                Globals.ThisAddIn.Application.Selection.autofilter()
            Catch ex As Exception

            End Try
            Try
                ' Both calls share one Try, so if the first one throws, the second is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' Deletes every row whose column A cell is blank. When there are no blank cells,
                ' SpecialCells raises an error, which is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Catch ex As Exception

            End Try
            '** below code is for blank data...

            Try
                ' VB's And does not short-circuit, so all five cells are read. If row 2 has no
                ' values in A to E, the sheet is treated as empty. This also applies to the
                ' empty-grid sheet, whose text is replaced with "No Records Found".
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 spans the full grid of an .xlsx worksheet, so every cell's
                    ' contents are cleared.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Any other failure closes the progress window, shows the message and turns screen
            ' redraw and alerts back on before leaving.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
            Exit Sub
        End Try
        Catch ex As Exception

        End Try

    End Sub


End Class
