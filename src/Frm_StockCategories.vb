' Turns the rows of the active worksheet into an XML import envelope of stock category masters,
' then either writes it to a timestamped file or passes it to a push routine for the import
' server. The sheet must carry "Stock Category Name" in A1, with one category per row below it.
' The OK button runs the create path after checking for an empty sheet, a missing folder and the
' shipped sample rows, while PerformFunction runs the create or the alter path as ActionType
' chooses. Both builders escape & and " in the sheet before reading cells and undo that on their
' exit paths, and Excel's ScreenUpdating and DisplayAlerts are switched off for the work and
' restored according to the all flag.
Imports Microsoft.Office.Interop
Public Class Frm_StockCategories
    ''' <summary>
    ''' Set to True when a push fails or the server cannot be reached.
    ''' </summary>
    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' True only when the run comes through PerformFunction. It makes results show in
    ''' Frm_MessageBox rather than a plain MessageBox, and it leaves ScreenUpdating and
    ''' DisplayAlerts off after the run.
    ''' </summary>
    Dim all As Boolean = False
    ''' <summary>
    ''' Forces the file output branch even when the XML option button is not checked, so a caller
    ''' can ask for a file without touching the form.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder for the XML file. The browse button sets it, or a caller can set it before calling
    ''' PerformFunction.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet to import, captured first because CheckIfSampleDataImport selects every
    ''' sheet in turn and leaves a different one active.
    ''' </summary>
    Dim actWorksheet As String = Nothing
    Public fileNAme As String = Nothing
    ''' <summary>
    ''' Expected to be "Import" or "Update". Any other value, including Nothing, makes
    ''' PerformFunction do nothing.
    ''' </summary>
    Public ActionType As String = Nothing
    ''' <summary>
    ''' Entry point for callers that skip the dialog: it records the active sheet, sets all, and
    ''' runs the matching builder. It skips the empty-sheet and sample-data checks, and any
    ''' exception is swallowed.
    ''' </summary>
    Public Sub PerformFunction()
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            all = True
            If ActionType = "Import" Then
                Import_stock_Categories()
            ElseIf ActionType = "Update" Then
                update_stock_Categories()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reports whether the active sheet has the expected header in A1. The comparison is exact, so
    ''' any other casing or extra spaces give False.
    ''' </summary>
    Public Function ValidateIfContainsStockCategories() As Boolean
        ValidateIfContainsStockCategories = False
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Stock Category Name" Then
            ValidateIfContainsStockCategories = True
        End If
        Return ValidateIfContainsStockCategories
    End Function
    ''' <summary>
    ''' Sends the envelope as a UTF-8 POST body, reads the whole reply as text, and builds a summary
    ''' of the nonzero counters in the reply's first table. For example, a reply with Created 3 and
    ''' Altered 0 yields "Created :3". Any exception on the way, from connecting through parsing the
    ''' reply, lands in the outer Catch, which shows the connection message.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)
        Dim request As Net.WebRequest = Nothing
        Dim strXml As String = ""
        strXml = XMLData
        request = Net.WebRequest.Create("http://localhost:9000")
        CType(request, Net.HttpWebRequest).UserAgent = ".NET Framework Example Client"
        request.Method = "POST"
        Dim postData As String = strXml
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
        request.ContentType = "application/strXml-www-form-urlencoded"
        ' ContentLength must equal the encoded byte count, not the character count, so that
        ' multi-byte characters are measured correctly.
        request.ContentLength = byteArray.Length
        Try
            Dim dataStream As IO.Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()
            Dim response As Net.WebResponse = request.GetResponse()
            Dim status As String = CType(response, Net.HttpWebResponse).StatusDescription.ToString()
            dataStream = response.GetResponseStream()
            Dim reader As New IO.StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd().ToString()

            Dim errstr As Integer = 0
            ' InStrRev returns 0 when the text is absent. Success needs no LINEERROR tag and an
            ' ERRORS count of 0 in the server's reply.
            errstr = InStrRev(responseFromServer, "<LINEERROR>")

            Dim XMLSTR As String = Nothing
            Dim chk As Boolean
            Dim MsgStr As String = Nothing
            MsgStr = ""
            Dim tableDt As New DataTable
            XMLSTR = responseFromServer
            ' Matches an error count whose first digit is 1 to 9. "<ERRORS>12" counts as a
            ' failure, while "<ERRORS>0" does not.
            chk = System.Text.RegularExpressions.Regex.IsMatch(XMLSTR, "<ERRORS>[1-9]")
            If errstr = 0 And chk = False Then
                Dim export As New DataSet
                ' The reply text is read as XML into a DataSet. Counter elements become columns of
                ' the first table, so each dr("...") lookup depends on the server returning that
                ' element.
                export.ReadXml(New IO.StringReader(responseFromServer))
                tableDt = export.Tables(0)
                For Each dr As DataRow In tableDt.Rows
                    If dr("Created").ToString <> "0" Then
                        MsgStr += "Created :" + dr("Created").ToString + vbNewLine
                    End If
                    If dr("Altered").ToString <> "0" Then
                        MsgStr += "Altered :" + dr("Altered").ToString + vbNewLine
                    End If
                    If dr("Combined").ToString <> "0" Then
                        MsgStr += "Combined :" + dr("Combined").ToString + vbNewLine
                    End If
                    If dr("Ignored").ToString <> "0" Then
                        MsgStr += "Ignored :" + dr("Ignored").ToString + vbNewLine
                    End If
                    If dr("Deleted").ToString <> "0" Then
                        MsgStr += "Deleted :" + dr("Deleted").ToString + vbNewLine
                    End If
                Next
                reader.Close()
                dataStream.Close()
                response.Close()
                byteArray = Nothing
                status = Nothing
                responseFromServer = Nothing
                status = Nothing
                dataStream = Nothing
                ' The progress display is ended before any message box appears, so that the box is
                ' not covered.
                EndPrb()
                Try
                    ' Brings the Excel window forward, then the form, so the result box opens in
                    ' front. Failures to activate are ignored.
                    AppActivate("Microsoft excel")
                Catch bdex As Exception
                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch dff As Exception

                End Try
                ' Batch runs use the add-in's own message form. Single runs use a standard
                ' information box.
                If all = True Then
                    Dim msg As New Frm_MessageBox
                    msg.Text = "Stock Categories"
                    msg.lbl_Message.Text = MsgStr
                    msg.ShowDialog()

                Else
                    Try
                        AppActivate("Microsoft excel")
                    Catch bdex As Exception
                    End Try
                    MessageBox.Show(MsgStr, "Stock Categories", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                Dim export As New DataSet
                export.ReadXml(New IO.StringReader(responseFromServer))
                tableDt = export.Tables(0)
                ' Same counters as the success branch, plus each row's LINEERROR text, so the
                ' failure message lists what was done and what went wrong.
                For Each dr As DataRow In tableDt.Rows
                    If dr("Created").ToString <> "0" Then
                        MsgStr += "Created :" + dr("Created").ToString + vbNewLine
                    End If
                    If dr("Altered").ToString <> "0" Then
                        MsgStr += "Altered :" + dr("Altered").ToString + vbNewLine
                    End If
                    If dr("Combined").ToString <> "0" Then
                        MsgStr += "Combined :" + dr("Combined").ToString + vbNewLine
                    End If
                    If dr("Ignored").ToString <> "0" Then
                        MsgStr += "Ignored :" + dr("Ignored").ToString + vbNewLine
                    End If
                    If dr("Deleted").ToString <> "0" Then
                        MsgStr += "Deleted :" + dr("Deleted").ToString + vbNewLine
                    End If
                    If dr("LINEERROR").ToString <> "" Then
                        MsgStr += "Error :" + dr("LINEERROR").ToString + vbNewLine
                    End If
                Next
                EndPrb()
                Try
                    AppActivate("Microsoft excel")
                Catch bdex As Exception
                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch dff As Exception

                End Try
                exitStatus = True
                MessageBox.Show("Failed to POST," + MsgStr + "", "Stock Categories", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch Ex As Exception
            EndPrb()
            exitStatus = True
            MessageBox.Show("Unable to connect to the tally server", "Stock Categories", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Escapes the special characters in the sheet's used range, in place, before the cells are
    ''' read into the XML.
    ''' </summary>
    Protected Sub change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Replace acts on the current Selection, so the used range is selected first to limit the
        ' edit to the sheet's data.
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' Cell values are later joined into XML attributes and text without escaping, so & and "
        ' are escaped in the sheet itself first. The & pass must run before the " pass, or the &
        ' inside each new &quot; would be escaped again to &amp;quot;.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub
    'Special Character Display Change
    Protected Sub undo_change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' Reverses change_symbol in the opposite order, so a cell that held "A & B" reads "A & B"
        ' again. Every path that ran change_symbol must reach this, or the escaped text stays in
        ' the workbook.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' The OK button always runs the create path. Updating is reached only through PerformFunction.
    ''' A rejected check returns early with the sheet untouched.
    ''' </summary>
    Private Sub btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ok.Click
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' ValidateWorksheetIsNotEmpty reports its result through workSheetNotEmpty, which is
            ' read on the next line, so the call must come first.
            ValidateWorksheetIsNotEmpty()
            If workSheetNotEmpty = False Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' File output needs a folder, since the file path is built from savePAth.
            If rb_XML.Checked = True And txt_FolderPath.Text = "" Then
                MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' If the sheet still holds the shipped sample rows, the user must confirm. Declining
            ' restores the Excel switches and closes the form without importing.
            If CheckIfSampleDataImport() = True Then
                Try
                    AppActivate("Microsoft excel")
                Catch bdex As Exception
                End Try
                If MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.Yes Then
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            End If
            StartPrB()
            ' Only the current-worksheet option triggers the import. With it unchecked, OK only
            ' starts the progress display.
            If rb_CurrentWorksheet.Checked Then Import_stock_Categories()
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Visits every sheet whose A1 holds the header, looks at rows 2 and 3, and counts rows where
    ''' column A is "Accessories" or "Consumables" and column B contains "Primary". The data counts
    ''' as sample only when the total is exactly 2. One such sheet gives 2, while two such sheets
    ''' give 4 and therefore return False. On an error, the Catch shows a message and the result
    ''' stays at its initial False.
    ''' </summary>
    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            CheckIfSampleDataImport = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim col1 As String = Nothing
            Dim col2 As String = Nothing
            Dim icol1 As Integer = 1
            Dim isSample As Integer = 0
            icol1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For i = 1 To icol1
                ' Selecting each sheet changes which sheet is active. That is why callers save the
                ' target sheet name beforehand and reactivate it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Stock Category Name" Then
                    For rcount As Integer = 2 To 3
                        ' An empty cell has no Value and reads as "", which matches no sample row.
                        col1 = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rcount).Value)
                        col2 = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Range("B" & rcount).Value)
                        If col1 = "Accessories" And col2.Contains("Primary") Then
                            isSample = isSample + 1
                        ElseIf col1 = "Consumables" And col2.Contains("Primary") Then
                            isSample = isSample + 1
                        End If
                    Next
                End If
            Next
            If isSample = 2 Then
                CheckIfSampleDataImport = True
            End If
            Return CheckIfSampleDataImport
        Catch ex As Exception
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Could not identify column name in the template.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function
    ''' <summary>
    ''' Restores the Excel switches that the checks may have turned off, then closes the form
    ''' without importing.
    ''' </summary>
    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Creates one stock category per data row. Column A is the name, B the parent, and C an alias
    ''' added as a second NAME. Column D is also read but is not used in the XML.
    ''' </summary>
    Protected Sub Import_stock_Categories()

        Try
            ' Reactivates the sheet saved in actWorksheet, because the sample check may have left
            ' another sheet active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()

            Dim DbColumn1 As String
            Dim DbColumn2 As String
            Dim DbColumn3 As String
            Dim xmlstring As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim CompColumn1 As String
            Dim count As Double
            Dim Lastcount As Integer = 1
            ' Rows.Count counts the rows of the used range. With the header in A1, the used range
            ' starts at row 1, so this equals the last data row.
            Lastcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count ' get the last count 

            If Lastcount = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If

            xmlstring += "<ENVELOPE>" + vbNewLine
            xmlstring += "<HEADER>" + vbNewLine
            xmlstring += "<TALLYREQUEST>Import Data</TALLYREQUEST>" + vbNewLine
            xmlstring += "</HEADER>" + vbNewLine
            xmlstring += "<BODY>" + vbNewLine
            xmlstring += "<IMPORTDATA>" + vbNewLine
            xmlstring += "<REQUESTDESC>" + vbNewLine
            xmlstring += "<REPORTNAME>All Masters</REPORTNAME>" + vbNewLine
            xmlstring += "</REQUESTDESC>" + vbNewLine
            xmlstring += "<REQUESTDATA>" + vbNewLine
            ' From here on the sheet holds escaped text, so every exit below must call
            ' undo_change_symbol.
            Call change_symbol() ' change the special symbol in entered record
            count = 1
            Dim intCount As New List(Of Long)
            Dim icounter As Long = 1
            Dim ichanged As Long = 1
            count = 1

            ' count starts at 1 and is raised before each read, so row 1, the header, is skipped.
            ' For example, Lastcount 4 reads rows 2, 3 and 4, and Lastcount 1 builds an envelope
            ' with no categories.
            While count < Lastcount
                count = count + 1
                DbColumn1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 1).Value
                DbColumn2 = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 2).Value
                ' A parent cell containing "Primary", such as the sample "Primary", is sent as an
                ' empty PARENT so the category is placed at the top level. Column B must hold text
                ' in every data row, otherwise Contains throws and the run ends in the Catch
                ' below.
                If DbColumn2.Contains("Primary") Then
                    DbColumn2 = ""
                End If
                DbColumn3 = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 3).Value
                CompColumn1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 4).Value

                xmlstring += "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" + vbNewLine
                ' The cell text goes into the attribute as it stands. This works only because
                ' change_symbol has already turned " into &quot; and & into &amp;.
                xmlstring += "<STOCKCATEGORY NAME=""" + DbColumn1 + """ RESERVEDNAME="""">" + vbNewLine

                If DbColumn2 = "" Then
                    xmlstring += "<PARENT/>" + vbNewLine
                Else
                    xmlstring += "<PARENT>" + DbColumn2 + "</PARENT>" + vbNewLine
                End If

                xmlstring += "<LANGUAGENAME.LIST>" + vbNewLine
                xmlstring += "<NAME.LIST TYPE=""String"">" + vbNewLine
                xmlstring += "<NAME>" + DbColumn1 + "</NAME>" + vbNewLine

                ' The alias NAME is written only when column C holds text. A name with no alias
                ' has a single NAME entry.
                If DbColumn3 <> "" Then
                    xmlstring += "<NAME>" + DbColumn3 + "</NAME>" + vbNewLine
                End If

                xmlstring += "</NAME.LIST>" + vbNewLine

                xmlstring += "<LANGUAGEID>1033</LANGUAGEID>" + vbNewLine

                xmlstring += "</LANGUAGENAME.LIST>" + vbNewLine

                xmlstring += "</STOCKCATEGORY>" + vbNewLine
                xmlstring += "</TALLYMESSAGE>" + vbNewLine

            End While

            xmlstring += "</REQUESTDATA>" + vbNewLine
            xmlstring += "</IMPORTDATA>" + vbNewLine
            xmlstring += "</BODY>" + vbNewLine
            xmlstring += "</ENVELOPE>"

            ' The file name carries the time down to the second, formatted as day, month
            ' abbreviation, year, hour, minute and second. A second run within the same second
            ' finds the file already there and stops.
            If rb_XML.Checked = True Or AsXMlData = True Then
                Dim filePath As String = savePAth + "\StockCategories_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If IO.File.Exists(filePath) = False Then
                    IO.File.WriteAllText(filePath, xmlstring)
                    EndPrb()

                    If all = True Then
                        Dim msg As New Frm_MessageBox
                        msg.Text = "Stock Categories"
                        msg.lbl_Message.Text = "Stock Categories are converted to xml format"
                        msg.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Stock Categories are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    undo_change_symbol()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    ' Mirrors the end-of-run rule below: single runs turn the switches back on,
                    ' and batch runs leave them off.
                    Globals.ThisAddIn.Application.ScreenUpdating = Not all
                    Globals.ThisAddIn.Application.DisplayAlerts = Not all
                    Return
                End If
            ElseIf rb_TAlly.Checked = True Then
                ' Hands the finished envelope, the title for messages and the batch flag to the
                ' shared push routine. When neither output option is chosen, nothing is sent or
                ' written.
                Call TallyPushData_Masters(xmlstring, "Stock Categories", all)
            End If
            ' Runs after both output branches, so the sheet shows its original characters again
            ' before the form closes.
            undo_change_symbol()
            'Select A1 and turn on screen update for each imported worksheet
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()

        Catch ex As Exception
            EndPrb()
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Alters existing categories. Column A is the current name, used as the key in the NAME
    ''' attribute with ACTION Alter. B is the new name, C the parent, and D an alias. Column E is
    ''' also read but is not used in the XML.
    ''' </summary>
    Protected Sub update_stock_Categories()

        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()

            Dim DbColumn1 As String
            Dim DbColumn2 As String
            Dim DbColumn3 As String
            Dim xmlstring As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim CompColumn1 As String
            Dim CompColumn2 As String
            Dim count As Double
            Dim Lastcount As Integer = 1
            Lastcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count ' get the last count 

            If Lastcount = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If

            xmlstring += "<ENVELOPE>" + vbNewLine
            xmlstring += "<HEADER>" + vbNewLine
            xmlstring += "<TALLYREQUEST>Import Data</TALLYREQUEST>" + vbNewLine
            xmlstring += "</HEADER>" + vbNewLine
            xmlstring += "<BODY>" + vbNewLine
            xmlstring += "<IMPORTDATA>" + vbNewLine
            xmlstring += "<REQUESTDESC>" + vbNewLine
            xmlstring += "<REPORTNAME>All Masters</REPORTNAME>" + vbNewLine
            xmlstring += "</REQUESTDESC>" + vbNewLine
            xmlstring += "<REQUESTDATA>" + vbNewLine
            Call change_symbol() ' change the special symbol in entered record
            count = 1
            Dim intCount As New List(Of Long)
            Dim icounter As Long = 1
            Dim ichanged As Long = 1
            count = 1

            ' Uses the same row walk as the create path: rows 2 through the last used row, with
            ' the header skipped.
            While count < Lastcount
                count = count + 1
                DbColumn2 = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 2).Value
                DbColumn1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 1).Value
                DbColumn3 = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 3).Value
                ' As in the create path, a parent containing "Primary" becomes an empty PARENT.
                ' Here the parent is in column C, and the same rule that the cell must hold text
                ' applies.
                If DbColumn3.Contains("Primary") Then
                    DbColumn3 = ""
                End If
                CompColumn1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 4).Value
                CompColumn2 = Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 5).Value

                xmlstring += "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" + vbNewLine
                ' The NAME attribute selects the existing record, and the NAME element and name
                ' list below carry the new name from column B.
                xmlstring += "<STOCKCATEGORY NAME=""" + DbColumn1 + """ ACTION = ""Alter"">" + vbNewLine

                xmlstring += "<NAME>" + DbColumn2 + "</NAME>" + vbNewLine

                If DbColumn3 = "" Then
                    xmlstring += "<PARENT/>" + vbNewLine
                Else
                    xmlstring += "<PARENT>" + DbColumn3 + "</PARENT>" + vbNewLine
                End If

                xmlstring += "<LANGUAGENAME.LIST>" + vbNewLine
                xmlstring += "<NAME.LIST TYPE=""String"">" + vbNewLine
                xmlstring += "<NAME>" + DbColumn2 + "</NAME>" + vbNewLine

                ' The alias comes from column D. An empty cell adds no second NAME.
                If CompColumn1 <> "" Then
                    xmlstring += "<NAME>" + CompColumn1 + "</NAME>" + vbNewLine
                End If

                xmlstring += "</NAME.LIST>" + vbNewLine

                xmlstring += "<LANGUAGEID>1033</LANGUAGEID>" + vbNewLine

                xmlstring += "</LANGUAGENAME.LIST>" + vbNewLine

                xmlstring += "</STOCKCATEGORY>" + vbNewLine
                xmlstring += "</TALLYMESSAGE>" + vbNewLine

            End While

            xmlstring += "</REQUESTDATA>" + vbNewLine
            xmlstring += "</IMPORTDATA>" + vbNewLine
            xmlstring += "</BODY>" + vbNewLine
            xmlstring += "</ENVELOPE>"

            ' File output follows the same rules as the create path, including the
            ' one-file-per-second limit from the timestamped name.
            If rb_XML.Checked = True Or AsXMlData = True Then
                Dim filePath As String = savePAth + "\StockCategories_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If IO.File.Exists(filePath) = False Then
                    IO.File.WriteAllText(filePath, xmlstring)
                    EndPrb()

                    If all = True Then
                        Dim msg As New Frm_MessageBox
                        msg.Text = "Stock Categories"
                        msg.lbl_Message.Text = "Stock Categories are converted to xml format"
                        msg.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Stock Categories are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    undo_change_symbol()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = Not all
                    Globals.ThisAddIn.Application.DisplayAlerts = Not all
                    Return

                End If
            ElseIf rb_TAlly.Checked = True Then
                ' Pushes the alter envelope through the same shared routine as the create path.
                Call TallyPushData_Masters(xmlstring, "Stock Categories", all)
            End If

            undo_change_symbol()
            'Select A1 and turn on screen update for each imported worksheet
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()

        Catch ex As Exception
            ' Restores the sheet text and the Excel switches on any error before closing, just as
            ' the create path does.
            EndPrb()
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The dialog's result is not checked, so cancelling copies whatever SelectedPath already holds
    ''' into both the text box and savePAth.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Shows the folder controls only when file output is selected. The next handler hides them
    ''' again for the other option.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked = True Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    Private Sub rb_TAlly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_TAlly.CheckedChanged
        If rb_TAlly.Checked = True Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the form's topic in the add-in help file. If the file cannot be opened, the error is
    ''' ignored.
    ''' </summary>
    Private Sub btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Help.Click
        Try
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Masters_StockCategories.html")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns the Excel switches back on whenever the form closes, whichever path closed it.
    ''' </summary>
    Private Sub Frm_StockCategories_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
