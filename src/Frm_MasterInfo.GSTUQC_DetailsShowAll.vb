' Pulls the GST unit (UQC) setup report from an external accounting export service as XML and
' lists it on a new Excel worksheet. A single method does it in stages. It clears the form's grid
' and sends a fixed request. It then rewrites tag names and strips characters the XML parser would
' reject, and parses the reply into three parallel value lists. From those lists it fills the grid
' row by row, then copies the grid to a new sheet through the clipboard and formats it. The grid
' acts as the staging area between parsing and the worksheet, so its row count decides which sheet
' layout is built.
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports Excel = Microsoft.Office.Interop.Excel
Imports TallyIntegratorNameSpace
Imports Microsoft.Office.Interop
Imports iTextSharp.text.pdf
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Collections

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Repopulates Dgv_GSTUQC from a fresh export, then adds and formats a worksheet named from
    ''' GFName. Failures in most single steps are swallowed, so a partial result still reaches the
    ''' sheet. Failures in the request or the parse stop the run with a message box.
    ''' </summary>
    Public Sub GSTUQC_DetailsShowAll()
        Try
            ' The DataSource is detached before the rows are cleared, because clearing rows on a
            ' data-bound grid throws; each step is wrapped so an unbound or empty grid passes.
            Dgv_GSTUQC.DataSource = Nothing
        Catch ex As Exception
        End Try
        Try
            Dgv_GSTUQC.Rows.Clear()
        Catch ex As Exception
        End Try
        ' Screen updating and alerts stay off during sheet creation and renaming; only the error
        ' paths below switch them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            WINCER_PF.processThread.Show("Extracting GST UQC, Details and Show all...Please Wait")
            Dim tallysharedstring As String = Nothing
            RequestXML = Nothing
            Try
                ' RequestXML is assigned before Response_TallyRequest is called, and that call's
                ' result is the reply text. The request asks for the "GST UQC Setup" report as
                ' XML, with ExplodeFlag and SVShowAll set to Yes.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST UQC Setup</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST UQC Setup"" ISMODIFY=""Yes""><ADD> SET  : ExplodeFlag : ""Yes"" </ADD><ADD> SET : SVShowAll : ""Yes"" </ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                tallysharedstring = Nothing
                tallysharedstring = Response_TallyRequest()
                Try
                    ' Removes every question mark from the reply; a Nothing reply throws here, and
                    ' that is swallowed.
                    tallysharedstring = tallysharedstring.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    Dim originalString As String = tallysharedstring
                    ' These six replacements rename the opening and closing tags separately, so
                    ' each renamed element stays well-formed. The new names are the ones the
                    ' SelectNodes calls look for below. Each pattern matches only a bare tag with
                    ' no attributes.
                    Dim regexReplace As Regex = New Regex("<GSTUQCSTOCKNAME>", RegexOptions.Compiled)
                    Dim result As String = regexReplace.Replace(originalString, "<GSTUQCSETUPSYMBOL>")
                    tallysharedstring = result
                Catch ex As Exception
                End Try
                Try
                    Dim originalString As String = tallysharedstring
                    Dim regexReplace As Regex = New Regex("</GSTUQCSTOCKNAME>", RegexOptions.Compiled)
                    Dim result As String = regexReplace.Replace(originalString, "</GSTUQCSETUPSYMBOL>")
                    tallysharedstring = result
                Catch ex As Exception
                End Try
                Try
                    Dim originalString As String = tallysharedstring
                    Dim regexReplace As Regex = New Regex("<BASEUNITS>", RegexOptions.Compiled)
                    Dim result As String = regexReplace.Replace(originalString, "<GSTUQCSETUPFORMALNAME>")
                    tallysharedstring = result
                Catch ex As Exception
                End Try
                Try
                    Dim originalString As String = tallysharedstring
                    Dim regexReplace As Regex = New Regex("</BASEUNITS>", RegexOptions.Compiled)
                    Dim result As String = regexReplace.Replace(originalString, "</GSTUQCSETUPFORMALNAME>")
                    tallysharedstring = result
                Catch ex As Exception
                End Try

                Try
                    Dim originalString As String = tallysharedstring
                    Dim regexReplace As Regex = New Regex("<GSTUQCSTKALTUNIT>", RegexOptions.Compiled)
                    Dim result As String = regexReplace.Replace(originalString, "<GSTREPUOM>")
                    tallysharedstring = result
                Catch ex As Exception
                End Try
                Try
                    Dim originalString As String = tallysharedstring
                    Dim regexReplace As Regex = New Regex("</GSTUQCSTKALTUNIT>", RegexOptions.Compiled)
                    Dim result As String = regexReplace.Replace(originalString, "</GSTREPUOM>")
                    tallysharedstring = result
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Reached when the request or the renaming block throws; the run ends before
                ' anything is written to the sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic a String compared with Nothing using = is also true for "", so an
            ' empty reply ends the run as well.
            If tallysharedstring = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim originalString As String = tallysharedstring
                ' "&#13;&#10;" comes first in the alternation so a CR LF pair is removed as one
                ' match. Dropping "&quot;" removes double quotes from the values.
                Dim regexReplace As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regexReplace.Replace(originalString, "")
                tallysharedstring = result
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before parsing.
                tallysharedstring = tallysharedstring.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim xmlDoc As XmlDocument
                xmlDoc = New System.Xml.XmlDocument()
                Try
                    ' If the reply string does not parse, it is handed to GetNewXMLFile and the
                    ' document is loaded from test_Db.XML instead. That file is deleted after the
                    ' sheet is built. A second load failure reaches the catch that shows the
                    ' message box.
                    xmlDoc.Load(New System.IO.StringReader(tallysharedstring))
                Catch e As Exception
                    GetNewXMLFile(tallysharedstring)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' The path is absolute, so the list holds the document element only if it is named
                ' ENVELOPE; otherwise no rows are added.
                Dim root As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each SingleNode1 As XmlNode In root
                    ' These names select direct children of ENVELOPE only, and InnerText gathers
                    ' all text beneath each match.
                    Dim GSTUQCSetupSymbolList As XmlNodeList = SingleNode1.SelectNodes("GSTUQCSETUPSYMBOL")
                    Dim GSTUQCSetupSymbolNode As XmlNode
                    Dim GSTUQCSetupSymbolData As String = Nothing
                    Dim GSTUQCSetupSymbolArray As New ArrayList()
                    For Each GSTUQCSetupSymbolNode In GSTUQCSetupSymbolList
                        Try
                            GSTUQCSetupSymbolData = GSTUQCSetupSymbolNode.InnerText
                            GSTUQCSetupSymbolArray.Add(GSTUQCSetupSymbolData)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim GSTUQCSetupFormalNamelist As XmlNodeList = SingleNode1.SelectNodes("GSTUQCSETUPFORMALNAME")
                    Dim GSTUQCSetupFormalNameNode As XmlNode
                    Dim GSTUQCSetupFormalNameData As String = Nothing
                    Dim GSTUQCSetupFormalNameArray As New ArrayList()
                    For Each GSTUQCSetupFormalNameNode In GSTUQCSetupFormalNamelist
                        Try
                            GSTUQCSetupFormalNameData = GSTUQCSetupFormalNameNode.InnerText
                            GSTUQCSetupFormalNameArray.Add(GSTUQCSetupFormalNameData)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim GSTREPUOMlist As XmlNodeList = SingleNode1.SelectNodes("GSTREPUOM")
                    Dim GSTREPUOMNode As XmlNode
                    Dim GSTREPUOMData As String = Nothing
                    Dim GSTREPUOMArray As New ArrayList()
                    For Each GSTREPUOMNode In GSTREPUOMlist
                        Try
                            GSTREPUOMData = GSTREPUOMNode.InnerText
                            GSTREPUOMArray.Add(GSTREPUOMData)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The three lists are paired by position, and the row count follows the
                    ' formal-name list. With 3 formal names but 2 symbols, row 3 asks for symbol
                    ' index 2, which throws ArgumentOutOfRangeException, so that cell stays blank.
                    ' Symbols beyond the third are never shown.
                    For i As Integer = 0 To GSTUQCSetupFormalNamelist.Count - 1
                        Dgv_GSTUQC.Rows.Add()

                        Try
                            ' RowCount - 1 addresses the last row of the grid, which is where each
                            ' new row's values are written.
                            Dgv_GSTUQC.Rows(Dgv_GSTUQC.RowCount - 1).Cells(0).Value = GSTUQCSetupSymbolArray(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTUQC.Rows(Dgv_GSTUQC.RowCount - 1).Cells(1).Value = GSTUQCSetupFormalNameArray(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_GSTUQC.Rows(Dgv_GSTUQC.RowCount - 1).Cells(2).Value = GSTREPUOMArray(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next
                ' GFName is set only after parsing succeeds, and both sheet-naming branches below
                ' read it.
                GFName = "GSTUQC_Details_All"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim SheetName As String
            SheetName = Nothing
            ' An empty grid still gets its own sheet, holding a single bold "No Record Found"
            ' cell.
            If Dgv_GSTUQC.RowCount = 0 Then
                ' The second argument of Worksheets.Add is After, so the new sheet is placed right
                ' after the current active sheet and becomes the active one.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Edit As String = GFName
                Try
                    ' If the rename fails, for example because the name is already in use, the
                    ' sheet keeps its default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & Edit
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.[Select]()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Edit As String = GFName
                Try
                    ' If this name is rejected, the catch appends Now.Millisecond (0 to 999) for a
                    ' second attempt. A failure there is not caught locally and ends the run
                    ' through the outer handler.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ListOfSheetNames(Edit)
                Catch ex As Exception
                    Dim no_of_sheet As String
                    no_of_sheet = ListOfSheetNames(Edit)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & no_of_sheet & Now.Millisecond
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim j As Integer
                ' Row 1 takes the grid's column headers; worksheet columns are 1-based, hence j +
                ' 1.
                For j = 0 To Dgv_GSTUQC.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = Dgv_GSTUQC.Columns(j).HeaderText.ToString()
                Next
                Dim getExlWBk As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missValue As Object = System.Reflection.Missing.Value
                Dim exlRange As Object
                exlRange = getExlWBk.Range("A1", missValue)
                exlRange.EntireRow.Font.Bold = True
                ' Header text is excluded from the copied content because row 1 already holds it.
                ' SelectAll followed by GetClipboardContent yields the tab-separated text of every
                ' cell.
                Dgv_GSTUQC.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_GSTUQC.SelectAll()
                Dim dataObj As DataObject = Dgv_GSTUQC.GetClipboardContent()
                Dim s As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                ' The target starts at A2 and ends on row RowCount + 1; with 10 grid rows the
                ' paste fills rows 2 to 11. Paste writes into this selection.
                getExlWBk.Range("A2:" + ConvertToLetter(Dgv_GSTUQC.ColumnCount) & (Dgv_GSTUQC.RowCount + 1), missValue).Select()
                getExlWBk.Paste()
                ' The clipboard is emptied after the paste, so whatever the user had copied before
                ' is gone.
                Clipboard.Clear()
                exlRange = Nothing
                releaseObject1(getExlWBk)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps row 1, the header, fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Any column that autofit made wider than 80 is capped at 80, with text wrapping
                ' so its contents stay visible.
                For c As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.select
                    If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).select
                Next
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            ' The progress display closes here on the normal path; the lines below only tidy the
            ' sheet.
            EndProgressBar()
            Try
                ' Removes the fallback file written by GetNewXMLFile, so a later parse failure
                ' does not find a stale copy.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Applying AutoFilter from A1 covers the contiguous block around it, which is the
                ' header plus the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' Checks whether cells A2 to E2 are all empty. If so, the whole sheet is cleared
                ' and replaced with a "No Records Found" note, so a sheet holding only headers is
                ' not left behind.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any uncaught failure in building the sheet ends here, and screen updating and alerts
            ' are switched back on.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
    End Sub
End Class
