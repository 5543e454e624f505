' Fetches an XML response for the request text held in GlobalVariable1.gReSecFld and turns each
' ENVELOPE's repeated child elements into rows of DGV_Display. It then copies that grid into a new
' Excel worksheet through the clipboard and formats the sheet. The grid is a staging area: its
' column order decides which sheet column each element lands in, and the formatting steps later
' address columns by letter on that basis. The progress bar is started first and is ended on each
' path that leaves the method. Screen updating and alerts are switched off while the sheet is
' built. The form closes itself once the sheet is finished.
Imports System.Deployment
Imports System.Deployment.Application
Imports System.Threading.Thread
Imports System.Xml
Imports System.Reflection
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Text.RegularExpressions
Imports System.IO
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_GST_eSugam
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in three guarded stages: fetching the response, parsing it into the grid, and
    ''' exporting the grid to a sheet. A failure in fetching or parsing shows a message and leaves
    ''' the method. A failure during export falls to the outermost catch. Many individual steps
    ''' swallow their own exceptions, so a partial result is kept rather than aborting the run.
    ''' </summary>
    Sub Rerun_GST_eSugam()

        ' Redrawing and Excel prompts are suspended before any sheet work, so the many cell writes
        ' and selections below neither flicker nor stop for confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            GlobalVariable1.STartProgressBar()

            Dim StrResponse As String = Nothing
            ' RequestXML is cleared first, so a failure while reading gReSecFld leaves it Nothing
            ' rather than holding the request from the previous run.
            GlobalVariable1.RequestXML = Nothing
            Try
                Try
                    ' A failure here is swallowed, so the request call below still runs even if
                    ' RequestXML stayed Nothing.
                    GlobalVariable1.RequestXML = GlobalVariable1.gReSecFld
                Catch ex As Exception

                End Try
                StrResponse = Nothing
                ' Any exception thrown by the request call skips the clean-up steps and jumps to
                ' the catch below, which reports a connection error and leaves the method.
                StrResponse = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" character is stripped from the response text. If the response is
                    ' Nothing, Replace throws, the exception is swallowed, and the Nothing check
                    ' further down ends the run.
                    StrResponse = StrResponse.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The connection-failure path ends the progress bar and turns screen updating back
                ' on before showing the message.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' In VB, comparing a String with Nothing through = is also true for an empty string,
            ' so both a missing and an empty response end the run silently, without a message.
            If StrResponse = Nothing
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                ' If the regex step fails, StrResponse keeps the text it had before, and parsing
                ' goes on with that.
                Dim input As String = StrResponse
                ' The encoded CR/LF sequences and &quot; are removed before parsing. Text values
                ' therefore lose their line breaks and quote characters.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim output As String = regex.Replace(input, "")
                StrResponse = output
            Catch ex As Exception
            End Try

            Try
                Dim myxml As XmlDocument = New XmlDocument
                Try
                    ' Parsing is tried from the string first. If it throws, GetNewXMLFile receives
                    ' the same text and the test_Db.XML file under pfFolderPath is loaded instead.
                    ' If that second load throws as well, the catch at the end of this block shows
                    ' the message and leaves the method.
                    myxml.load(New IO.StringReader(StrResponse))
                Catch ex As Exception
                    GetNewXMLFile(StrResponse)
                    myxml.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path "/ENVELOPE" matches only a document element with that name.
                ' Any other root gives an empty list, no rows are added, and the run ends with the
                ' "No Records meet the Criteria" message.
                Dim root As XmlNodeList = myxml.DocumentElement.SelectNodes("/ENVELOPE")
                Dim fldsAnnexureDate As XmlNodeList
                Dim flds1 As XmlNodeList
                Dim valtest1 As XmlNode
                Dim valtests1 As String
                Dim valteststype1 As ArrayList

                ' For each envelope, every field name is gathered into its own ArrayList in
                ' document order, taking only direct children of the envelope. The lists are
                ' treated as parallel: entry i of each list is taken to belong to the same record.
                For Each flds As XmlNode In root

                    ' The annexure-date node list is kept as well as its text list, because its
                    ' Count decides how many grid rows this envelope produces.
                    fldsAnnexureDate = flds.SelectNodes("GSTEWAYANNEXUREDATE")


                    valtests1 = Nothing
                    ' Each list is created anew inside the envelope loop, so values never carry
                    ' over from one envelope to the next.
                    valteststype1 = New ArrayList
                    For Each valtest1 In fldsAnnexureDate
                        Try
                            valtests1 = valtest1.InnerText
                            valteststype1.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next

                    flds1 = flds.SelectNodes("VATPARTYNAME")

                    valtests1 = Nothing
                    Dim valteststypeVATPARTYNAME As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            valteststypeVATPARTYNAME.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next

                    flds1 = flds.SelectNodes("VATPARTYTIN")

                    valtests1 = Nothing
                    Dim valteststypeVATPARTYTIN As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            valteststypeVATPARTYTIN.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    flds1 = flds.SelectNodes("GSTEWAYVCHTYPE")

                    valtests1 = Nothing
                    Dim valteststypeVCHTYPE As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            valteststypeVCHTYPE.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next

                    flds1 = flds.SelectNodes("VATVOUCHERNO")

                    valtests1 = Nothing
                    Dim valteststypeVATVOUCHERNO As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            valteststypeVATVOUCHERNO.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next

                    flds1 = flds.SelectNodes("VATSUPPLIERINVNO")

                    valtests1 = Nothing
                    Dim valteststypeVATSUPPLIERINVNO As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            valteststypeVATSUPPLIERINVNO.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next


                    flds1 = flds.SelectNodes("GSTSUPPLIERINVDT")

                    valtests1 = Nothing
                    Dim valteststypeGSTSUPPLIERINVDT As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            valteststypeGSTSUPPLIERINVDT.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    '---------------------------
                    flds1 = flds.SelectNodes("GSTEWAYVALUE")

                    valtests1 = Nothing
                    Dim valteststypeGSTEWAYVALUE As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            Try
                                ' Removing every "-" strips the sign from an amount, so "-1500.00"
                                ' becomes "1500.00" and the grid shows magnitudes only. The same
                                ' removal is applied to each amount list below and to GSTESUGAMNO,
                                ' where any hyphen inside the number is also dropped, e.g. "12-34"
                                ' becomes "1234".
                                valtests1 = valtests1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            valteststypeGSTEWAYVALUE.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    '-----------------------------
                    flds1 = flds.SelectNodes("GSTEWAYIGSTAMOUNT")

                    valtests1 = Nothing
                    Dim valteststypeGSTEWAYIGSTAMOUNT As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            Try
                                valtests1 = valtests1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            valteststypeGSTEWAYIGSTAMOUNT.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    '----------------------------------
                    flds1 = flds.SelectNodes("GSTEWAYCGSTAMOUNT")

                    valtests1 = Nothing
                    Dim valteststypeGSTEWAYCGSTAMOUNT As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            Try
                                valtests1 = valtests1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            valteststypeGSTEWAYCGSTAMOUNT.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    '------------------------------------
                    flds1 = flds.SelectNodes("GSTEWAYSGSTAMOUNT")

                    valtests1 = Nothing
                    Dim valteststypeGSTEWAYSGSTAMOUNT As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            Try
                                valtests1 = valtests1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            valteststypeGSTEWAYSGSTAMOUNT.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    '-------------------------------------------
                    flds1 = flds.SelectNodes("GSTEWAYCESSAMOUNT")

                    valtests1 = Nothing
                    Dim valteststypeGSTEWAYCESSAMOUNT As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            Try
                                valtests1 = valtests1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            valteststypeGSTEWAYCESSAMOUNT.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    '-------------------------------------------
                    flds1 = flds.SelectNodes("AMOUNTFIELD")

                    valtests1 = Nothing
                    Dim valteststypeAMOUNTFIELD As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            Try
                                valtests1 = valtests1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            valteststypeAMOUNTFIELD.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    '----------------------------------

                    flds1 = flds.SelectNodes("AMOUNTBASEFIELD")

                    valtests1 = Nothing
                    Dim valteststypeAMOUNTBASEFIELD As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            Try
                                valtests1 = valtests1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            valteststypeAMOUNTBASEFIELD.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    '----------------------------------
                    flds1 = flds.SelectNodes("VATTOTALVALUE")

                    valtests1 = Nothing
                    Dim valteststypeVATTOTALVALUE As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            Try
                                valtests1 = valtests1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            valteststypeVATTOTALVALUE.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next
                    '------------------------------------------------
                    flds1 = flds.SelectNodes("GSTESUGAMNO")

                    valtests1 = Nothing
                    Dim valteststypeGSTESUGAMNO As New ArrayList
                    For Each valtest1 In flds1
                        Try
                            valtests1 = valtest1.InnerText
                            Try
                                valtests1 = valtests1.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            valteststypeGSTESUGAMNO.Add(valtests1)
                        Catch ex As Exception
                        End Try
                    Next


                    ' Rows are driven by the date count alone. If another list is shorter,
                    ' indexing it throws, the exception is swallowed and that cell stays blank. If
                    ' another list is longer, its extra entries are never shown. For example, 3
                    ' dates and 2 party names give three rows, and the third row has an empty
                    ' party-name cell.
                    For i As Integer = 0 To fldsAnnexureDate.Count - 1
                        ' Each row is added and then filled through RowCount - 1, on the
                        ' assumption that the last row is the one just added.
                        DGV_Display.Rows.Add()
                        'GSTEWAYANNEXUREDATE
                        Try
                            ' Cell indexes 0 to 15 follow the order of the lists above. The grid
                            ' therefore needs at least 16 columns; writing to a missing column
                            ' throws, and the exception is swallowed here.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = valteststype1(i)
                        Catch ex As Exception
                        End Try
                        'VATPARTYNAME
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = valteststypeVATPARTYNAME(i)
                        Catch ex As Exception
                        End Try
                        Try
                            'VATPARTYTIN
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = valteststypeVATPARTYTIN(i)
                        Catch ex As Exception
                        End Try
                        'GSTEWAYVCHTYPE
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = valteststypeVCHTYPE(i)
                        Catch ex As Exception
                        End Try
                        Try
                            'VATVOUCHERNO
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = valteststypeVATVOUCHERNO(i)
                        Catch ex As Exception
                        End Try
                        Try
                            'VATSUPPLIERINVNO
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = valteststypeVATSUPPLIERINVNO(i)
                        Catch ex As Exception
                        End Try
                        Try
                            'GSTSUPPLIERINVDT
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = valteststypeGSTSUPPLIERINVDT(i)
                        Catch ex As Exception
                        End Try


                        Try
                            'GSTEWAYVALUE
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = valteststypeGSTEWAYVALUE(i)
                        Catch ex As Exception
                        End Try
                        'GSTEWAYIGSTAMOUNT
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = valteststypeGSTEWAYIGSTAMOUNT(i)
                        Catch ex As Exception
                        End Try
                        ' GSTEWAYCGSTAMOUNT
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = valteststypeGSTEWAYCGSTAMOUNT(i)
                        Catch ex As Exception
                        End Try
                        'GSTEWAYSGSTAMOUNT
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = valteststypeGSTEWAYSGSTAMOUNT(i)
                        Catch ex As Exception
                        End Try
                        'GSTEWAYCESSAMOUNT
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = valteststypeGSTEWAYCESSAMOUNT(i)
                        Catch ex As Exception
                        End Try
                        'AMOUNTFIELD
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = valteststypeAMOUNTFIELD(i)
                        Catch ex As Exception
                        End Try
                        'AMOUNTBASEFIELD
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = valteststypeAMOUNTBASEFIELD(i)
                        Catch ex As Exception
                        End Try
                        'VATTOTALVALUE
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = valteststypeVATTOTALVALUE(i)
                        Catch ex As Exception
                        End Try
                        'GSTESUGAMNO
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = valteststypeGSTESUGAMNO(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next

                Try
                    If GlobalVariable1.GFName = "eSugam_All_SepCol" Then
                        GlobalVariable1.GFName = "eSugam_All_SepCol"

                    ElseIf GlobalVariable1.GFName = "eSugam_All" Then
                        GlobalVariable1.GFName = "eSugam_All"
                    ElseIf GlobalVariable1.GFName = "eSugam_Pending_SepCol" Then
                        GlobalVariable1.GFName = "eSugam_Pending_SepCol"
                    ElseIf GlobalVariable1.GFName = "eSugam_Pending" Then
                        GlobalVariable1.GFName = "eSugam_Pending"

                    End If

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any unhandled failure while loading the XML or filling the grid lands here. The
                ' method ends without creating a sheet.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim varColName As String = Nothing
            ' A zero row count means no ENVELOPE root was found or no envelope held a date
            ' element.
            If DGV_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' Worksheets.Add makes the new sheet the active one. From here on, every ActiveSheet
            ' reference in this method targets that new sheet, placed after the sheet that was
            ' active before.
            Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim GFName As String = GlobalVariable1.GFName
            Try
                ' The sheet is named from ListOfSheetNames looked up by GFName. If renaming
                ' throws, for instance because the name is already taken, the catch retries with
                ' the current millisecond appended, such as the name followed by 457. A failure in
                ' that retry goes to the outermost catch.
                Dim cc As String = GlobalVariable1.ListOfSheetNames(GFName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = cc
            Catch ex As Exception
                Dim cc As String = GlobalVariable1.ListOfSheetNames(GFName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = cc & Now.Millisecond
            End Try
            Try
                ' Delimiters is run before any data is written, and its failures are ignored.
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            For col As Integer = 0 To DGV_Display.Columns.Count - 1
                ' Row 1 receives the HeaderText of every grid column in column order, because the
                ' pasted data below excludes headers.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_Display.Columns(col).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Copy Data to Clipboard
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll combined with EnableWithoutHeaderText makes GetClipboardContent yield
                ' every cell as tab-separated rows with no header line. Excel splits that text
                ' into cells when it is pasted.
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()

                Dim s As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)

                ' The text is placed on the clipboard as Unicode so that non-ASCII party names
                ' survive the paste. This replaces whatever the user had on the clipboard, and the
                ' clipboard is cleared again after the paste.
                Clipboard.SetText(s, TextDataFormat.UnicodeText)

                ' Paste Clipboard to Excel
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & CStr(DGV_Display.RowCount + 1), misValue).Select()
                ' The paste target starts at A2 and ends on row RowCount + 1, so 10 grid rows fill
                ' rows 2 to 11 under the header.
                .Paste()
                Clipboard.Clear()
            End With
            ' xlWorkSheet is released after the With block. Later steps reach the same sheet again
            ' through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            ' Each used column is capped at width 80 after autofit, and capped columns get wrapped
            ' text. A column that autofits to 120 is set to 80, and its long values wrap onto
            ' several lines instead.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End if
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' This right alignment is applied after the left alignment set on column A
                ' earlier. The later setting wins, so column A ends up right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' C through P are the 3rd to 16th columns, which covers every grid column from
                ' VATPARTYTIN to GSTESUGAMNO.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:P2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try

                If Me.Chk_SeperateCol.Checked = True Then

                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:L").Select
                    Globals.ThisAddIn.Application.Selection.delete()


                End If
            Catch ex As Exception

            End Try
            ' SET ALLIGMENT AND ALL FEATURES
            Try
                ' Row 1 is centred again because the column-wide alignments above also changed the
                ' header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try
            Try
                ' The Comma style is applied to H to O. With all columns kept, this covers
                ' GSTEWAYVALUE through VATTOTALVALUE. After the I:L deletion, it covers
                ' GSTEWAYVALUE, AMOUNTFIELD, AMOUNTBASEFIELD, VATTOTALVALUE, GSTESUGAMNO and the
                ' empty columns M to O.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:O").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            GlobalVariable1.EndProgressBar()
            Try
                ' The fallback XML file is deleted whenever it exists, whether or not this run
                ' created it.
                If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                ' Both calls run after the sheet is built and named, and their failures are
                ' ignored.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form is closed before screen updating and alerts are switched back on.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any failure during the export or formatting steps reports its message here. The
            ' sheet may already have been added and partly filled.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try
        ' These lines run after the outer Try finishes normally or through its catch. They are not
        ' reached by any of the Exit Sub paths above.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
