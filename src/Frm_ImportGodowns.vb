' Turns the rows of the active Excel worksheet into an XML import envelope of godown masters, then
' either writes it to a timestamped file or hands it to TallyPushData_Masters. The OK button can
' lead to import_Godowns_to_Tally. PerformFunction can lead to that method or to
' update_Godowns_to_Tally, which alters and renames existing godowns. Each build reorders rows
' with SortDataInorder, escapes XML-special characters in the cells with change_symbol, reads
' every data row below the header, and then reverses the escaping with undo_change_symbol. The
' fields actWorksheet, all, savePAth and AsXMlData carry the chosen sheet, the batch mode and the
' file target between these calls.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Frm_ImportGodowns
    ''' <summary>
    ''' Set to True by TallyPushData when the server reports errors or the request throws.
    ''' </summary>
    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' True only after PerformFunction has started the work. It makes result messages use the modal
    ''' Frm_MessageBox and keeps screen updating and alerts off when a build ends.
    ''' </summary>
    Dim all As Boolean = False
    ''' <summary>
    ''' Entry point for running without the OK button. It records the active sheet name so the build
    ''' can return to it, turns on batch mode and dispatches on ActionType; any other ActionType
    ''' does nothing, and every exception is swallowed.
    ''' </summary>
    Public Sub PerformFunction()
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            all = True
            If ActionType = "Import" Then
                import_Godowns_to_Tally()
            ElseIf ActionType = "Update" Then
                update_Godowns_to_Tally()
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when cell A1 of the active sheet holds the header text "Godown Name", the
    ''' same test CheckIfSampleDataImport uses to recognise godown sheets.
    ''' </summary>
    Public Function ValidateIfContainsGodowns() As Boolean
        ValidateIfContainsGodowns = False

        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Godown Name" Then
            ValidateIfContainsGodowns = True
        End If

        Exit Function

    End Function



    ''' <summary>
    ''' When True, output goes to a file in savePAth even if rb_XML is not checked. Being public, it
    ''' lets a caller of PerformFunction ask for file output.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder for the XML file, set by btn_BrowseForFolder_Click and joined with "\Godowns_", a
    ''' timestamp and ".xml".
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet to export. It is captured before CheckIfSampleDataImport selects other
    ''' sheets, so the build methods can reactivate this sheet by name.
    ''' </summary>
    Dim actWorksheet As String = Nothing
    Public fileNAme As String = Nothing
    Private Sub btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ok.Click
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            ValidateWorksheetIsNotEmpty()
            ' workSheetNotEmpty is read right after ValidateWorksheetIsNotEmpty runs; an empty
            ' sheet stops here before any cell is changed.
            If workSheetNotEmpty = False Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Only file output needs a folder, so an empty path blocks just the XML choice.
            If rb_XML.Checked = True And txt_FolderPath.Text = "" Then
                MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Answering No restores the alerts and screen updating that CheckIfSampleDataImport
            ' turned off, then closes the dialog without exporting.
            If CheckIfSampleDataImport() = True Then
                Dim dr As DialogResult = MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If dr = Windows.Forms.DialogResult.No Then
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            End If

            StartPrB()


            ' Only the current-worksheet choice starts a build, and from this button it is always
            ' the import layout, never the update one.
            If rb_CurrentWorksheet.Checked = True Then
                import_Godowns_to_Tally()
            Else

            End If


            ' Puts the mouse pointer back to the default once the build returns, whatever the
            ' outcome.
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checks every sheet whose A1 is "Godown Name" and counts how many of its rows 2 and 3 match
    ''' two fixed sample rows; the result is True only when the total is exactly 2. Example: one
    ''' sample sheet gives 2 and True, but two copies of it give 4 and False. Each sheet is selected
    ''' in turn, so the last one is left active, and screen updating and alerts stay off unless the
    ''' catch runs.
    ''' </summary>
    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            CheckIfSampleDataImport = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim loop_cnt As Integer
            Dim function_name As String

            Dim sheet_name As String = Nothing
            Dim jStart As Integer = 1
            Dim ColumnCnt As Integer = 0
            jStart = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count()


            For loop_cnt = 1 To jStart
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(loop_cnt).Select()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Godown Name" Then

                    For row = 2 To 3
                        Dim CellGName As String = ""
                        Dim CellPrntGName As String = ""

                        Try
                            ' An empty cell's Value is Nothing, so ToString throws and the catch
                            ' keeps the "" defaults. That is how an empty column C matches the
                            ' second sample row. If column A is empty, the throw happens before
                            ' column C is read and both stay "".
                            CellGName = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & row).Value.ToString
                            CellPrntGName = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & row).Value.ToString

                        Catch ex As Exception

                        End Try
                        If CellGName = "Assembly Floor" And CellPrntGName = "289, 80ft Road," Then
                            ColumnCnt = ColumnCnt + 1
                        ElseIf CellGName = "Defective Goods Stores" And CellPrntGName = "" Then
                            ColumnCnt = ColumnCnt + 1
                        End If

                    Next
                End If

            Next

            ' A single matching row, or matches spread as 1 plus 1 across two sheets, also reaches
            ' 2 here.
            If ColumnCnt = 2 Then
                CheckIfSampleDataImport = True
            End If

            Exit Function
        Catch ex As Exception
            ' Any failure while scanning restores the application state and shows a message, and
            ' the function returns its default False.
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Could not identify column name in the template.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Function


    ''' <summary>
    ''' Posts an XML envelope to the server on localhost port 9000, then shows a summary built from
    ''' the response's Created, Altered, Combined, Ignored and Deleted counts, listing only those
    ''' that are not "0".
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)
        Dim http As System.Net.WebRequest = Nothing
        Dim strXml As String = ""
        strXml = XMLData

        http = System.Net.WebRequest.Create("http://localhost:9000")
        DirectCast(http, System.Net.HttpWebRequest).UserAgent = ".NET Framework Example Client"
        http.Method = "POST"
        Dim lEncode As String = strXml
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(lEncode)
        http.ContentType = "application/strXml-www-form-urlencoded"
        ' ContentLength must be the UTF-8 byte count, not the string length, because a non-ASCII
        ' character takes more than one byte.
        http.ContentLength = CLng(bytes.Length)
        Dim requestStream As IO.Stream
        Try
            requestStream = http.GetRequestStream()
            requestStream.Write(bytes, 0, bytes.Length)
            requestStream.Close()
            Dim webResponse As System.Net.WebResponse = http.GetResponse()
            Dim wbStatusCode As String = DirectCast(webResponse, System.Net.HttpWebResponse).StatusDescription.ToString
            Dim responseStream As System.IO.Stream = webResponse.GetResponseStream()
            Dim responseReader As New System.IO.StreamReader(responseStream)
            Dim responseData As String = responseReader.ReadToEnd().ToString

            Dim nErrLinepos As Integer = 0
            ' InStrRev gives the 1-based position of the last <LINEERROR> tag, or 0 when there is
            ' none.
            nErrLinepos = InStrRev(responseData, "<LINEERROR>")

            Dim strData As String = Nothing
            Dim ErroredDesc As String = Nothing


            ErroredDesc = ""

            Dim dt As New DataTable

            strData = responseData
            ' Success needs both no <LINEERROR> anywhere (InStrRev returns 0 when it is absent)
            ' and an ERRORS count of 0.
            Dim IsError As Boolean = System.Text.RegularExpressions.Regex.IsMatch(strData, "<ERRORS>[1-9]")

            If nErrLinepos = 0 And IsError = False Then
                Dim data_set As New DataSet

                ' The response is parsed as XML into a DataSet, and its first table supplies the
                ' count columns. A response lacking one of these columns throws, which lands in
                ' the outer catch.
                data_set.ReadXml(New IO.StringReader(responseData))

                dt = data_set.Tables(0)
                For Each dr As DataRow In dt.Rows

                    ' Example: a row with Created "3" and every other count "0" yields the single
                    ' line "Created :3".
                    If dr("Created").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Created :" + dr("Created").ToString + vbCrLf
                    End If
                    If dr("Altered").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Altered :" + dr("Altered").ToString + vbCrLf
                    End If
                    If dr("Combined").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Combined :" + dr("Combined").ToString + vbCrLf
                    End If
                    If dr("Ignored").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Ignored :" + dr("Ignored").ToString + vbCrLf
                    End If
                    If dr("Deleted").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Deleted :" + dr("Deleted").ToString + vbCrLf
                    End If

                Next
                ' The reader, stream and response are closed only on this success path; the
                ' failure branch leaves them to the garbage collector.
                responseReader.Close()
                responseStream.Close()
                webResponse.Close()
                bytes = Nothing
                wbStatusCode = Nothing
                responseData = Nothing
                wbStatusCode = Nothing
                responseStream = Nothing
                EndPrb()
                Try
                    ' Tries to bring the Excel window forward by its title so the result message
                    ' is not hidden behind it; a failure is ignored.
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try


                Try
                    TopMost = True
                    Activate()
                Catch ex As Exception

                End Try
                ' In batch mode the summary goes to the modal Frm_MessageBox; from the dialog it
                ' goes to a standard message box.
                If all = True Then
                    Dim newfrm = New Frm_MessageBox
                    newfrm.Text = "Godowns"
                    newfrm.lbl_Message.Text = ErroredDesc

                    newfrm.ShowDialog()
                Else
                    MessageBox.Show(ErroredDesc, "Godowns", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Else
                ' Failure branch: it collects the same counts plus every LINEERROR text, records
                ' the failure in exitStatus and prefixes the message with "Failed to POST!".
                Dim data_set As New DataSet

                data_set.ReadXml(New IO.StringReader(strData))

                dt = data_set.Tables(0)
                For Each dr As DataRow In dt.Rows

                    If dr("Created").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Created :" + dr("Created").ToString + vbCrLf
                    End If
                    If dr("Altered").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Altered :" + dr("Altered").ToString + vbCrLf
                    End If
                    If dr("Combined").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Combined :" + dr("Combined").ToString + vbCrLf
                    End If
                    If dr("Ignored").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Ignored :" + dr("Ignored").ToString + vbCrLf
                    End If
                    If dr("Deleted").ToString <> "0" Then
                        ErroredDesc = ErroredDesc + "Deleted :" + dr("Deleted").ToString + vbCrLf
                    End If
                    ' Error text may still contain &apos; entities, which are turned back into
                    ' apostrophes for display.
                    If dr("LINEERROR").ToString <> "" Then
                        ErroredDesc = ErroredDesc + "Error :" + dr("LINEERROR").ToString + vbCrLf
                        ErroredDesc = ErroredDesc.Replace("&apos;", "'")
                    End If

                Next
                EndPrb()

                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try

                Try
                    TopMost = True
                    Activate()
                Catch ex As Exception

                End Try
                exitStatus = True
                MessageBox.Show("Failed to POST! ," + ErroredDesc, "Godowns", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' Any exception in the block ends here with the same connection message, whether it
            ' came from the network or from reading the response.
            EndPrb()
            exitStatus = True
            MessageBox.Show("Unable to connect to the tally server", "Godowns", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub


    ''' <summary>
    ''' Builds a create envelope with one GODOWN message per data row, then saves or sends it. It
    ''' reads column A as the name, B as the alias, C as the parent, D as the address, and E and F
    ''' as the two excise fields. Cells are escaped during the read and restored on both the normal
    ''' and the exception path, and the form closes either way.
    ''' </summary>
    Sub import_Godowns_to_Tally()
        Try
            ' Reactivates the sheet captured in actWorksheet, since CheckIfSampleDataImport may
            ' have left a different sheet active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            ' Rows are reordered before any are read, so the messages follow the sorted sheet
            ' order.
            SortDataInorder()
            Dim iDx As Integer
            Dim I As Double
            Dim J As Double
            Dim counter As Integer
            Dim tallyClmn As Double
            Dim tallyRow As Double
            Dim Values, ColumnName, ClmnHdr As String
            Dim imprtfilepath As String = Nothing
            Dim sDate As Double
            Dim xlrow As Double
            Dim xlcolumn As Double
            Dim lastrow As Integer
            Dim Excel_Obj As Object
            Dim strXML As String
            Dim strName, strGroupAlias, strPrimary As String
            'custom variables
            Dim strPostalDetails As String
            Dim strGstin As String
            Dim StrExcise As String

            Dim SQl, Sql1, Action As String
            Dim shComma As String
            Dim posX, X As Double
            Dim ColumnCnt As Integer = Nothing

            Dim vLedger As String
            Dim trycnt As Double = 1
            Dim ledName As String
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim vLed As Integer = 1
            posX = 0

            shComma = """"
            ' vLed is the used-range row count including the header. The loop below treats row 1
            ' as the header, so the used range is expected to start at row 1.
            vLed = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            If vLed = "0" Then MsgBox("NO RECORDS CREATED")

            imprtfilepath = Globals.ThisAddIn.Application.ActiveWorkbook.Path

            '' First part XML Starts Here:
            strXML = "<ENVELOPE>" + vbCrLf
            ' The header asks for an Import Data request against the All Masters report; each
            ' row's TALLYMESSAGE is added inside REQUESTDATA.
            strXML = strXML + "<HEADER>" + vbCrLf
            strXML = strXML + "<TALLYREQUEST>Import Data</TALLYREQUEST>" + vbCrLf
            strXML = strXML + "</HEADER>" + vbCrLf
            strXML = strXML + "<BODY>" + vbCrLf
            strXML = strXML + "<IMPORTDATA>" + vbCrLf
            strXML = strXML + "<REQUESTDESC>" + vbCrLf
            strXML = strXML + "<REPORTNAME>All Masters</REPORTNAME>" + vbCrLf
            strXML = strXML + "</REQUESTDESC>" + vbCrLf
            strXML = strXML + "<REQUESTDATA>" + vbCrLf

            ' change symbols
            change_symbol()

            ' sDate is a row index that starts at 1 and is bumped before each read, so rows 2 to
            ' vLed are read from cells already escaped by change_symbol. Example: a header and 3
            ' data rows give vLed 4 and reads of rows 2, 3 and 4.
            sDate = 1
            Do While sDate < vLed
                sDate = sDate + 1

                strName = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 1).Value
                strGroupAlias = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 2).Value
                strPrimary = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 3).Value


                strPostalDetails = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 4).Value
                strGstin = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 5).Value
                StrExcise = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 6).Value

                ' A parent containing "Primary" is cleared, so no PARENT element is written for
                ' that godown.
                If strPrimary <> "" Then
                    If strPrimary.Contains("Primary") Then
                        strPrimary = ""
                    End If
                End If

                strXML = strXML + "<TALLYMESSAGE xmlns:UDF='TallyUDF'>" + vbCrLf
                ' Cell text goes into the markup unchanged; change_symbol has already replaced &,
                ' double quotes and < with entities, which keeps the NAME attribute's quotes
                ' intact.
                strXML = strXML + "<GODOWN NAME=" + """" + strName + """" + " RESERVEDNAME=" + """" + """" + ">" + vbCrLf
                ' An empty cell reads as Nothing, which VB compares equal to "", so the optional
                ' elements are simply left out for blank cells.
                If strPostalDetails <> "" Then
                    strXML = strXML + "<ADDRESS.LIST TYPE=" + """" + "String" + """" + ">" + vbCrLf
                    strXML = strXML + "<ADDRESS>" + strPostalDetails + "</ADDRESS>" + vbCrLf
                    strXML = strXML + "</ADDRESS.LIST>" + vbCrLf
                End If

                If strPrimary <> "" Then
                    strXML = strXML + "<PARENT>" + strPrimary + "</PARENT>" + vbCrLf
                End If

                If strGstin <> "" Then
                    strXML = strXML + "<EXCISEREGISTRATIONTYPE>" + strGstin + "</EXCISEREGISTRATIONTYPE>" + vbCrLf
                End If

                If StrExcise <> "" Then
                    strXML = strXML + "<EXCISEMANUFACTURERTYPE>" + StrExcise + "</EXCISEMANUFACTURERTYPE>" + vbCrLf
                End If


                ' The name list carries the godown name first and, when present, the alias as a
                ' second NAME entry.
                strXML = strXML + "<LANGUAGENAME.LIST>" + vbCrLf
                strXML = strXML + "<NAME.LIST TYPE=" + """" + "String" + """" + ">" + vbCrLf
                strXML = strXML + "<NAME>" + strName + "</NAME>" + vbCrLf
                If strGroupAlias <> "" Then
                    strXML = strXML + "<NAME>" + strGroupAlias + "</NAME>" + vbCrLf
                End If
                strXML = strXML + "</NAME.LIST>" + vbCrLf
                strXML = strXML + "<LANGUAGEID>" + "1033" + "</LANGUAGEID>" + vbCrLf
                strXML = strXML + "</LANGUAGENAME.LIST>" + vbCrLf
                strXML = strXML + "</GODOWN>" + vbCrLf
                strXML = strXML + "</TALLYMESSAGE>" + vbCrLf

            Loop

            strXML = strXML + "</REQUESTDATA>" + vbCrLf
            strXML = strXML + "</IMPORTDATA>" + vbCrLf
            strXML = strXML + "</BODY>" + vbCrLf
            strXML = strXML + "</ENVELOPE>"

            ' AsXMlData forces file output regardless of the radio buttons. The timestamp has
            ' one-second resolution, so a second run within the same second finds the file present
            ' and writes nothing.
            If rb_XML.Checked = True Or AsXMlData = True Then

                Dim XMLPATH As String = savePAth + "\Godowns_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"

                If System.IO.File.Exists(XMLPATH) = False Then
                    System.IO.File.WriteAllText(XMLPATH, strXML)
                    EndPrb()

                    If all = True Then
                        Dim newfrm = New Frm_MessageBox
                        newfrm.Text = "Godowns"
                        newfrm.lbl_Message.Text = "Godowns are converted to xml format"
                        newfrm.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Godowns are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked = True Then
                ' Sending passes the envelope, the "Godowns" caption and the batch flag; when
                ' neither output is chosen, the built XML is discarded.
                TallyPushData_Masters(strXML, "Godowns", all)

            Else

            End If

            If vLed = "0" Then

            Else
                If exitStatusG = True Then

                End If
            End If

            ' Restores the original cell text. It must run after the XML is built and before the
            ' sheet is left, or the workbook keeps the entity text.
            undo_change_symbol()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            ' In batch mode, screen updating and alerts stay off so that a following step runs
            ' without redraws or prompts; from the dialog they are restored.
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()

        Catch ex As Exception
            ' On any failure the escaping is still undone and the application state is reset, but
            ' no message is shown for the error itself.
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
    ''' Builds an alter envelope and otherwise follows the same flow as import_Godowns_to_Tally.
    ''' Column A is the existing name used to find the godown, B the new name, C the alias, D the
    ''' parent, E the address, and F and G the excise fields.
    ''' </summary>
    Sub update_Godowns_to_Tally()
        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            ' SortDataInorder moves a row whose new name is still the old name of a later row
            ' below that row, so the rename that frees a name comes first.
            SortDataInorder()
            Dim iDx As Integer
            Dim I As Double
            Dim J As Double
            Dim counter As Integer
            Dim tallyClmn As Double
            Dim tallyRow As Double
            Dim Values, ColumnName, ClmnHdr As String
            Dim imprtfilepath As String = Nothing
            Dim sDate As Double
            Dim xlrow As Double
            Dim xlcolumn As Double
            Dim lastrow As Integer
            Dim Excel_Obj As Object
            Dim strXML As String
            Dim strNewName, strOldName, strGroupAlias, strPrimary As String
            'custom variables
            Dim strPostalDetails As String
            Dim strGstin As String
            Dim StrExcise As String

            Dim SQl, Sql1, Action As String
            Dim shComma As String
            Dim posX, X As Double
            Dim ColumnCnt As Integer = Nothing

            Dim vLedger, beneficiary_nm As String
            Dim trycnt As Double = 1
            Dim ledName As String
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim vLed As Integer = 1
            posX = 0

            shComma = """"
            vLed = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            If vLed = "0" Then MsgBox("NO RECORDS CREATED")

            imprtfilepath = Globals.ThisAddIn.Application.ActiveWorkbook.Path

            '' First part XML Starts Here:
            strXML = "<ENVELOPE>" + vbCrLf
            strXML = strXML + "<HEADER>" + vbCrLf
            strXML = strXML + "<TALLYREQUEST>Import Data</TALLYREQUEST>" + vbCrLf
            strXML = strXML + "</HEADER>" + vbCrLf
            strXML = strXML + "<BODY>" + vbCrLf
            strXML = strXML + "<IMPORTDATA>" + vbCrLf
            strXML = strXML + "<REQUESTDESC>" + vbCrLf
            strXML = strXML + "<REPORTNAME>All Masters</REPORTNAME>" + vbCrLf
            strXML = strXML + "</REQUESTDESC>" + vbCrLf
            strXML = strXML + "<REQUESTDATA>" + vbCrLf

            ' change symbols
            change_symbol()

            sDate = 1
            Do While sDate < vLed
                sDate = sDate + 1

                strNewName = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 2).Value
                strOldName = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 1).Value
                strGroupAlias = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 3).Value

                strPrimary = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 4).Value

                strPostalDetails = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 5).Value
                strGstin = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 6).Value
                StrExcise = Globals.ThisAddIn.Application.ActiveSheet.Cells(sDate, 7).Value


                If strPrimary <> "" Then
                    If strPrimary.Contains("Primary") Then
                        strPrimary = ""
                    End If
                End If

                strXML = strXML + "<TALLYMESSAGE xmlns:UDF='TallyUDF'>" + vbCrLf
                ' The NAME attribute holds the old name with ACTION "Alter", while the inner NAME
                ' and the first name-list entry carry the new name.
                strXML = strXML + "<GODOWN NAME=" + """" + strOldName + """" + " ACTION =" + """" + "Alter" + """" + ">" + vbCrLf

                ' ------------------Changing name---------------------------

                strXML = strXML + "<NAME>" + strNewName + "</NAME>" + vbCrLf
                ' ------------------Changing name---------------------------

                If strPostalDetails <> "" Then
                    strXML = strXML + "<ADDRESS.LIST TYPE=" + """" + "String" + """" + ">" + vbCrLf
                    strXML = strXML + "<ADDRESS>" + strPostalDetails + "</ADDRESS>" + vbCrLf
                    strXML = strXML + "</ADDRESS.LIST>" + vbCrLf
                End If

                If strPrimary <> "" Then
                    strXML = strXML + "<PARENT>" + strPrimary + "</PARENT>" + vbCrLf
                End If

                If strGstin <> "" Then
                    strXML = strXML + "<EXCISEREGISTRATIONTYPE>" + strGstin + "</EXCISEREGISTRATIONTYPE>" + vbCrLf
                End If

                If StrExcise <> "" Then
                    strXML = strXML + "<EXCISEMANUFACTURERTYPE>" + StrExcise + "</EXCISEMANUFACTURERTYPE>" + vbCrLf
                End If

                strXML = strXML + "<LANGUAGENAME.LIST>" + vbCrLf
                strXML = strXML + "<NAME.LIST TYPE=" + """" + "String" + """" + ">" + vbCrLf

                strXML = strXML + "<NAME>" + strNewName + "</NAME>" + vbCrLf
                If strGroupAlias <> "" Then
                    strXML = strXML + "<NAME>" + strGroupAlias + "</NAME>" + vbCrLf
                End If
                strXML = strXML + "</NAME.LIST>" + vbCrLf
                strXML = strXML + "<LANGUAGEID>" + "1033" + "</LANGUAGEID>" + vbCrLf
                strXML = strXML + "</LANGUAGENAME.LIST>" + vbCrLf
                strXML = strXML + "</GODOWN>" + vbCrLf
                strXML = strXML + "</TALLYMESSAGE>" + vbCrLf
            Loop
            strXML = strXML + "</REQUESTDATA>" + vbCrLf
            strXML = strXML + "</IMPORTDATA>" + vbCrLf
            strXML = strXML + "</BODY>" + vbCrLf
            strXML = strXML + "</ENVELOPE>"

            ' Same output choice as the import path, with the same one-second file name.
            If rb_XML.Checked = True Or AsXMlData = True Then

                Dim XMLPATH As String = savePAth + "\Godowns_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"

                If System.IO.File.Exists(XMLPATH) = False Then
                    System.IO.File.WriteAllText(XMLPATH, strXML)
                    EndPrb()

                    If all = True Then
                        Dim newfrm = New Frm_MessageBox
                        newfrm.Text = "Godowns"
                        newfrm.lbl_Message.Text = "Godowns are converted to xml format"
                        newfrm.ShowDialog()
                        exitStatusG = True

                    Else
                        MessageBox.Show("Godowns are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True

                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked = True Then
                TallyPushData_Masters(strXML, "Godowns", all)

            Else

            End If

            If vLed = "0" Then

            Else
                If exitStatusG = True Then

                End If
            End If

            ' Escaping is undone before leaving, exactly as in the import path.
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
    ''' Escapes &amp;, double quotes and &lt; in place across the active sheet's used range with
    ''' Excel's Replace, leaving that range selected; the build methods read the cells only after
    ''' this.
    ''' </summary>
    Protected Sub change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' The ampersand must be escaped before the double quote; in the other order the ampersand
        ' of each new &quot; would become &amp;quot;. This edits the cells in place, so
        ' undo_change_symbol has to run afterwards.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="&lt;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

    End Sub

    Protected Sub undo_change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' Entities are turned back in reverse order with &amp; last. A cell that originally held
        ' the text &quot; is stored as &amp;quot;, which the first two replaces do not match, so
        ' only the final replace turns it back into &quot;.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&lt;", Replacement:="<", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

    End Sub

    ''' <summary>
    ''' Reorders data rows for renames. A temporary column counts, for each row, how often its
    ''' column B value appears in column A of the rows below it. The sheet is then sorted ascending
    ''' on that count until no row shows 1. The helper column is deleted afterwards, and any failure
    ''' is swallowed.
    ''' </summary>
    Protected Sub SortDataInorder()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Globals.ThisAddIn.Application.ActiveSheet.Select()


            Dim wSheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim clmns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim rngs As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


            ' The helper column goes just right of the used range, so it never overwrites data.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, clmns + 1).Value = "count"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, clmns + 1).Select()
            ' Both ends of the range are relative, so AutoFill shifts them per row: row 3 gets
            ' =COUNTIF(A4:A(rngs+1),B3), which only looks at rows below.
            Globals.ThisAddIn.Application.ActiveCell.Formula = "=COUNTIF(A3:A" & rngs & ",B2)"

            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, clmns + 1).Select()
            Dim columnTobeSorted As String
            ' The address of the active cell, for example "$G$2", splits on "$" into "", "G" and
            ' "2", so element 1 is the column letter "G".
            columnTobeSorted = Split(Globals.ThisAddIn.Application.ActiveCell.Address, "$")(1)

            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(columnTobeSorted & "2:" & columnTobeSorted & rngs))
            Globals.ThisAddIn.Application.ActiveSheet.Range(columnTobeSorted & "2:" & columnTobeSorted & rngs).Select()


SameSorting:
            ' Re-read after every sort, because the moved formulas recalculate against the new row
            ' order.
            Dim Dataarray As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(columnTobeSorted & "2:" & columnTobeSorted & rngs).Value
            Dim arrayCollect As New ArrayList
            ' A single data row reads as one value, not an array, and needs no sorting.
            If IsArray(Dataarray) Then
                For Each element In Dataarray
                    arrayCollect.Add(element.ToString)
                Next
            End If

            ' Example: row 2 renames "A" to "B" and row 3 renames "B" to "C". Row 2 counts 1, so
            ' the ascending sort lifts the 0-count row above it. After recalculation both rows
            ' count 0 and the loop ends.
            Do While arrayCollect.Contains("1")
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(wSheetname).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(wSheetname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(columnTobeSorted & "2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(wSheetname).Sort
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & columnTobeSorted & rngs))
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With

                ' Jumps back to rebuild arrayCollect, so the Do While test sees the fresh counts
                ' rather than the stale list.
                GoTo SameSorting
            Loop

            ' Removes the whole helper column once no row counts 1.
            Globals.ThisAddIn.Application.ActiveSheet.Range(columnTobeSorted & ":" & columnTobeSorted).Delete()

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Restores alerts and screen updating before closing, because earlier checks may have left
    ''' them off.
    ''' </summary>
    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The dialog result is not checked, so on cancel the path takes whatever SelectedPath already
    ''' held.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Only shows the folder controls; hiding them is left to rb_TAlly_CheckedChanged.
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

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            ' Opens the "Masters_Godowns.html" topic of the help file in gReHelpFile; a missing
            ' file or topic error is ignored.
            System.Windows.Forms.Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Masters_Godowns.html")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Read only by PerformFunction, which acts on "Import" or "Update".
    ''' </summary>
    Public ActionType As String = Nothing
    ''' <summary>
    ''' Every close puts alerts and screen updating back on, whatever state the build methods left.
    ''' </summary>
    Private Sub Frm_ImportGodowns_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
