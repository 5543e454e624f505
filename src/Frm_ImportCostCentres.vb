' Turns the rows of the active Excel worksheet into one XML import envelope of COSTCENTRE masters,
' then either saves it as a timestamped file or passes it to TallyPushData_Masters. A run starts
' from btn_Ok_Click after its checks, or from PerformFunction, which sets all and chooses create
' or alter by ActionType. Both builders first reorder rows with SortDataInorder. They then escape
' &, " and < inside the sheet with change_symbol and read the cells. They must reverse the
' escaping with undo_change_symbol on both the normal and the error path. Shared fields carry the
' chosen worksheet, the output folder and the all flag from the entry points to the builders.
Imports System.Net
Imports System.IO
Imports Microsoft.Office.Interop


Public Class Frm_ImportCostCentres
    ''' <summary>
    ''' Set to True by TallyPushData when the server reply reports errors or the request throws.
    ''' </summary>
    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' True when a run comes through PerformFunction. Results are then shown with Frm_MessageBox
    ''' instead of MessageBox, and the end of a build leaves ScreenUpdating and DisplayAlerts off
    ''' instead of restoring them.
    ''' </summary>
    Dim all As Boolean = False
    ''' <summary>
    ''' When True, both builders write the XML file even if rb_XML is not checked.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder for the XML file; the builders append a backslash and the file name to it.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet chosen at the start. The builders reactivate it by name because
    ''' CheckIfSampleDataImport selects other sheets in between.
    ''' </summary>
    Dim actWorksheet As String = Nothing
    Public fileNAme As String = Nothing
    ''' <summary>
    ''' "Import" creates masters and "Update" alters them; any other value makes PerformFunction do
    ''' nothing.
    ''' </summary>
    Public ActionType As String = Nothing

#Region "Public Functions"
    ''' <summary>
    ''' Entry point for callers outside the form: it captures the active sheet, marks the run as all
    ''' and dispatches by ActionType. It skips the empty-sheet, folder and sample-data checks of
    ''' btn_Ok_Click, and any exception is swallowed.
    ''' </summary>
    Public Sub PerformFunction()
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            all = True

            If ActionType = "Import" Then
                import_CostCentres_to_Tally()
            ElseIf ActionType = "Update" Then
                Update_CostCentres_to_Tally()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True only when cell A1 of the active sheet holds the exact header "Cost Centre Name", the
    ''' same header CheckIfSampleDataImport looks for.
    ''' </summary>
    Public Function ValidateIfContainsCostCentres() As Boolean
        Dim value As Boolean = False
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Cost Centre Name" Then
            value = True
        End If
        Return value
    End Function


#End Region

    ''' <summary>
    ''' The checks run in order and each can stop the run: a non-empty sheet, then a folder when XML
    ''' output is chosen, then a confirmation if the rows match the sample data. Only after that is
    ''' the progress display started and, with the current-worksheet option, the import built.
    ''' </summary>
    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        Try
            ' Captured before CheckIfSampleDataImport, which selects every sheet in turn and
            ' leaves the last one active.
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            ValidateWorksheetIsNotEmpty()
            If workSheetNotEmpty = False Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The folder text must be filled here because the builder appends the file name to
            ' savePAth.
            If (rb_XML.Checked = True And txt_FolderPath.Text = "") Then
                MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim result As Boolean = CheckIfSampleDataImport()
            If result Then
                ' Declining closes the form before StartPrB. Alerts and screen updating are turned
                ' back on because CheckIfSampleDataImport switched them off.
                If Not MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            End If

            StartPrB()
            ' Only the current-worksheet option builds anything here; the Update path is reached
            ' only through PerformFunction.
            If rb_CurrentWorksheet.Checked = True Then
                import_CostCentres_to_Tally()
            End If
            Try
                ' Brings the Excel window to the front; a failure, such as no window title
                ' matching, is ignored.
                AppActivate("Microsoft excel")
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' POSTs the given XML as UTF-8 to a server on localhost port 9000 and turns its reply into a
    ''' summary message. The reply counts as a success only when it has no &lt;LINEERROR&gt; tag and
    ''' no &lt;ERRORS&gt; value starting with a digit from 1 to 9. Both branches read the first
    ''' table of the reply through DataSet.ReadXml and list each nonzero count.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)
        Dim request As WebRequest = Nothing

        Dim strXml As String = ""
        strXml = XMLData
        request = WebRequest.Create("http://localhost:9000")
        CType(request, HttpWebRequest).UserAgent = ".NET Framework Example Client"
        request.Method = "POST"
        Dim postData As String = strXml
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
        request.ContentType = "application/strXml-www-form-urlencoded"
        ' ContentLength is the byte count, not the character count, so a name containing é adds
        ' two bytes for that one character.
        request.ContentLength = byteArray.Length
        Try
            ' From here on, any exception, whether a failed connection or a reply that cannot be
            ' parsed, ends in the catch at the bottom with the same connect-failure message.
            Dim dataStream As System.IO.Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()
            Dim response As WebResponse = request.GetResponse()
            Dim status As String = CType(response, HttpWebResponse).StatusDescription.ToString()
            dataStream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd().ToString
            Dim linNoerror As Integer = 0
            ' InStrRev gives 0 when the tag is absent. Success needs no <LINEERROR> and an
            ' ERRORS count of 0 in the reply.
            linNoerror = InStrRev(responseFromServer, "<LINEERROR>")
            Dim XML As String = Nothing
            Dim message As String = Nothing
            message = ""
            Dim table As New DataTable
            XML = responseFromServer
            ' Matches a nonzero first digit: "<ERRORS>0" does not match, while "<ERRORS>1" and
            ' "<ERRORS>12" do.
            Dim contains = System.Text.RegularExpressions.Regex.IsMatch(XML, "<ERRORS>[1-9]")
            If linNoerror = 0 And contains = False Then
                Dim ds As New DataSet()
                ds.ReadXml(New System.IO.StringReader(responseFromServer))
                ' Only the first table is read. Its columns are looked up by name, so a reply
                ' lacking Created, Altered, Combined, Ignored or Deleted throws and falls to the
                ' outer catch.
                table = ds.Tables(0)
                For Each row As DataRow In table.Rows
                    ' Zero counts are left out: a row with Created 3 and all other counts 0 yields
                    ' just "Created :3". If every count is zero, the message is empty.
                    If row("Created").ToString <> "0" Then
                        message = message & "Created :" & row("Created").ToString() & vbNewLine
                    End If
                    If row("Altered").ToString <> "0" Then
                        message = message & "Altered :" & row("Altered").ToString() & vbNewLine
                    End If
                    If row("Combined").ToString <> "0" Then
                        message = message & "Combined :" & row("Combined").ToString() & vbNewLine
                    End If
                    If row("Ignored").ToString <> "0" Then
                        message = message & "Ignored :" & row("Ignored").ToString() & vbNewLine
                    End If
                    If row("Deleted").ToString <> "0" Then
                        message = message & "Deleted :" & row("Deleted").ToString() & vbNewLine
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
                EndPrb()
                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try
                Try
                    ' TopMost keeps the form above the Excel window that was just brought forward,
                    ' so the result box that follows appears in front.
                    TopMost = True
                    Me.Activate()
                Catch ex As Exception
                End Try
                ' Frm_MessageBox is used for runs started by PerformFunction, and the standard
                ' MessageBox otherwise.
                If all Then
                    Dim Message_Box As New Frm_MessageBox
                    Message_Box.Text = "Cost Centres"
                    Message_Box.lbl_Message.Text = message
                    Message_Box.ShowDialog()
                Else
                    MessageBox.Show(message, "Cost Centres", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                ' Error branch: it lists the same counts plus each row's LINEERROR text, so the
                ' user sees what was created alongside what failed.
                Dim ds As New DataSet()
                ds.ReadXml(New System.IO.StringReader(XML))
                table = ds.Tables(0)

                For Each row As DataRow In table.Rows
                    If row("Created").ToString <> "0" Then
                        message = message & "Created :" & row("Created").ToString() & vbNewLine
                    End If
                    If row("Altered").ToString <> "0" Then
                        message = message & "Altered :" & row("Altered").ToString() & vbNewLine
                    End If
                    If row("Combined").ToString <> "0" Then
                        message = message & "Combined :" & row("Combined").ToString() & vbNewLine
                    End If
                    If row("Ignored").ToString <> "0" Then
                        message = message & "Ignored :" & row("Ignored").ToString() & vbNewLine
                    End If
                    If row("Deleted").ToString <> "0" Then
                        message = message & "Deleted :" & row("Deleted").ToString() & vbNewLine
                    End If
                    ' Rows with an empty LINEERROR add nothing; a reply table without a LINEERROR
                    ' column throws here and lands in the outer catch.
                    If row("LINEERROR").ToString <> "" Then
                        message = message & "Error :" & row("LINEERROR").ToString() & vbNewLine
                        ' &apos; in the error text is shown as a plain apostrophe.
                        message = message.Replace("&apos;", "'")
                    End If
                Next
                EndPrb()
                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try
                Try
                    TopMost = True
                    Me.Activate()
                Catch ex As Exception
                End Try
                exitStatus = True

                MessageBox.Show("Failed to POST! ," + message, "Cost Centres", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
        Catch ex As System.Exception
            EndPrb()
            exitStatus = True
            ' Shown for every exception in the block, not only for connection failures.
            MessageBox.Show("Unable to connect to the tally server", "Cost Centres", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one create request for all data rows of the active sheet, with row 1 as the header.
    ''' Columns are A name, B parent, C category, D alias, E affects stock, F for payroll, G for job
    ''' costing and H is employee group.
    ''' </summary>
    Sub import_CostCentres_to_Tally()
        Try
            PRISAREX_PF.processThread.Show("Importing Cost Centres...Please wait.")
            ' Reactivates the sheet captured in actWorksheet, since CheckIfSampleDataImport may
            ' have left another sheet selected.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            ' Sorting must happen before the cells are read, so rows are emitted in the order
            ' SortDataInorder produces.
            SortDataInorder()

            Dim reqData As String
            Dim DName As String
            Dim DParent As String
            Dim QUOTE As String
            Dim DALIAS As String
            Dim DCategory As String
            Dim DAffectsStock As String
            Dim DForPayroll As String
            Dim DForJobCosting As String
            Dim DIsEmployeeGroup As String
            Dim count As Double
            Dim fpath As String = Nothing
            Dim i As Double
            Dim loop1 As Double = 1
            Dim value1 As Integer = vbNullString
            ' Both settings stay off during the build; the FINISH block decides whether to turn
            ' them back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim cs As Integer = 1
            count = 0
            QUOTE = """"
            ' The used-range row count is taken as the index of the last data row, which holds
            ' when the used range starts at row 1, where the header sits.
            cs = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' The string "0" is converted for the integer comparison, and the message does not
            ' stop the build. When cs is 0 or 1, the loop below reads no rows and REQUESTDATA
            ' stays empty.
            If cs = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If

            fpath = Globals.ThisAddIn.Application.ActiveWorkbook.Path

            ' Fixed envelope head: an Import Data request for the All Masters report. Each sheet
            ' row is later added as one TALLYMESSAGE inside REQUESTDATA.
            reqData = "<ENVELOPE>" & vbCrLf
            reqData = reqData & "<HEADER>" & vbCrLf
            reqData = reqData & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            reqData = reqData & "</HEADER>" & vbCrLf
            reqData = reqData & "<BODY>" & vbCrLf
            reqData = reqData & "<IMPORTDATA>" & vbCrLf
            reqData = reqData & "<REQUESTDESC>" & vbCrLf
            reqData = reqData & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            reqData = reqData & "</REQUESTDESC>" & vbCrLf
            reqData = reqData & "<REQUESTDATA>" & vbCrLf
            ' Escapes the sheet before any cell is read, because the values go into the XML as
            ' they stand. From here on, every exit must pass through undo_change_symbol.
            change_symbol()
            i = 1
            ' i is raised before use, so rows 2 through cs are read. With cs = 4, the loop reads
            ' rows 2, 3 and 4, then stops because 4 < 4 is false.
            While i < cs
                i = i + 1

                DName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                DParent = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                DCategory = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                DAlias = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).value
                DAffectsStock = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value
                DForPayroll = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 6).Value
                DForJobCosting = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 7).Value
                DIsEmployeeGroup = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 8).Value

                ' Any parent containing "Primary", such as "Primary" or "(Primary)", is written as
                ' an empty PARENT element.
                If DParent IsNot Nothing AndAlso DParent.Contains("Primary") Then
                    DParent = ""
                End If
                count = count + 1
                reqData = reqData & "<TALLYMESSAGE xmlns:UDF='TallyUDF'>" & vbCrLf

                ' The name goes into a double-quoted attribute, which is why change_symbol escapes
                ' double quotes as &quot;. RESERVEDNAME is always written empty.
                reqData = reqData & "<COSTCENTRE NAME=" & QUOTE & DName & QUOTE & " RESERVEDNAME=" & QUOTE & QUOTE & ">" & vbCrLf
                reqData = reqData & "<PARENT>" & DParent & "</PARENT>" & vbCrLf
                reqData = reqData & "<CATEGORY>" & DCategory & "</CATEGORY>" & vbCrLf

                ' Optional flag elements are written only for non-empty cells. A blank cell reads
                ' as Nothing, which VB compares equal to "", so it produces no element at all
                ' rather than an empty one.
                If DAffectsStock <> "" Then
                    reqData = reqData & "<AFFECTSSTOCK>" & DAffectsStock & "</AFFECTSSTOCK>" & vbCrLf
                End If
                If DForPayroll <> "" Then
                    reqData = reqData & "<FORPAYROLL>" & DForPayroll & "</FORPAYROLL>" & vbCrLf
                End If
                If DForJobCosting <> "" Then
                    reqData = reqData & "<FORJOBCOSTING>" & DForJobCosting & "</FORJOBCOSTING>" & vbCrLf
                End If
                If DIsEmployeeGroup <> "" Then
                    reqData = reqData & "<ISEMPLOYEEGROUP>" & DIsEmployeeGroup & "</ISEMPLOYEEGROUP>" & vbCrLf
                End If
                reqData = reqData & "<LANGUAGENAME.LIST>" & vbCrLf
                reqData = reqData & "<NAME.LIST TYPE=" & QUOTE & "String" & QUOTE & ">" & vbCrLf
                ' The name is repeated as the first NAME entry of the language list, and a
                ' non-empty alias becomes a second NAME entry after it.
                reqData = reqData & "<NAME>" & DName & "</NAME>" & vbCrLf

                If DAlias <> "" Then
                    reqData = reqData & "<NAME>" & DAlias & "</NAME>" & vbCrLf
                End If

                reqData = reqData & "</NAME.LIST>" & vbCrLf
                reqData = reqData & "<LANGUAGEID> 1033</LANGUAGEID>" & vbCrLf
                reqData = reqData & "</LANGUAGENAME.LIST>" & vbCrLf
                reqData = reqData & "</COSTCENTRE>" & vbCrLf
                reqData = reqData & "</TALLYMESSAGE>" & vbCrLf

            End While
            reqData = reqData & "</REQUESTDATA>" & vbCrLf
            reqData = reqData & "</IMPORTDATA>" & vbCrLf
            reqData = reqData & "</BODY>" & vbCrLf
            reqData = reqData & "</ENVELOPE>"


            ' File output takes precedence over rb_TAlly when rb_XML is checked or the caller set
            ' AsXMlData.
            If rb_XML.Checked = True Or AsXMlData = True Then
                ' The file name is CostCentres_ followed by
                ' day_abbreviated-month_year_hour_minute_second, so two runs within the same
                ' second produce the same name.
                Dim Filepath = savePAth & "\CostCentres_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                ' An existing file is never overwritten; the run reports it and writes nothing.
                If System.IO.File.Exists(Filepath) = False Then
                    System.IO.File.WriteAllText(Filepath, reqData)
                    EndPrb()
                    If all Then
                        Dim Message_Box As New Frm_MessageBox
                        Message_Box.Text = "Cost Centres"
                        Message_Box.lbl_Message.Text = "Cost Centres are converted to xml format"
                        Message_Box.ShowDialog()
                        ' exitStatusG is set only after a successful write; the existing-file and
                        ' push branches leave it as it was.
                        exitStatusG = True
                    Else
                        MessageBox.Show("Cost Centres are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked = True Then
                TallyPushData_Masters(reqData, "Cost Centres", all)
            End If
            If cs = "0" Then
                GoTo FINISH
            End If
            If exitStatusG = True Then
                GoTo FINISH
            End If
' Shared end of the normal path: the sheet is unescaped and A1 is selected. ScreenUpdating and
' DisplayAlerts are restored only for runs not marked all, and then the form closes.
FINISH:
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If

            EndPrb()
            Me.Close()

        Catch ex As Exception
            ' The error path repeats the FINISH steps, so the sheet is unescaped even when the
            ' build fails partway through.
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

    Sub Update_CostCentres_to_Tally()
        Try
            PRISAREX_PF.processThread.Show("Altering Cost Centres...Please wait.")
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            SortDataInorder()

            Dim reqData As String
            Dim DName As String
            Dim DOldName As String
            Dim DParent As String
            Dim QUOTE As String
            Dim DALIAS As String
            Dim DCategory As String
            Dim DAffectsStock As String
            Dim DForPayroll As String
            Dim DForJobCosting As String
            Dim DIsEmployeeGroup As String
            Dim count As Double
            Dim fpath As String = Nothing
            Dim i As Double
            Dim loop1 As Double = 1
            Dim value1 As Integer = vbNullString
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim cs As Integer = 1
            count = 0
            QUOTE = """"
            cs = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If cs = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If

            fpath = Globals.ThisAddIn.Application.ActiveWorkbook.Path

            reqData = "<ENVELOPE>" & vbCrLf
            reqData = reqData & "<HEADER>" & vbCrLf
            reqData = reqData & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            reqData = reqData & "</HEADER>" & vbCrLf
            reqData = reqData & "<BODY>" & vbCrLf
            reqData = reqData & "<IMPORTDATA>" & vbCrLf
            reqData = reqData & "<REQUESTDESC>" & vbCrLf
            reqData = reqData & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            reqData = reqData & "</REQUESTDESC>" & vbCrLf
            reqData = reqData & "<REQUESTDATA>" & vbCrLf
            change_symbol()
            i = 1
            While i < cs
                i = i + 1

                ' B is the new name and A the existing one. The existing name goes into the NAME
                ' attribute, and the new name goes into the NAME elements.
                DName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                DOldName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                DParent = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                DCategory = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                DAlias = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).value
                DAffectsStock = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 6).Value
                DForPayroll = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 7).Value
                DForJobCosting = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 8).Value
                DIsEmployeeGroup = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 9).Value

                If DParent IsNot Nothing AndAlso DParent.Contains("Primary") Then
                    DParent = ""
                End If
                count = count + 1
                reqData = reqData & "<TALLYMESSAGE xmlns:UDF='TallyUDF'>" & vbCrLf

                ' ACTION = "Alter" on the COSTCENTRE element sets this request apart from the
                ' create request, which writes RESERVEDNAME instead.
                reqData = reqData & "<COSTCENTRE NAME=" & QUOTE & DOldName & QUOTE & " ACTION = " & QUOTE & "Alter" & QUOTE & ">" & vbCrLf
                reqData = reqData & "<NAME>" & DName & "</NAME>" & vbCrLf
                reqData = reqData & "<PARENT>" & DParent & "</PARENT>" & vbCrLf
                reqData = reqData & "<CATEGORY>" & DCategory & "</CATEGORY>" & vbCrLf

                If DAffectsStock <> "" Then
                    reqData = reqData & "<AFFECTSSTOCK>" & DAffectsStock & "</AFFECTSSTOCK>" & vbCrLf
                End If
                If DForPayroll <> "" Then
                    reqData = reqData & "<FORPAYROLL>" & DForPayroll & "</FORPAYROLL>" & vbCrLf
                End If
                If DForJobCosting <> "" Then
                    reqData = reqData & "<FORJOBCOSTING>" & DForJobCosting & "</FORJOBCOSTING>" & vbCrLf
                End If
                If DIsEmployeeGroup <> "" Then
                    reqData = reqData & "<ISEMPLOYEEGROUP>" & DIsEmployeeGroup & "</ISEMPLOYEEGROUP>" & vbCrLf
                End If
                reqData = reqData & "<LANGUAGENAME.LIST>" & vbCrLf
                reqData = reqData & "<NAME.LIST TYPE=" & QUOTE & "String" & QUOTE & ">" & vbCrLf
                ' The language list carries the new name, not the old one, followed by any alias.
                reqData = reqData & "<NAME>" & DName & "</NAME>" & vbCrLf

                If DAlias <> "" Then
                    reqData = reqData & "<NAME>" & DAlias & "</NAME>" & vbCrLf
                End If

                reqData = reqData & "</NAME.LIST>" & vbCrLf
                reqData = reqData & "<LANGUAGEID> 1033</LANGUAGEID>" & vbCrLf
                reqData = reqData & "</LANGUAGENAME.LIST>" & vbCrLf
                reqData = reqData & "</COSTCENTRE>" & vbCrLf
                reqData = reqData & "</TALLYMESSAGE>" & vbCrLf

            End While
            reqData = reqData & "</REQUESTDATA>" & vbCrLf
            reqData = reqData & "</IMPORTDATA>" & vbCrLf
            reqData = reqData & "</BODY>" & vbCrLf
            reqData = reqData & "</ENVELOPE>"


            ' Output choice, file naming and the existing-file rule are the same as in
            ' import_CostCentres_to_Tally.
            If rb_XML.Checked = True Or AsXMlData = True Then
                Dim Filepath = savePAth & "\CostCentres_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If System.IO.File.Exists(Filepath) = False Then
                    System.IO.File.WriteAllText(Filepath, reqData)
                    EndPrb()
                    If all Then
                        Dim Message_Box As New Frm_MessageBox
                        Message_Box.Text = "Cost Centres"
                        Message_Box.lbl_Message.Text = "Cost Centres are converted to xml format"
                        Message_Box.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Cost Centres are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked = True Then
                TallyPushData_Masters(reqData, "Cost Centres", all)
            End If
            If cs = "0" Then
                GoTo FINISH
            End If
            If exitStatusG = True Then
                GoTo FINISH
            End If
' The same cleanup as the create path; the catch below repeats it.
FINISH:
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If

            EndPrb()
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
    ''' Escapes the whole used range in place with Excel find-and-replace on partial matches,
    ''' ignoring case. For example, a cell R&amp;D "North" is stored as R&amp;amp;D
    ''' &amp;quot;North&amp;quot; until undo_change_symbol runs.
    ''' </summary>
    Protected Sub change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' Cell text is concatenated straight into the XML, with the name inside a double-quoted
        ' attribute, so &, " and < are escaped in the sheet itself. & must be replaced first, or the
        ' & inside each new &quot; would be escaped again.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="&lt;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' Reverses change_symbol in the opposite order, with &amp;amp; last. A cell that originally
    ''' held the text &amp;quot; was escaped to &amp;amp;quot;. Undoing &amp;quot; first leaves that
    ''' alone, and then &amp;amp; restores &amp;quot;. Undoing &amp;amp; first would turn it into a
    ''' bare double quote.
    ''' </summary>
    Protected Sub undo_change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&lt;", Replacement:="<", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' Reorders data rows using a temporary helper column placed just right of the used range. Each
    ''' helper cell counts the rows below whose column A equals this row's column B. The sheet is
    ''' re-sorted ascending on that count until no helper cell reads exactly 1, and then the helper
    ''' column is deleted.
    ''' </summary>
    Protected Sub SortDataInorder()
        Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.Select()
            Dim actSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim columnsCOunt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim numberOfRowsUsed As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            ' Example: with data in A:H, the helper header goes into I1 and the formula into I2.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columnsCOunt + 1).Value = "count"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, columnsCOunt + 1).Select()
            ' Only the row-2 formula is written by hand. AutoFill copies it down with relative
            ' references, so with 10 used rows, row 5 gets =COUNTIF(A6:A13,B5), both ends moved by
            ' three rows.
            Globals.ThisAddIn.Application.ActiveCell.Formula = "=COUNTIF(A3:A" & numberOfRowsUsed & ",B2)"

            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, columnsCOunt + 1).Select()
            ' The helper cell's address looks like $I$2. Splitting on $ gives "", "I" and "2", so
            ' element 1 is the column letter.
            Dim data() As String = Split(Globals.ThisAddIn.Application.ActiveCell.Address(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1), "$")
            Dim colname As String = data(1)
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(colname & "2:" & colname & numberOfRowsUsed))
            Globals.ThisAddIn.Application.ActiveSheet.Range(colname & "2:" & colname & numberOfRowsUsed).Select()
' Each sort jumps back here, so the recalculated counts are read again.
x:
            Dim countData = Globals.ThisAddIn.Application.ActiveSheet.Range(colname & "2:" & colname & numberOfRowsUsed).Value
            Dim arrData As New ArrayList
            For Each values In countData
                ' ToString turns a COUNTIF result of one into "1", which the loop condition tests;
                ' counts of 0, 2 or more do not trigger a sort.
                arrData.Add(values.ToString())
            Next
            While arrData.Contains("1")
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actSheet).Sort.SortFields.Clear()
                ' The sort key is the helper column and the range runs from A2 to the helper
                ' column, so the header in row 1 stays put and whole rows move together.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actSheet).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(colname & "2"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actSheet).Sort
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & colname & numberOfRowsUsed))
                    .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
                GoTo x
            End While
            ' Removes the helper column so the builders read only the original columns.
            Globals.ThisAddIn.Application.ActiveSheet.Range(colname & ":" & colname).Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
        Catch ex As Exception
        End Try
    End Sub
#Region "Form Events"
    ''' <summary>
    ''' Cancel restores alerts and screen updating before closing, in case an earlier step left them
    ''' off.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The chosen folder feeds both the text box that btn_Ok_Click checks and savePAth, which the
    ''' builders use.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' The folder controls are shown only for XML output, and rb_TAlly_CheckedChanged hides them
    ''' again.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked = True Then
            txt_FolderPath.Visible = True : btn_BrowseForFolder.Visible = True
        End If
    End Sub

    Private Sub rb_TAlly_CheckedChanged(sender As Object, e As EventArgs) Handles rb_TAlly.CheckedChanged
        If rb_TAlly.Checked = True Then
            txt_FolderPath.Visible = False : btn_BrowseForFolder.Visible = False
        End If
    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            ' Opens the cost-centre topic of the help file named in gReHelpFile; a failure to open
            ' it is ignored.
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Masters_CostCentres.html")
        Catch ex As Exception
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Looks at every worksheet. On sheets with the "Cost Centre Name" header, it counts rows 2 and
    ''' 3 whose A is "Accounts" or "Accounts Branch" and whose B contains "Primary". The result is
    ''' True only for a total of exactly 2: one sheet with both rows matching gives 2, but two such
    ''' sheets give 4 and return False. Selecting each sheet leaves the last worksheet active.
    ''' </summary>
    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            CheckIfSampleDataImport = Nothing : CheckIfSampleDataImport = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim actvWrksheet As String = Nothing
            Dim Loop1 As Integer = 1
            Dim c As Integer = 0
            Loop1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For i As Integer = 1 To Loop1
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Cost Centre Name" Then
                    For j As Integer = 2 To 3
                        Dim ColA As String = ""
                        Dim ColD As String = ""
                        ' A blank cell's Value is Nothing, so ToString throws and the catch keeps
                        ' the default "". If only B is blank, the A text already read is kept.
                        Try
                            ColA = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & j).Value.ToString()
                            ColD = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & j).Value.ToString()
                        Catch ex As Exception

                        End Try
                        If ColA = "Accounts" And ColD.Contains("Primary") Then
                            c = c + 1
                        ElseIf ColA = "Accounts Branch" And ColD.Contains("Primary") Then
                            c = c + 1
                        End If
                    Next
                End If
            Next
            If c = 2 Then
                CheckIfSampleDataImport = True
            End If
        Catch ex As Exception
            ' On failure, the progress display and the Excel settings are restored, and the
            ' function returns False, the value set at the start.
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Could not identify column name in the template.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return CheckIfSampleDataImport
    End Function

    ''' <summary>
    ''' Closing the form by any path turns alerts and screen updating back on.
    ''' </summary>
    Private Sub Frm_ImportCostCentres_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
