' Asks Tally for the company's GST and e-way bill settings and writes them to a new Excel
' worksheet as label and value pairs. The request is stored in gReSecFld before
' Response_TallyRequest is called. The reply text is then cleaned of characters that would stop
' XmlDocument from parsing it. Values under the ENVELOPE root fill one 17-column row of
' DGV_GI_Display, which is pasted through the clipboard onto a sheet added after the active one
' and then transposed so column A holds labels and column B holds values. Most steps sit in their
' own Try with an empty Catch, so a failed read or format step leaves that cell or setting as it
' was and the run goes on.
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "Possible GSTREN Info"
    ''' <summary>
    ''' Runs the whole export in one pass (request, parse, grid, sheet, layout) and then closes the
    ''' form. It exits early, with no sheet, when the reply is empty. On a parse or grid failure it
    ''' shows the error, deletes the temporary XML file and closes.
    ''' </summary>
    Public Sub Regn_Config_Info_Gen()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Screen updating and alert prompts are turned off so the many Select and Paste calls
            ' below neither redraw nor stop at Excel dialogs. ScreenUpdating is set back to True
            ' on the early-exit and error paths, DisplayAlerts only in the outermost Catch.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            StartProgressBar1()
            Dim AssLedSt As String = Nothing
            RequestXML = Nothing
            Try
                ' The request names the "Company GST Details" report and sets the export format to
                ' XML, so the reply is read as an XML document whose root is ENVELOPE, as the
                ' XPath below requires.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Company GST Details</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Company GST Details"" ISMODIFY=""Yes"">" & _
"</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Try
                    ' The request is placed in gReSecFld before Response_TallyRequest runs, and
                    ' that call is given no argument, so this assignment must stay ahead of it.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try

                AssLedSt = Nothing
                AssLedSt = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws and the empty Catch leaves it
                    ' Nothing for the check below. Otherwise every "?" is stripped from the reply
                    ' text.
                    AssLedSt = AssLedSt.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                Try
                    ' In VB a String compared with = Nothing is also True for "", so an empty
                    ' reply is treated like no reply: the user is told to open Tally and the form
                    ' closes.
                    If AssLedSt = Nothing Then
                        EndProgressBar()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Reached only if something outside the inner Try blocks fails; it leaves without
                ' closing the form or restoring alerts.
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Me.Cursor = Cursors.Default
            EndProgressBar()
            ' A second guard for an empty reply, which returns quietly with no message and without
            ' closing the form.
            If AssLedSt = Nothing Then
                EndProgressBar()

                Exit Sub
            End If

            Try
                Dim originalString As String = AssLedSt
                ' Encoded CR, LF and quotation-mark entities are removed, not decoded, so text
                ' such as "A&#13;&#10;B" ends up as "AB" in the parsed values.
                Dim specialCharString As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim newString As String = specialCharString.Replace(originalString, "")
                AssLedSt = newString
            Catch ex As Exception
            End Try
            STartProgressBar()
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before loading.
                AssLedSt = AssLedSt.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try


            Try
                Dim xmlDoc As New XmlDocument()

                Try
                    ' If parsing the cleaned string fails, GetNewXMLFile is given the same text
                    ' and the document is read from test_Db.XML under pfFolderPath instead. That
                    ' file is deleted both on the error path and after the sheet is built.
                    xmlDoc.Load(New StringReader(AssLedSt))
                Catch ex As Exception
                    GetNewXMLFile(AssLedSt)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path "/ENVELOPE" can match only the document element. The loop
                ' therefore runs once, or not at all if the root has another name, in which case
                ' no row is added.
                Dim year As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim sttnam, gregty, istnap, gregnm, gstdat, gpcwt1, reglit, istnfi, istnfp, istnft, istnlm, istnam, istnad, advrec, f_DisplayName, t_DisplayName, gstrcn As String
                sttnam = Nothing
                gregty = Nothing
                istnap = Nothing
                gregnm = Nothing
                gstdat = Nothing
                gpcwt1 = Nothing
                reglit = Nothing
                istnfi = Nothing
                istnfp = Nothing
                istnft = Nothing
                istnlm = Nothing
                istnam = Nothing
                istnad = Nothing
                advrec = Nothing
                f_DisplayName = Nothing
                t_DisplayName = Nothing
                gstrcn = Nothing
                Dim yearnodes As XmlNodeList
                For Each yearnode As XmlNode In year
                    Dim vn As Integer = 0
                    '============= pop starts here
                    Try
                        ' Each field is read in its own Try. A missing element makes
                        ' SelectSingleNode return Nothing, so .InnerText throws and the variable
                        ' stays Nothing, which gives an empty grid cell.
                        sttnam = yearnode.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        gregty = yearnode.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        istnap = yearnode.SelectSingleNode("ISOTHTERRITORYASSESSEE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        gregnm = yearnode.SelectSingleNode("GSTREGNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                    Try

                        gstdat = yearnode.SelectSingleNode("GSTAPPLICABLEDATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        gpcwt1 = yearnode.SelectSingleNode("GSTR1PERIODICITY").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        reglit = yearnode.SelectSingleNode("ISEWAYBILLAPPLICABLE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        istnfi = yearnode.SelectSingleNode("EWAYBILLAPPLICABLEDATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        istnfp = yearnode.SelectSingleNode("EWAYBILLAPPLICABLEAMOUNT").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        istnft = yearnode.SelectSingleNode("EWAYBILLAPPLICABLETYPE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        istnlm = yearnode.SelectSingleNode("ISEWAYBILLAPPLICABLEFORINTRA").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        istnam = yearnode.SelectSingleNode("ADDRESSNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        istnad = yearnode.SelectSingleNode("ISGSTADVRCPTON").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        advrec = yearnode.SelectSingleNode("ISGSTRCON").InnerText
                    Catch ex As Exception
                    End Try

                    yearnodes = yearnode.SelectNodes("LOGICALFIELD")

                    ' The first LOGICALFIELD goes to f_DisplayName and every later one overwrites
                    ' t_DisplayName, so fields "A", "B", "C" give "A" and "C". An empty first
                    ' value still equals Nothing, so fields "", "B" put "B" into f_DisplayName and
                    ' leave t_DisplayName empty.
                    For Each yearnode1 As XmlNode In yearnodes

                        Try
                            If f_DisplayName = Nothing Then
                                f_DisplayName = yearnode1.InnerText
                            Else
                                t_DisplayName = yearnode1.InnerText
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Try
                        gstrcn = yearnode.SelectSingleNode("GSTSHOWALTERLUTDETAILS").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' The row gets 17 cells, indexes 0 to 16, in this fixed order. The
                        ' transposed layout below copies A1:Q2 and aligns column B by these
                        ' positions, so adding or moving a cell here must be matched there.
                        DGV_GI_Display.Rows.Add()
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(0).Value = sttnam
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(1).Value = gregty
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(2).Value = istnap
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(3).Value = gregnm
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(4).Value = gstdat
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(5).Value = gpcwt1
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(6).Value = reglit
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(7).Value = istnfi
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(8).Value = istnfp
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(9).Value = istnft
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(10).Value = istnlm
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(11).Value = istnam
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(12).Value = istnad
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(13).Value = advrec
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(14).Value = f_DisplayName
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(15).Value = t_DisplayName
                        DGV_GI_Display.Rows(DGV_GI_Display.RowCount - 1).Cells(16).Value = gstrcn

                    Catch ex As Exception
                    End Try
                    vn += 1
                Next

            Catch ex As Exception
                ' A failure while parsing or filling the grid is shown to the user, the temporary
                ' file is removed and the form is closed, so no sheet is created.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Try
                    If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                Catch ex2 As Exception
                End Try
                Me.Close()
                Exit Sub
            End Try
            ' GFName is not declared in this method; it is set here just before it is passed to
            ' ListOfSheetNames for the sheet name.
            GFName = "Regn_Config_Info"

            ' With no rows, no sheet is added and the layout steps below are skipped, so
            ' ActiveSheet then still means the workbook's existing sheet.
            If DGV_GI_Display.RowCount = 0 Then

            Else
                ' The new sheet is inserted after the active one and becomes active, which is why
                ' every later step works through ActiveSheet rather than this variable.
                Dim xlWorkBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                                                 Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(
                                                Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Tmp_ActSheetNam = GFName
                Try
                    ' The sheet is renamed "Mst_" plus the name ListOfSheetNames returns. If the
                    ' rename throws, the sheet keeps Excel's default name and Act_SheetName_Dup is
                    ' not updated.
                    Dim ActSheetName = ListOfSheetNames(Tmp_ActSheetNam)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ActSheetName
                    Act_SheetName_Dup = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim l As Integer = 0
                Dim ncm = 0

                For ncm = 0 To DGV_GI_Display.Columns.Count - 1

                    ' Row 1 gets the grid's column header texts, one per column, starting at A1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ncm + 1) = DGV_GI_Display.Columns(ncm).HeaderText.ToString()

                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True

                ' Data rows go through the clipboard as tab-separated Unicode text without
                ' headers, so they land from row 2 under the header row. Whatever the clipboard
                ' held before is overwritten and then cleared.
                DGV_GI_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                DGV_GI_Display.SelectAll()
                Dim dataObj As DataObject = DGV_GI_Display.GetClipboardContent()
                Dim str As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)
                ' The paste target runs from A2 to the column letter for ColumnCount in row
                ' RowCount + 1, so with one grid row it spans row 2 across all 17 columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & ConvertToLetter(DGV_GI_Display.ColumnCount) & DGV_GI_Display.RowCount + 1).Select()

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Clipboard.Clear()
                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected before FreezePanes is set, so everything above it freezes and
                ' the header row stays visible. The next line moves the selection back to A1.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Every used column is autofitted and then capped: any column wider than 80 is set
                ' to 80 with wrap text on, so long values grow in height instead of width.
                For k = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select()
                Next
            End If

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            '==== Delete File
            Try
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            Catch ex As Exception
            End Try
            ' The single data row is turned sideways. A1:Q2 (header and values) is pasted
            ' transposed at A4, filling A4:B20, then rows 1 to 3 are deleted, leaving labels in
            ' A1:A17 and values in B1:B17. Only the first data row is carried over.
            If DGV_GI_Display.RowCount <> 0 Then
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Range("A1:Q2").Select()

                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.Range("A4").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.Constants.xlNone, SkipBlanks:= _
                    False, Transpose:=True)
                Globals.ThisAddIn.Application.Range("C13").Select()
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.Columns("A:A").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:3").Select()
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                Globals.ThisAddIn.Application.ActiveSheet.Columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Column B keeps the grid's cell order. B5, B8 and B9 hold the GSTAPPLICABLEDATE,
                ' EWAYBILLAPPLICABLEDATE and EWAYBILLAPPLICABLEAMOUNT values and are
                ' right-aligned; the other value cells are left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B4").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B6:B7").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B10:B17").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B5").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B8:B9").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try
            End If
            Try
                ' Both calls share one Try, so if the first throws the second is skipped, and
                ' errors from either are ignored.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            If DGV_GI_Display.RowCount <> 0 Then
            Try
                ' This runs only when a sheet was added above, and it acts on that sheet. When
                ' the first five value cells of column B are all blank, the
                ' whole sheet is cleared and only the message is left.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(4, 2).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(5, 2).Value Is Nothing Then
                    ' A1:XFD1048576 covers every cell of a current Excel sheet. ClearContents
                    ' removes values but keeps formats, column widths and frozen panes.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form is closed here on success and again after the outer Try; the early
            ' empty-reply exits above return before either close.
            Me.Close()

        Catch ex As Exception
            ' The outermost handler restores screen updating and alerts but shows no message, so
            ' an error after the grid is filled ends silently.
            EndProgressBar()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Me.Close()
    End Sub
#End Region
End Class
