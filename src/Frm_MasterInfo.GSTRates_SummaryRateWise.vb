' Pulls the GST rate setup, summarised rate-wise, as XML over the connection opened by
' Response_TallyRequest, reshapes the reply text and lists it in a new worksheet of the active
' workbook. The one method puts a request envelope in the shared RequestXML, takes the reply, and
' renames tags with a chain of regex replacements so that both kinds of rate record end up under
' GSTRATENAME. It then parses the text with XmlDocument, gathers each field into its own list in
' document order, and zips the lists by position into rows of Dgv_GSTRates. The grid reaches the
' sheet through the clipboard and is then formatted; an empty grid gives a "No Record Found" sheet
' instead.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as one pass with no parameters. State flows through form members (Dgv_GSTRates,
    ''' RequestXML, GFName) and the Excel application, so the grid must be emptied first, and the
    ''' sheet is built only after the grid is filled.
    ''' </summary>
    Public Sub GSTRates_SummaryRateWise()

        'Get Requird Details of Items
        Try
            ' Unbinding comes before Rows.Clear, because a DataGridView refuses to clear rows
            ' while it has a DataSource. Each step is wrapped on its own so that a failure in one
            ' still lets the other run.
            Dgv_GSTRates.DataSource = Nothing
        Catch ex As Exception

        End Try

        Try
            Dgv_GSTRates.Rows.Clear()
        Catch ex As Exception

        End Try
        ' Turning off screen updating hides the many Select calls below, and turning off alerts
        ' suppresses Excel prompts. Only the catch blocks near the query and at the end of the
        ' method set these back.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ' Every exit from here on (early Exit Sub, the catch blocks and the normal end) calls
            ' EndProgressBar to close this window.
            PRISAREX_PF.processThread.Show("Extracting GST Rates, Summary in Rate-wise...Please Wait")

            Dim _Query As String = Nothing
            ' RequestXML is cleared and rebuilt before Response_TallyRequest is called. _Query, by
            ' contrast, holds only what that call returns.
            RequestXML = Nothing

            Try
                ' Export request for the "GST Rate Setup" report in XML format. The TDL block
                ' modifies the report to set IsGSTRateWise to Yes and ExplodeFlag to No before the
                ' export.
                RequestXML = "<ENVELOPE>" & _
           "<HEADER>" & _
           "<VERSION>1</VERSION>" & _
           "<TALLYREQUEST>Export</TALLYREQUEST>" & _
           "<TYPE>Data</TYPE>" & _
           "<ID>GST Rate Setup</ID>" & _
           "</HEADER>" & _
           "<BODY>" & _
           "<DESC>" & _
            "<STATICVARIABLES>" & _
           "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
           "</STATICVARIABLES>" & _
          "<TDL>" & _
          "<TDLMESSAGE>" & _
          "<REPORT NAME=""GST Rate Setup"" ISMODIFY=""Yes"">" & _
            "<ADD> SET: IsGSTRateWise :""Yes""</ADD>" & _
            "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
          "</REPORT>" & _
              "</TDLMESSAGE>" & _
        "</TDL>" & _
      "</DESC>" & _
          "</BODY>" & _
          "</ENVELOPE>"

                _Query = Nothing
                _Query = Response_TallyRequest()

                Try
                    ' Drops every "?" from the reply. If the reply is Nothing, Replace throws, the
                    ' error is swallowed and _Query stays Nothing, and the check further down then
                    ' ends the method.
                    _Query = _Query.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' HttpReplace takes no argument and its result is not assigned, so it cannot
                    ' change the local _Query.
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Try
                Dim input As String = _Query
                ' The order of the next three replacements matters. The group-count placeholder is
                ' keyed on the closing GSTMASTERSTKGRPDISPLAY tag, so it must run before that tag
                ' is renamed. For example, "<GSTMASTERSTKGRPDISPLAY>X</GSTMASTERSTKGRPDISPLAY>"
                ' becomes
                ' "<GSTRATENAME>X</GSTRATENAME><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>".
                Dim pattern As New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                Dim replacement As String = "</GSTMASTERSTKGRPDISPLAY><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>"

                Dim result As String = pattern.Replace(input, replacement)
                _Query = result
            Catch ex As Exception

            End Try

            Try
                Dim input As String = _Query
                ' After this step and the next, group records share the GSTRATENAME tag with
                ' item-rate records, so a single SelectNodes below reads both.
                Dim pattern As New Regex("<GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                Dim replacement As String = "<GSTRATENAME>"

                Dim result As String = pattern.Replace(input, replacement)
                _Query = result
            Catch ex As Exception

            End Try

            Try
                Dim input As String = _Query
                Dim pattern As New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                Dim replacement As String = "</GSTRATENAME>"

                Dim result As String = pattern.Replace(input, replacement)
                _Query = result
            Catch ex As Exception

            End Try

            Try
                Dim input As String = _Query
                ' Adds empty elements for seven fields after every closing GSTITEMOFRATECOUNT tag
                ' present in the text at this moment. The empty GSTITEMOFRATECOUNT pairs added by
                ' the following step do not exist yet, so they are not matched here. Each empty
                ' element later yields an empty-string entry in its field list.
                Dim pattern As New Regex("</GSTITEMOFRATECOUNT>", RegexOptions.Compiled)
                Dim replacement As String = "</GSTITEMOFRATECOUNT><GSTAPPLFROM></GSTAPPLFROM><GSTHSNCODE></GSTHSNCODE><GSTTAXTYPE></GSTTAXTYPE><IGSTRATE></IGSTRATE><CGSTRATE></CGSTRATE><SGSTRATE></SGSTRATE><GSTADDITIONALCESS></GSTADDITIONALCESS>"

                Dim result As String = pattern.Replace(input, replacement)
                _Query = result
            Catch ex As Exception

            End Try

            Try
                Dim input As String = _Query
                ' Same pattern as the group records: a count placeholder is inserted after the
                ' closing GSTMASTERITEMSRATE tag, and both tags are then renamed. For example,
                ' "<GSTMASTERITEMSRATE>X</GSTMASTERITEMSRATE>" becomes
                ' "<GSTRATENAME>X</GSTRATENAME><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>".
                Dim pattern As New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                Dim replacement As String = "</GSTMASTERITEMSRATE><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>"

                Dim result As String = pattern.Replace(input, replacement)
                _Query = result
            Catch ex As Exception

            End Try

            Try
                Dim input As String = _Query
                Dim pattern As New Regex("<GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                Dim replacement As String = "<GSTRATENAME>"

                Dim result As String = pattern.Replace(input, replacement)
                _Query = result
            Catch ex As Exception

            End Try

            Try
                Dim input As String = _Query
                Dim pattern As New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                Dim replacement As String = "</GSTRATENAME>"

                Dim result As String = pattern.Replace(input, replacement)
                _Query = result
            Catch ex As Exception

            End Try

            ' In VB, comparing a string with "=" to Nothing is also true for "", so both a missing
            ' reply and an empty reply end here. No sheet is created in that case.
            If _Query = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = _Query
                ' Strips encoded CR/LF and quote entities, not just converts them. For example,
                ' "A&#13;&#10;B" becomes "AB" and "&quot;X&quot;" becomes "X".
                Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replacement As String = ""

                Dim result As String = pattern.Replace(input, replacement)
                _Query = result
            Catch ex As Exception

            End Try

            Try
                'Character 005 in Star Configuration Creates Problem in Opening the File Hence Romoved
                _Query = _Query.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim _XmlDoc As New XmlDocument()
                ' With no resolver, parsing fetches no external DTDs or entities.
                _XmlDoc.XmlResolver = Nothing
                Try
                    _XmlDoc.Load(New StringReader(_Query))
                Catch ex As Exception
                    ' If the text does not parse, GetNewXMLFile is given the text and the method
                    ' then loads test_Db.XML from the PRISAREX\T_CAAT folder. That file is deleted
                    ' near the end of the method whether or not this branch ran.
                    GetNewXMLFile(_Query)
                    _XmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try

                ' The absolute path matches only when the document element is ENVELOPE. Any other
                ' root leaves the loop body unrun, the grid stays empty, and the "No Record Found"
                ' branch is taken.
                Dim Root As XmlNodeList = _XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each Node As XmlNode In Root
                    'Group List Related Elements
                    Dim S_RateName As XmlNodeList = Node.SelectNodes("GSTRATENAME")
                    ' Each field is read into its own ArrayList in document order. Nothing ties an
                    ' entry to its record except its position, so row i later takes entry i from
                    ' every list.
                    Dim S_RateNameValue As String = Nothing
                    Dim I_RateName_NameList As New ArrayList
                    For Each S_RateNameData As XmlNode In S_RateName
                        Try
                            S_RateNameValue = S_RateNameData.InnerText
                            I_RateName_NameList.Add(S_RateNameValue)
                        Catch ex As Exception

                        End Try
                    Next


                    'Group List Related Elements
                    Dim S_RateCountValue As String = Nothing
                    Dim S_ItemRateCountValue As String = Nothing
                    Dim I_RateCountValueList As New ArrayList
                    Dim I_ItemRateCountValueList As New ArrayList
                    Try
                        ' Only GSTITEMOFRATECOUNT is read. The GSTITEMOFGRPRATECOUNT placeholders
                        ' added for group records are never selected.
                        Dim S_RateCount As XmlNodeList = Node.SelectNodes("GSTITEMOFRATECOUNT")
                        For Each S_RateCountData As XmlNode In S_RateCount
                            Try
                                S_RateCountValue = S_RateCountData.InnerText
                                I_ItemRateCountValueList.Add(S_RateCountValue)
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try


                    Dim S_ApplFrom As XmlNodeList = Node.SelectNodes("GSTAPPLFROM")
                    Dim S_ApplFromValue As String = Nothing
                    Dim I_ApplFromValueList As New ArrayList
                    For Each S_ApplFromData As XmlNode In S_ApplFrom
                        Try
                            S_ApplFromValue = S_ApplFromData.InnerText
                            I_ApplFromValueList.Add(S_ApplFromValue)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim S_HSNCode As XmlNodeList = Node.SelectNodes("GSTHSNCODE")
                    Dim S_HSNCodeValue As String = Nothing
                    Dim I_HSNCodeValueList As New ArrayList
                    For Each S_HSNCodeData As XmlNode In S_HSNCode
                        Try
                            S_HSNCodeValue = S_HSNCodeData.InnerText
                            I_HSNCodeValueList.Add(S_HSNCodeValue)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim S_TaxType As XmlNodeList = Node.SelectNodes("GSTTAXTYPE")
                    Dim S_TaxTypeValue As String = Nothing
                    Dim I_TaxTypeValueList As New ArrayList
                    For Each S_TaxTypeData As XmlNode In S_TaxType
                        Try
                            S_TaxTypeValue = S_TaxTypeData.InnerText
                            I_TaxTypeValueList.Add(S_TaxTypeValue)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim S_IGSTRate As XmlNodeList = Node.SelectNodes("IGSTRATE")
                    Dim S_IGSTRateValue As String = Nothing
                    Dim I_IGSTRateValueList As New ArrayList
                    For Each S_IGSTRateData As XmlNode In S_IGSTRate
                        Try
                            S_IGSTRateValue = S_IGSTRateData.InnerText
                            I_IGSTRateValueList.Add(S_IGSTRateValue)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim S_CGSTRate As XmlNodeList = Node.SelectNodes("CGSTRATE")
                    Dim S_CGSTRateValue As String = Nothing
                    Dim I_CGSTRateValueList As New ArrayList
                    For Each S_CGSTRateData As XmlNode In S_CGSTRate
                        Try
                            S_CGSTRateValue = S_CGSTRateData.InnerText
                            I_CGSTRateValueList.Add(S_CGSTRateValue)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim S_SGSTRate As XmlNodeList = Node.SelectNodes("SGSTRATE")
                    Dim S_SGSTRateValue As String = Nothing
                    Dim I_SGSTRateValueList As New ArrayList
                    For Each S_SGSTRateData As XmlNode In S_SGSTRate
                        Try
                            S_SGSTRateValue = S_SGSTRateData.InnerText
                            I_SGSTRateValueList.Add(S_SGSTRateValue)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim S_AddCess As XmlNodeList = Node.SelectNodes("GSTADDITIONALCESS")
                    Dim S_AddCessValue As String = Nothing
                    Dim I_AddCessValueList As New ArrayList
                    For Each S_AddCessData As XmlNode In S_AddCess
                        Try
                            S_AddCessValue = S_AddCessData.InnerText
                            I_AddCessValueList.Add(S_AddCessValue)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The row count comes from the number of GSTRATENAME nodes. When a field list
                    ' has fewer entries, the index throws, the error is swallowed and that cell
                    ' stays blank. For example, 3 rate names and 2 HSN entries give a third row
                    ' with an empty column 3.
                    For i As Integer = 0 To S_RateName.Count - 1
                        'Insert Void Row
                        Dgv_GSTRates.Rows.Add()
                        Try
                            ' Columns hold, in order: 0 rate name, 1 item count, 2
                            ' applicable-from, 3 HSN code, 4 tax type, 5 IGST, 6 CGST, 7 SGST, 8
                            ' additional cess. The alignment steps further down rely on this order
                            ' (column C, and columns F to I).
                            Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(0).Value = I_RateName_NameList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(1).Value = I_ItemRateCountValueList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(2).Value = I_ApplFromValueList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(3).Value = I_HSNCodeValueList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(4).Value = I_TaxTypeValueList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(5).Value = I_IGSTRateValueList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(6).Value = I_CGSTRateValueList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(7).Value = I_SGSTRateValueList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_GSTRates.Rows(Dgv_GSTRates.RowCount - 1).Cells(8).Value = I_AddCessValueList(i)
                        Catch ex As Exception

                        End Try

                    Next

                Next


                ' GFName becomes the base of the new sheet name in both branches below.
                GFName = "GSTRate_SummaryRatewise"

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim sPath As String = Nothing

            If Dgv_GSTRates.RowCount = 0 Then

                ' Worksheets.Add with Before omitted and After set to the active sheet inserts the
                ' new sheet just after it. The new sheet becomes the active one, and every later
                ' ActiveSheet call refers to it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sheetName = GFName
                Try
                    ' The name is "Mst_" plus GFName. If renaming fails, for example because a
                    ' sheet of that name already exists, the error is ignored and Excel's default
                    ' name remains.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & sheetName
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

                Dim sheetName = GFName
                Try
                    Dim result As String = ListOfSheetNames(sheetName)
                    ' This branch passes GFName through ListOfSheetNames before adding the "Mst_"
                    ' prefix, unlike the empty branch.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & result
                Catch

                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                For ColNo As Integer = 0 To Dgv_GSTRates.Columns.Count - 1
                    ' The header row comes from the grid's HeaderText values, one per column
                    ' starting at A1. This is why the clipboard copy below excludes headers.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (ColNo + 1)) = Dgv_GSTRates.Columns(ColNo).HeaderText.ToString()
                Next
                Dim objSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim Missing As Object = System.Reflection.Missing.Value
                With objSheet
                    With .Range("A1", Missing)
                        .EntireRow.Font.Bold = True
                    End With
                End With

                ' The grid is selected, copied as tab-separated Unicode text and pasted. This
                ' replaces whatever the user had on the clipboard, and the clipboard is cleared
                ' after the paste.
                Dgv_GSTRates.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_GSTRates.SelectAll()
                Dim result_CLipboard As String = TryCast(Dgv_GSTRates.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(DirectCast(result_CLipboard, String), TextDataFormat.UnicodeText)

                With objSheet
                    ' The target starts at A2 under the header and ends at row RowCount+1. For
                    ' example, 5 grid rows fill sheet rows 2 to 6 across as many columns as the
                    ' grid has.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_GSTRates.ColumnCount) & (Dgv_GSTRates.RowCount + 1), Missing).Select()
                    .Paste()

                End With

                Clipboard.Clear()
                releaseObject1(objSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                'Freeze Panes
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' With row 2 selected, freezing panes keeps row 1 (the headers) in view while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                'Wrap Text 
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' After autofit, any column wider than 80 is capped at 80 and its text wrapped.
                ' Narrower columns keep their autofit width.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth() > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next
            End If


            ' The formatting from here on runs for both branches, so on a "No Record Found" sheet
            ' it acts on an almost empty sheet. Each block is wrapped so one failure does not stop
            ' the rest.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:I2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' The header row is centred last, so that the whole-column alignments above do not
                ' leave row 1 left- or right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            EndProgressBar()

            Try
                ' Removes the fallback XML file if it exists, even when the direct parse
                ' succeeded.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the contiguous block around it, which here is the
                ' header row plus the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' These run only after the sheet is fully built and formatted. Failure of either
                ' is ignored, and the method still finishes by selecting A1.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Exit Sub
        Catch ex As Exception
            ' Any error not caught by an inner block ends here: the progress window is closed, the
            ' message is shown, and screen updating and alerts are both turned back on.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try

    End Sub

End Class
