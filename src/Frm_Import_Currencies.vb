' Turns the rows of the active Excel worksheet into a currency-master XML envelope, then either
' writes it to a timestamped file or posts it to a server. ImportCurrencies builds create entries
' from columns 1 to 9, and UpdateCurrencies builds alter entries keyed by column 1, with the new
' values in columns 2 to 10. btn_Ok_Click reaches only the import path, while PerformFunction
' dispatches on ActionType, so a caller must set ActionType, AsXMlData and savePAth before calling
' it. Around the cell reads, change_symbol escapes &, " and < in place on the sheet, and
' undo_change_symbol reverses that before the form closes. The all flag, set only by
' PerformFunction, picks Frm_MessageBox for results and leaves screen updating and alerts off
' afterwards.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Frm_Import_Currencies
    ''' <summary>
    ''' Set to True when TallyPushData reports a failed post or when its request throws.
    ''' </summary>
    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' True only after PerformFunction has run. When it is True, results go to Frm_MessageBox
    ''' instead of MessageBox, and the cleanup in ImportCurrencies and UpdateCurrencies leaves
    ''' ScreenUpdating and DisplayAlerts off.
    ''' </summary>
    Dim all As Boolean = False
    ''' <summary>
    ''' When True, output is written to a file even if rb_XML is not checked, and it takes priority
    ''' over rb_TAlly.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder for XML output. The file path is built as savePAth &amp; "\" &amp; name, so it must
    ''' not end with a backslash. It is set by btn_BrowseForFolder_Click or by the caller.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet that was active when work started. Both builders re-activate that sheet by
    ''' name before reading any cells.
    ''' </summary>
    Dim actWorksheet As String = Nothing
    Public fileNAme As String = Nothing
    ''' <summary>
    ''' Compared case-sensitively with "Import" and "Update" in PerformFunction. Any other value,
    ''' including Nothing, does nothing.
    ''' </summary>
    Public ActionType As String = Nothing
    ''' <summary>
    ''' Runs the form's work without the OK button. It records the active sheet, sets all, and
    ''' dispatches on ActionType. Any exception raised here is swallowed without a message.
    ''' </summary>
    Sub PerformFunction()
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            all = True
            If ActionType = "Import" Then
                Call ImportCurrencies()
            ElseIf ActionType = "Update" Then
                Call UpdateCurrencies()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when cell A1 holds exactly "Symbol". An empty A1 is Nothing, which
    ''' compares unequal, so the result is False.
    ''' </summary>
    Function ValidateIfContainsCurrencies() As Boolean
        ValidateIfContainsCurrencies = False
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Symbol" Then
            ValidateIfContainsCurrencies = True
        End If
        Return ValidateIfContainsCurrencies
    End Function
    ''' <summary>
    ''' Posts XMLData as a UTF-8 body to a local HTTP server, then summarises the XML reply. If the
    ''' reply has no LINEERROR tag and no non-zero ERRORS count, only the non-zero counters are
    ''' shown. Otherwise LINEERROR text is added and the message is prefixed with "Failed to POST,".
    ''' Any exception in the request or in parsing lands in the outer Catch, which shows the
    ''' connection message.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)
        Dim request As System.Net.WebRequest = Nothing
        Dim strXml As String = ""
        strXml = XMLData
        request = System.Net.WebRequest.Create("http://localhost:9000")
        DirectCast(request, System.Net.HttpWebRequest).UserAgent = ".NET Framework Example Client"
        request.Method = "POST"
        Dim postData As String = strXml
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
        request.ContentType = "application/strXml-www-form-urlencoded"
        ' ContentLength uses the byte count, not the string length. For example, "é" is one
        ' character but two UTF-8 bytes, so a character count would undercount the body.
        request.ContentLength = byteArray.Length
        Try
            ' The body must be fully written and the stream closed before GetResponse sends the
            ' request.
            Dim dataStream As IO.Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()
            'In order to get the reponse, send the request and retrieve the response:
            Dim response As System.Net.WebResponse = request.GetResponse()
            Dim status As String = DirectCast(response, System.Net.HttpWebResponse).StatusDescription.ToString()
            dataStream = response.GetResponseStream()
            Dim reader As New IO.StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd().ToString()
            Dim INDEXOFSTRING As Integer = 0
            ' InStrRev returns a 1-based position, or 0 when the tag is absent. Only 0, together
            ' with an ERRORS count of 0, selects the success branch.
            INDEXOFSTRING = InStrRev(responseFromServer, "<LINEERROR>")
            Dim All_Errors As String = Nothing 'errors of all the
            Dim CheckError As Boolean
            Dim errB As String = Nothing
            errB = ""
            Dim dtblError As New DataTable
            All_Errors = responseFromServer
            ' Matches an ERRORS tag followed by a digit from 1 to 9. "<ERRORS>0" does not match,
            ' while "<ERRORS>3" and "<ERRORS>12" do.
            CheckError = System.Text.RegularExpressions.Regex.IsMatch(All_Errors, "<ERRORS>[1-9]")
            If INDEXOFSTRING = 0 And CheckError = False Then
                ' ReadXml infers the tables from the reply's shape. Tables(0) must carry Created,
                ' Altered, Combined, Ignored and Deleted columns, because indexing a missing
                ' column throws into the outer Catch.
                Dim ds As New DataSet
                'Read the XML into a DataSet
                ds.ReadXml(New System.IO.StringReader(responseFromServer))
                dtblError = ds.Tables(0)
                For Each dr As DataRow In dtblError.Rows
                    ' Zero counters are skipped. A row with Created 3 and Altered 0 adds only
                    ' "Created :3" and a line break.
                    If dr("Created").ToString <> "0" Then
                        errB = errB & "Created :" & dr("Created").ToString & vbCrLf
                    End If
                    If dr("Altered").ToString <> "0" Then
                        errB = errB & "Altered :" & dr("Altered").ToString & vbCrLf
                    End If
                    If dr("Combined").ToString <> "0" Then
                        errB = errB & "Combined :" & dr("Combined").ToString & vbCrLf
                    End If
                    If dr("Ignored").ToString <> "0" Then
                        errB = errB & "Ignored :" & dr("Ignored").ToString & vbCrLf
                    End If
                    If dr("Deleted").ToString <> "0" Then
                        errB = errB & "Deleted :" & dr("Deleted").ToString & vbCrLf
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
                ' Ends the progress display before any message is shown.
                GlobalVariable1.EndPrB()
                Try
                    ' Tries to bring the Excel window to the front by its title. Failure is
                    ' ignored so that the result still gets reported.
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try
                Try
                    ' Raises this form above Excel so that the dialog opened next is not hidden
                    ' behind the workbook.
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception

                End Try
                ' When driven through PerformFunction, the custom dialog is used. A direct run
                ' uses a standard information box.
                If all = True Then
                    Dim f As New Frm_MessageBox
                    f.Text = "Currencies"
                    f.lbl_Message.Text = errB
                    f.ShowDialog()
                Else
                    MessageBox.Show(errB, "Currencies", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                ' The same counter summary as the success branch. Each row also contributes its
                ' LINEERROR text, which holds the server's per-line error messages.
                Dim ds As New DataSet
                ds.ReadXml(New System.IO.StringReader(responseFromServer))
                dtblError = ds.Tables(0)
                For Each dr As DataRow In dtblError.Rows
                    If dr("Created").ToString <> "0" Then
                        errB = errB & "Created :" & dr("Created").ToString & vbCrLf
                    End If
                    If dr("Altered").ToString <> "0" Then
                        errB = errB & "Altered :" & dr("Altered").ToString & vbCrLf
                    End If
                    If dr("Combined").ToString <> "0" Then
                        errB = errB & "Combined :" & dr("Combined").ToString & vbCrLf
                    End If
                    If dr("Ignored").ToString <> "0" Then
                        errB = errB & "Ignored :" & dr("Ignored").ToString & vbCrLf
                    End If
                    If dr("Deleted").ToString <> "0" Then
                        errB = errB & "Deleted :" & dr("Deleted").ToString & vbCrLf
                    End If


                    ' This branch reads a LINEERROR column for every row, so the reply must
                    ' contain that column or the lookup throws.
                    If dr("LINEERROR").ToString <> "" Then
                        errB = errB & "Error :" & dr("LINEERROR").ToString & vbCrLf
                    End If

                Next

                GlobalVariable1.EndPrB()
                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception

                End Try
                ' Recorded before the message so that the failure state is set even while the
                ' dialog is still open.
                exitStatus = True
                MessageBox.Show("Failed to POST," & errB & "", "Currencies", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
        Catch ex As Exception
            GlobalVariable1.EndPrB()
            exitStatus = True
            ' Any failure in connecting, writing, reading or parsing ends here, so this message
            ' also covers replies that could not be parsed.
            MessageBox.Show("Unable to connect to the tally server", "Currencies", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Escapes cells in place across the used range so that raw cell text can be concatenated into
    ''' XML. &amp; is replaced first, so the &amp;quot; and &amp;lt; inserted afterwards are not
    ''' escaped again. For example, "A&lt;B" becomes "A&amp;lt;B", whereas doing &amp; last would
    ''' turn it into "A&amp;amp;lt;B". Only these three characters are handled.
    ''' </summary>
    Protected Sub change_symbol()
        'function to replace special characters
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Replace is called on Application.Selection, so the used range must be selected first.
        ' This moves the user's selection, which the builders later reset to A1.
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="&lt;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ' Screen updating and alerts stay off after escaping, because the caller goes on to read
        ' cells.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' Reverses change_symbol, with &amp;amp; handled last. A cell that originally held the text
    ''' "&amp;lt;" was escaped to "&amp;amp;lt;". Here the &amp;lt; pass finds nothing in it, and
    ''' the &amp;amp; pass restores "&amp;lt;". Running &amp;amp; first would wrongly end at "&lt;".
    ''' </summary>
    Protected Sub undo_change_symbol()
        'function to undo changes made by replacing special characters
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&lt;", Replacement:="<", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' Checks the sheet, and in XML mode also checks that a folder is set, then runs the import.
    ''' The update path is reachable only through PerformFunction.
    ''' </summary>
    Private Sub btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ok.Click
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' This call must set workSheetNotEmpty before the flag is read on the next line.
            Call ValidateWorksheetIsNotEmpty()
            If workSheetNotEmpty = False Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The text box is checked here, but the file path uses savePAth. Both are set together
            ' by the browse button.
            If rb_XML.Checked = True And txt_FolderPath.Text = "" Then
                MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' ImportCurrencies calls EndPrB on its file branches and in its error handler.
            GlobalVariable1.StartPrB()
            ' If rb_CurrentWorksheet is not checked, nothing is built, and only the cursor and
            ' focus are reset.
            If rb_CurrentWorksheet.Checked Then
                Call ImportCurrencies()
            End If
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            ' Returns focus to the Excel window, which is matched by its caption.
            AppActivate(Globals.ThisAddIn.Application.Caption)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads data rows from row 2 up to the used-range row count; row 1 is the header. Column
    ''' mapping: A gives NAME and ORIGINALNAME, B gives MAILINGNAME and EXPANDEDSYMBOL, C
    ''' DECIMALPLACES, D INMILLIONS, E ISSUFFIX, F HASSPACE, G DECIMALSYMBOL, H
    ''' DECIMALPLACESFORPRINTING, and I ASORIGINAL.
    ''' </summary>
    Protected Sub ImportCurrencies()
        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim symbol As String
            Dim marker As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Cell values are converted to String. An empty cell gives Nothing, which VB treats as
            ' equal to "", so the optional tags below are left out for blank cells.
            Dim Symbol_Name, Dec_Places, Sub_Units, Appears_before_afterAmount, Add_Space, Decimal_Symbol, Dec_Places_Printing, use_Suffix As String
            Dim Symbol_Row_Starts_FRom As Double

            Dim lastrow As Integer = 1
            lastrow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' The Integer is compared with "0" after conversion. The message does not stop the
            ' run, and building continues below.
            If lastrow = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If
            'Add Initial Tags
            marker = marker & "<ENVELOPE>" & vbCrLf
            ' Fixed envelope header. The closing tags after the loop mirror these in reverse
            ' order, so the two halves must be edited together.
            marker = marker & "<HEADER>" & vbCrLf
            marker = marker & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            marker = marker & "</HEADER>" & vbCrLf
            marker = marker & "<BODY>" & vbCrLf
            marker = marker & "<IMPORTDATA>" & vbCrLf
            marker = marker & "<REQUESTDESC>" & vbCrLf
            marker = marker & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            marker = marker & "</REQUESTDESC>" & vbCrLf
            marker = marker & "<REQUESTDATA>" & vbCrLf
            marker = marker & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf
            'SEQUENCE CANNOT BE MISSED

            'call change symbols function
            change_symbol()

            ' The sheet has already been escaped at this point, so every value read below is
            ' XML-safe text. undo_change_symbol must therefore run on every exit, which is why
            ' both the normal path and the Catch call it.
            Symbol_Row_Starts_FRom = 1
            Dim highest_customer_id As New List(Of Long)
            Dim last_customer_id As Long = 1
            Dim last_emp_customer_id As Long = 1
            'Now Start to retrieve values from excel
            Symbol_Row_Starts_FRom = 1
            'TO check where data starts after heading
            While (Symbol_Row_Starts_FRom < lastrow)
                ' The counter is incremented before the reads, so the first data row is row 2.
                ' With a used range of 4 rows, the loop reads rows 2, 3 and 4, then stops once the
                ' counter reaches 4.
                Symbol_Row_Starts_FRom = Symbol_Row_Starts_FRom + 1
                symbol = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 1).Value
                Symbol_Name = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 2).Value()
                Dec_Places = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 3).Value()
                Sub_Units = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 4).Value()
                Appears_before_afterAmount = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 5).Value()
                Add_Space = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 6).Value()
                Decimal_Symbol = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 7).Value()
                Dec_Places_Printing = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 8).Value()
                use_Suffix = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 9).Value()

                ' Double quotes were already turned into &quot;, so the symbol cannot break the
                ' NAME attribute.
                marker = marker + "<CURRENCY NAME=" & Chr(34) & symbol & Chr(34) & " RESERVEDNAME=" & Chr(34) & Chr(34) & ">" & vbCrLf
                ' Column B supplies both MAILINGNAME and EXPANDEDSYMBOL, and column A is repeated
                ' as ORIGINALNAME.
                marker = marker + "<MAILINGNAME>" & Symbol_Name & "</MAILINGNAME>" & vbCrLf
                marker = marker + "<ORIGINALNAME>" & symbol & "</ORIGINALNAME>" & vbCrLf
                marker = marker + "<EXPANDEDSYMBOL>" & Symbol_Name & "</EXPANDEDSYMBOL>" & vbCrLf
                ' Each optional tag is written only when its cell is non-empty, so a blank cell
                ' leaves that setting out of the entry.
                If (Decimal_Symbol <> "") Then marker = marker + "<DECIMALSYMBOL>" & Decimal_Symbol & "</DECIMALSYMBOL>" & vbCrLf
                If (use_Suffix <> "") Then marker = marker + "<ASORIGINAL>" & use_Suffix & "</ASORIGINAL>" & vbCrLf

                If (Appears_before_afterAmount <> "") Then marker = marker + "<ISSUFFIX>" & Appears_before_afterAmount & "</ISSUFFIX>" & vbCrLf
                If (Add_Space <> "") Then marker = marker + "<HASSPACE>" & Add_Space & "</HASSPACE>" & vbCrLf
                If (Sub_Units <> "") Then marker = marker + "<INMILLIONS>" & Sub_Units & "</INMILLIONS>" & vbCrLf
                If (Dec_Places <> "") Then marker = marker + "<DECIMALPLACES>" & Dec_Places & "</DECIMALPLACES>" & vbCrLf

                If (Dec_Places_Printing <> "") Then marker = marker + "<DECIMALPLACESFORPRINTING>" & Dec_Places_Printing & "</DECIMALPLACESFORPRINTING>" & vbCrLf
                ' Every currency gets empty daily rate lists; no rates are taken from the sheet.
                marker = marker + "<DAILYSTDRATES.LIST>      </DAILYSTDRATES.LIST>" & vbCrLf
                marker = marker + "<DAILYBUYINGRATES.LIST>      </DAILYBUYINGRATES.LIST>" & vbCrLf
                marker = marker + "<DAILYSELLINGRATES.LIST>      </DAILYSELLINGRATES.LIST>" & vbCrLf
                marker = marker + "</CURRENCY>" & vbCrLf
            End While

            marker = marker & "</TALLYMESSAGE>" & vbCrLf
            marker = marker & "</REQUESTDATA>" & vbCrLf
            marker = marker & "</IMPORTDATA>" & vbCrLf
            marker = marker & "</BODY>" & vbCrLf
            marker = marker & "</ENVELOPE>"
            ' AsXMlData or rb_XML sends the output to a file. Otherwise rb_TAlly hands it to
            ' GlobalFunctions.TallyPushData_Masters, and if neither is set, the built text is
            ' discarded.
            If rb_XML.Checked = True Or AsXMlData = True Then
                ' The timestamp runs from day down to seconds, with a three-letter month. Two runs
                ' within the same second produce the same name and fall into the "File already
                ' exists" branch.
                Dim filePath As String = savePAth & "\" & "Currencies_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If System.IO.File.Exists(filePath) = False Then
                    System.IO.File.WriteAllText(filePath, marker)
                    GlobalVariable1.EndPrB()
                    If all = True Then
                        Dim f As New Frm_MessageBox
                        f.Text = "Currencies"
                        f.lbl_Message.Text = "Currencies are converted to xml format"
                        f.ShowDialog()
                        ' exitStatusG is set only after a successful write.
                        exitStatusG = True
                    Else
                        MessageBox.Show("Currencies are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    GlobalVariable1.EndPrB()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked = True Then
                Call GlobalFunctions.TallyPushData_Masters(marker, "Currencies", all)
            End If
            ' The jump targets the label that directly follows, so the cleanup below runs on every
            ' non-throwing path.
            If lastrow <> "0" Then
                If exitStatusG = True Then
                    GoTo exitsHere
                End If
            End If
exitsHere:
            'undo change
            'call change symbol function
            undo_change_symbol()
            ' Restores the selection that change_symbol moved to the whole used range.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            'Reset Excel Settings
            If all = True Then
                ' When driven by PerformFunction, screen updating and alerts stay off. A direct
                ' run turns them back on.
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()
        Catch ex As Exception
            ' The error path repeats the cleanup so that the sheet is un-escaped and the form is
            ' closed even when building or output fails.
            GlobalVariable1.EndPrB()
            'ERROR HANDLER
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            'Reset Excel Settings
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
    ''' Builds alter entries instead of create entries. Column A holds the existing currency name
    ''' used as the NAME key with ACTION "Alter". Columns B to J hold ORIGINALNAME, the name,
    ''' decimal places, sub-units, suffix, space, decimal symbol, printing places and ASORIGINAL,
    ''' each one column to the right of its place in ImportCurrencies.
    ''' </summary>
    Protected Sub UpdateCurrencies()
        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim symbol As String
            Dim symbolWithoutChanges As String
            Dim marker As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim Symbol_Name, Dec_Places, Sub_Units, Appears_before_afterAmount, Add_Space, Decimal_Symbol, Dec_Places_Printing, use_Suffix As String
            Dim Symbol_Row_Starts_FRom As Double

            Dim lastrow As Integer = 1
            lastrow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If lastrow = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If
            'Add Initial Tags
            marker = marker & "<ENVELOPE>" & vbCrLf
            marker = marker & "<HEADER>" & vbCrLf
            marker = marker & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            marker = marker & "</HEADER>" & vbCrLf
            marker = marker & "<BODY>" & vbCrLf
            marker = marker & "<IMPORTDATA>" & vbCrLf
            marker = marker & "<REQUESTDESC>" & vbCrLf
            marker = marker & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            marker = marker & "</REQUESTDESC>" & vbCrLf
            marker = marker & "<REQUESTDATA>" & vbCrLf
            marker = marker & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf
            'SEQUENCE CANNOT BE MISSED

            'call change symbols function
            change_symbol()

            Symbol_Row_Starts_FRom = 1
            Dim highest_customer_id As New List(Of Long)
            Dim last_customer_id As Long = 1
            Dim last_emp_customer_id As Long = 1
            'Now Start to retrieve values from excel
            Symbol_Row_Starts_FRom = 1
            'TO check where data starts after heading
            While (Symbol_Row_Starts_FRom < lastrow)
                Symbol_Row_Starts_FRom = Symbol_Row_Starts_FRom + 1
                ' The new symbol comes from column B, while column A is read separately as the key
                ' of the master being changed.
                symbol = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 2).Value
                symbolWithoutChanges = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 1).Value
                Symbol_Name = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 3).Value()
                Dec_Places = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 4).Value()
                Sub_Units = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 5).Value()
                Appears_before_afterAmount = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 6).Value()
                Add_Space = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 7).Value()
                Decimal_Symbol = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 8).Value()
                Dec_Places_Printing = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 9).Value()
                use_Suffix = Globals.ThisAddIn.Application.ActiveSheet.Cells(Symbol_Row_Starts_FRom, 10).Value()

                ' Unlike the import path, there is no RESERVEDNAME attribute. ACTION "Alter" marks
                ' the entry as a change to the master named in column A, which was escaped on the
                ' sheet like every other value.
                marker = marker + "<CURRENCY NAME=" & Chr(34) & symbolWithoutChanges & Chr(34) & " ACTION = " & Chr(34) & "Alter" & Chr(34) & ">" & vbCrLf
                marker = marker + "<MAILINGNAME>" & Symbol_Name & "</MAILINGNAME>" & vbCrLf
                marker = marker + "<ORIGINALNAME>" & symbol & "</ORIGINALNAME>" & vbCrLf
                marker = marker + "<EXPANDEDSYMBOL>" & Symbol_Name & "</EXPANDEDSYMBOL>" & vbCrLf
                If (Decimal_Symbol <> "") Then marker = marker + "<DECIMALSYMBOL>" & Decimal_Symbol & "</DECIMALSYMBOL>" & vbCrLf
                If (use_Suffix <> "") Then marker = marker + "<ASORIGINAL>" & use_Suffix & "</ASORIGINAL>" & vbCrLf

                If (Appears_before_afterAmount <> "") Then marker = marker + "<ISSUFFIX>" & Appears_before_afterAmount & "</ISSUFFIX>" & vbCrLf
                If (Add_Space <> "") Then marker = marker + "<HASSPACE>" & Add_Space & "</HASSPACE>" & vbCrLf
                If (Sub_Units <> "") Then marker = marker + "<INMILLIONS>" & Sub_Units & "</INMILLIONS>" & vbCrLf
                If (Dec_Places <> "") Then marker = marker + "<DECIMALPLACES>" & Dec_Places & "</DECIMALPLACES>" & vbCrLf

                If (Dec_Places_Printing <> "") Then marker = marker + "<DECIMALPLACESFORPRINTING>" & Dec_Places_Printing & "</DECIMALPLACESFORPRINTING>" & vbCrLf
                marker = marker + "<DAILYSTDRATES.LIST>      </DAILYSTDRATES.LIST>" & vbCrLf
                marker = marker + "<DAILYBUYINGRATES.LIST>      </DAILYBUYINGRATES.LIST>" & vbCrLf
                marker = marker + "<DAILYSELLINGRATES.LIST>      </DAILYSELLINGRATES.LIST>" & vbCrLf
                marker = marker + "</CURRENCY>" & vbCrLf
            End While

            marker = marker & "</TALLYMESSAGE>" & vbCrLf
            marker = marker & "</REQUESTDATA>" & vbCrLf
            marker = marker & "</IMPORTDATA>" & vbCrLf
            marker = marker & "</BODY>" & vbCrLf
            marker = marker & "</ENVELOPE>"
            ' Output selection, file naming and duplicate-file handling work the same as in
            ' ImportCurrencies.
            If rb_XML.Checked = True Or AsXMlData = True Then
                Dim filePath As String = savePAth & "\" & "Currencies_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If System.IO.File.Exists(filePath) = False Then
                    System.IO.File.WriteAllText(filePath, marker)
                    GlobalVariable1.EndPrB()
                    If all = True Then
                        Dim f As New Frm_MessageBox
                        f.Text = "Currencies"
                        f.lbl_Message.Text = "Currencies are converted to xml format"
                        f.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Currencies are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    GlobalVariable1.EndPrB()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked = True Then
                Call GlobalFunctions.TallyPushData_Masters(marker, "Currencies", all)
            End If
            If lastrow <> "0" Then
                If exitStatusG = True Then
                    GoTo exitsHere
                End If
            End If
' Shared exit point. Both the normal path and the Catch restore the sheet's original characters
' before closing.
exitsHere:
            'undo change
            'call change symbol function
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            'Reset Excel Settings
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()
        Catch ex As Exception
            GlobalVariable1.EndPrB()
            'ERROR HANDLER
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            'Reset Excel Settings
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
    ''' Turns both Excel settings back on before closing, without building anything.
    ''' </summary>
    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' If the dialog is cancelled, SelectedPath keeps its previous value, so both the text box and
    ''' savePAth take that value.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Only shows the folder controls. Hiding them is done by rb_TAlly_CheckedChanged when that
    ''' option is chosen.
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
    ''' Opens the currencies topic of the help file named by gReHelpFile. Any failure to open it is
    ''' ignored.
    ''' </summary>
    Private Sub btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Help.Click
        Try
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Masters_Currencies.html")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Whatever state the builders left Excel in, both settings are turned back on when the form
    ''' closes.
    ''' </summary>
    Private Sub Frm_Import_Currencies_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
