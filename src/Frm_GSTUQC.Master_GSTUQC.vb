' Fetches GST unit-of-quantity setup records from Tally, renames their XML tags to fixed names,
' fills the form's grid and then copies that grid into a new formatted Excel worksheet. Control
' runs in order: date check, request, tag rewriting, entity cleanup, XML parsing (with a file
' fallback), grid filling, choice of a sheet name in GFName, sheet creation and pasting,
' formatting, temp file removal and closing the form. The method shares state with the rest of the
' form through RequestXML, gReSecFld, GFName, pfFolderPath and DGV_Display. Excel screen updating
' and alerts stay off while the sheet is built.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports Microsoft.Office.Interop
Imports System.Xml.XPath
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Threading.Thread
Imports System.Data.OleDb
Partial Public Class Frm_GSTUQC
    Inherits System.Windows.Forms.Form

    Public Sub Master_GSTUQC()

        ' Turning these off stops Excel from redrawing for each cell change and from showing
        ' prompts. The early exits below switch them back on before leaving.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()
            ' Only the date parts are compared, so the time of day is ignored. A start date equal
            ' to the end date is accepted.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Dim responsestring As String = Nothing
            RequestXML = Nothing
            Dim ShowUnmap_Select As String = Nothing ''''' Yes-Details ,No-Summary
            Dim Showalldata_Select As String = Nothing ''''' Yes-Stock,No-Show Unmapped only
            If Rb_Details.Checked = True Then
                ShowUnmap_Select = "Yes"
            ElseIf Rb_Summary.Checked = True Then
                ShowUnmap_Select = "No"
            End If
            If Rb_ShowAll.Checked = True Then
                Showalldata_Select = "Yes"
            ElseIf Rb_ShowUnmapped.Checked = False Then
                Showalldata_Select = "No"
            End If

            Try
                ''''''''''' Send Request to Tally version all version include
                RequestXML = gReSecFld
                responsestring = Nothing
                ' If the request returns Nothing, the Replace below throws and is swallowed. The
                ' regex steps then fail silently too, and the empty check further down ends the
                ' method.
                responsestring = Response_TallyRequest()
                Try
                    ' This removes every question mark from the response, including any that are
                    ' real characters in the data.
                    responsestring = responsestring.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    Dim mystring As String = responsestring
                    ' Each of the six steps renames one opening or closing tag. Both halves of a
                    ' pair must be renamed, or the XML becomes malformed. For example,
                    ' <BASEUNITS>Nos</BASEUNITS> becomes
                    ' <GSTUQCSETUPFORMALNAME>Nos</GSTUQCSETUPFORMALNAME>. The patterns hold no
                    ' regex metacharacters, so they match the literal tag text.
                    Dim myregex As New Regex("<GSTUQCSTOCKNAME>", RegexOptions.Compiled)
                    Dim output As String = myregex.Replace(mystring, "<GSTUQCSETUPSYMBOL>")
                    responsestring = output
                Catch ex As Exception
                End Try
                Try
                    Dim mystring As String = responsestring
                    Dim myregex As New Regex("</GSTUQCSTOCKNAME>", RegexOptions.Compiled)
                    Dim output As String = myregex.Replace(mystring, "</GSTUQCSETUPSYMBOL>")
                    responsestring = output
                Catch ex As Exception
                End Try
                Try
                    Dim mystring As String = responsestring
                    Dim myregex As New Regex("<BASEUNITS>", RegexOptions.Compiled)
                    Dim output As String = myregex.Replace(mystring, "<GSTUQCSETUPFORMALNAME>")
                    responsestring = output
                Catch ex As Exception
                End Try
                Try
                    Dim mystring As String = responsestring
                    Dim myregex As New Regex("</BASEUNITS>", RegexOptions.Compiled)
                    Dim output As String = myregex.Replace(mystring, "</GSTUQCSETUPFORMALNAME>")
                    responsestring = output
                Catch ex As Exception
                End Try
                Try
                    Dim mystring As String = responsestring
                    ' The alternate-unit tag pair becomes GSTREPUOM, the third field that is read
                    ' into the grid.
                    Dim myregex As New Regex("<GSTUQCSTKALTUNIT>", RegexOptions.Compiled)
                    Dim output As String = myregex.Replace(mystring, "<GSTREPUOM>")
                    responsestring = output
                Catch ex As Exception

                End Try
                Try
                    Dim mystring As String = responsestring
                    Dim myregex As New Regex("</GSTUQCSTKALTUNIT>", RegexOptions.Compiled)
                    Dim output As String = myregex.Replace(mystring, "</GSTREPUOM>")
                    responsestring = output
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failure in the request call itself ends up here. The progress bar and Excel
                ' settings are reset before the error message is shown.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch Ex As Exception
            End Try

            ' In VB, comparing a string with Nothing treats Nothing as an empty string. A Nothing
            ' or empty response therefore both exit here, with no message.
            If responsestring = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Try
                Dim mystring As String = responsestring
                ' This strips the encoded CR/LF pairs, lone CR or LF and &quot; entities, so each
                ' value fits on one grid line. The quote characters are lost from the data.
                Dim myregex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim output As String = myregex.Replace(mystring, "")
                responsestring = output
            Catch ex As Exception
            End Try
            Try
                Dim doc As New XmlDocument
                Try
                    ' If the string cannot be parsed, GetNewXMLFile is passed the response and the
                    ' document is reloaded from test_Db.XML. A failure there goes to the outer
                    ' Catch of this block, which shows the message.
                    doc.Load(New StringReader(responsestring))
                Catch ex As Exception
                    GetNewXMLFile(responsestring)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' This is an absolute path, so it matches only a root element named ENVELOPE. The
                ' three field lists are then read from that root's direct children.
                Dim NodeList As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node As XmlNode In NodeList

                    ' Symbols, formal names and units are gathered into three separate lists. They
                    ' are later paired only by their position in each list.
                    Dim NodelistSymbol As XmlNodeList = node.SelectNodes("GSTUQCSETUPSYMBOL")
                    Dim GstSymbol As String = Nothing
                    Dim GstSymbol_display As New ArrayList()
                    For Each node2 As XmlNode In NodelistSymbol
                        Try
                            GstSymbol = node2.InnerText
                            GstSymbol_display.Add(GstSymbol)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim NodelistFormalname As XmlNodeList = node.SelectNodes("GSTUQCSETUPFORMALNAME")
                    Dim GstFormalname As String = Nothing
                    Dim GstFormalname_Display As New ArrayList()
                    For Each node2 As XmlNode In NodelistFormalname
                        Try
                            GstFormalname = node2.InnerText
                            GstFormalname_Display.Add(GstFormalname)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NodelistUOM As XmlNodeList = node.SelectNodes("GSTREPUOM")
                    Dim GstreportUOM As String = Nothing
                    Dim GstreportUOM_Display As New ArrayList()
                    For Each node2 As XmlNode In NodelistUOM
                        Try
                            GstreportUOM = node2.InnerText
                            GstreportUOM_Display.Add(GstreportUOM)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The number of rows comes from the formal-name count alone. If there are 3
                    ' formal names but only 2 units, index 2 throws for the unit cell, which is
                    ' swallowed and leaves that cell blank. Extra symbols or units beyond the
                    ' formal-name count are dropped. Rows are appended to whatever the grid
                    ' already holds.
                    For k As Integer = 0 To NodelistFormalname.Count - 1
                        DGV_Display.Rows.Add()
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GstSymbol_display(k)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = GstFormalname_Display(k)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = GstreportUOM_Display(k)
                        Catch ex As Exception
                        End Try
                    Next
                Next
                Try
                    ' The two radio-button pairs select one of four sheet-name keys. If no pair
                    ' matches, GFName keeps its earlier value.
                    If Rb_Details.Checked = True And Rb_ShowAll.Checked = True Then
                        GFName = "GSTUQC_All_Det"
                    ElseIf Rb_Details.Checked = True And Rb_ShowUnmapped.Checked = True Then
                        GFName = "GSTUQC_Unmapped_Det"
                    ElseIf Rb_Summary.Checked = True And Rb_ShowAll.Checked = True Then
                        GFName = "GSTUQC_All_Sum"
                    ElseIf Rb_Summary.Checked = True And Rb_ShowUnmapped.Checked = True Then
                        GFName = "GSTUQC_Unmapped_Sum"
                    End If
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim sheetname As String = Nothing
            ' Nothing was added to the grid, so no sheet is created.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            ' The new sheet is inserted right after the active sheet and becomes active itself.
            ' Every later line writes through ActiveSheet, so it relies on this.
            Dim shtr As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim shtmbrs As String = GFName
            Try
                ' If the rename fails, for example because a sheet with that name already exists,
                ' the same name is tried again with the current millisecond (0 to 999) appended.
                sheetname = ListOfSheetNames(shtmbrs)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
            Catch ex As Exception
                Dim sheetmembername As String = ListOfSheetNames(shtmbrs)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetmembername & Now.Millisecond
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim coun As Integer
            ' Row 1 receives one grid column header per column. Excel cells are 1-based, so column
            ' index 0 goes to cell (1, 1).
            For coun = 0 To DGV_Display.Columns().Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, coun + 1) = DGV_Display.Columns(coun).HeaderText.ToString()
            Next
            Dim sheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim ictr As Object = Type.Missing
            With sheet
                .range("A1", ictr).EntireRow.Font.Bold = True
            End With
            ' Headers are left out of the copy because row 1 already holds them. The selected grid
            ' becomes tab-separated text, which Excel splits into cells when pasted.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            Dim dataObj As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
            With sheet
                ' The target runs from A2 to the last column letter at row RowCount + 1. For 3
                ' columns and 10 rows this is A2:C11.
                .range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, ictr).Select()
                .Paste()  '''''''' this command works well ''''''''
            End With

            ' The clipboard was overwritten for the paste, so it is emptied afterwards.
            Clipboard.Clear()
            releaseObject1(sheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns().autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange().VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange().HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the rows above it, which keeps
            ' the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns().autofit()

            ' After autofit, any used column wider than 80 is capped at 80 and set to wrap, so
            ' long values grow in height instead of width. The width is read through Selection,
            ' which is why each column is selected first.
            For colIdx As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIdx + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIdx + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIdx + 1).select
            Next
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select ''''''Move the Focus of the cursor to the cell 1,1


            Catch ex As Exception
            End Try



            EndProgressBar()
            '''''''''' Delete the Tallydb file
            Try
                ' The fallback file is removed if it exists, whether or not this run created it.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                ' Any failure in these two calls is ignored, so the finished sheet stays in place.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form closes before Excel's screen updating and alerts are turned back on. The
            ' lines after it still run.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

            ' Any error not handled in an inner block lands here. The progress bar is stopped and
            ' the Excel settings are restored.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        ' This runs after both the normal path and the outer Catch. Paths that use Exit Sub skip
        ' it and reset the settings themselves beforehand.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
