' Turns the rows of an Excel worksheet of measurement units into one XML import envelope, then
' either saves it as a file or hands it to GlobalFunctions.TallyPushData_Masters. btn_Ok_Click,
' the interactive path, and PerformFunction, for a caller that first sets ActionType, AsXMlData
' and savePAth, both lead to ImportUnits; an "Update" action leads to AlterUnits instead. Each of
' these reactivates the sheet named in actWorksheet and reorders its rows with SortDataInorder and
' SortDataInorder2. It then escapes XML symbols inside the cells with change_symbol, builds the
' envelope row by row and routes it by the radio buttons or AsXMlData. Finally it calls
' undo_change_symbol and closes the form. The all flag decides which message form is used and
' whether Excel's screen updating and alerts are left off.
Imports System.IO
Imports System.Net
Imports Microsoft.Office.Interop
Public Class Frm_ImportUnits
    ''' <summary>
    ''' Set True by TallyPushData when the post throws or when the server's reply reports errors.
    ''' </summary>
    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' Batch flag, set True only by PerformFunction. When it is set, results appear in
    ''' Frm_MessageBox instead of a standard MessageBox, and the import methods leave ScreenUpdating
    ''' and DisplayAlerts off at the end.
    ''' </summary>
    Dim all As Boolean = False
    ''' <summary>
    ''' When True, the import methods write the XML file even if rb_XML is unchecked, so a caller of
    ''' PerformFunction can choose file output without the form's controls.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder for the XML file. It is filled by btn_BrowseForFolder_Click or by a caller, and
    ''' joined to the file name with a backslash.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet to read. It is captured before any other sheet gets selected, so
    ''' ImportUnits and AlterUnits can reactivate that sheet by name.
    ''' </summary>
    Dim actWorksheet As String = Nothing
    Public fileNAme As String = Nothing
    ''' <summary>
    ''' Chooses the work in PerformFunction: "Import" runs ImportUnits and "Update" runs AlterUnits.
    ''' The comparison is case-sensitive, and any other value does nothing.
    ''' </summary>
    Public ActionType As String = Nothing

    ''' <summary>
    ''' Batch entry point. It skips the empty-sheet, folder and sample-data checks of btn_Ok_Click
    ''' and does not start the progress bar; any exception that escapes the chosen method is
    ''' discarded.
    ''' </summary>
    Public Sub PerformFunction()
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            all = True
            If (ActionType = "Import") Then
                ImportUnits()
            ElseIf (ActionType = "Update") Then
                AlterUnits()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Case-insensitive check that cell A1 of the active sheet holds the header "Unit Name"; for
    ''' example, "UNIT NAME" passes too.
    ''' </summary>
    Function ValidateIfContainsUnitName() As Boolean
        Dim containsUnitname As Boolean = False
        If LCase(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value) = LCase("Unit Name") Then

            containsUnitname = True

        End If

        Return containsUnitname
    End Function
    ''' <summary>
    ''' Posts an XML string and reports the server's counters. A reply judged successful is parsed
    ''' into a DataSet, and the nonzero counters of each row of its first table are listed in one
    ''' message. A rejected reply shows the same counters plus LINEERROR after "Failed to POST,".
    ''' Any exception, including a column missing from the reply, ends in the "Unable to connect"
    ''' message.
    ''' </summary>
    Private Sub TallyPushData(XMLData As String)
        Dim webReq As WebRequest = Nothing

        Dim msgBody As String = ""

        msgBody = XMLData

        ' HttpWebRequest.Create returns the base WebRequest type, so the cast on the next line is
        ' needed to reach UserAgent.
        webReq = HttpWebRequest.Create("http://localhost:9000")
        CType(webReq, HttpWebRequest).UserAgent = ".NET Framework Example Client"
        webReq.Method = "POST"


        Dim postData As String = msgBody
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)

        webReq.ContentType = "application/strXml-www-form-urlencoded"
        ' ContentLength must be the UTF-8 byte count, not the string length. A value containing
        ' one "é" adds one character but two bytes, and a length taken from the string would cut
        ' the body short.
        webReq.ContentLength = byteArray.Length


        Try
            Dim fileStream As Stream

            ' The body is written and its stream closed before GetResponse, which completes the
            ' request and waits for the reply.
            fileStream = webReq.GetRequestStream()
            fileStream.Write(byteArray, 0, byteArray.Length)
            fileStream.Close()
            Dim response As WebResponse = webReq.GetResponse()
            Dim status As String = DirectCast(response, HttpWebResponse).StatusDescription.ToString()
            fileStream = response.GetResponseStream()
            Dim sr As New StreamReader(fileStream)
            ' The whole reply is read as text so it can be searched as a string and also parsed as
            ' XML.
            Dim responseString As String = sr.ReadToEnd().ToString()
            Dim isExists As Integer = 0

            ' The response counts as a success only when it has no <LINEERROR> and an ERRORS
            ' count of 0.
            isExists = InStrRev(responseString, "<LINEERROR>")


            Dim dststr As String = Nothing
            Dim chkstr As Boolean
            Dim display As String = Nothing
            display = ""
            Dim dsty As New DataTable()

            dststr = responseString
            ' InStrRev returns 0 when "<LINEERROR>" is absent. The pattern matches an ERRORS
            ' element whose count starts with a nonzero digit: "<ERRORS>0</ERRORS>" does not
            ' match, while "<ERRORS>2" and "<ERRORS>10" do.
            chkstr = System.Text.RegularExpressions.Regex.IsMatch(dststr, "<ERRORS>[1-9]")

            ' Success branch. For example, a reply row with Created 3, Altered 0 and Ignored 1
            ' adds "Created :3" and "Ignored :1" to the message, each followed by CR LF, and skips
            ' Altered.
            If isExists = 0 And chkstr = False Then
                Dim dataSet As New DataSet()
                ' ReadXml infers the tables from the reply, and Tables(0) is taken as the one
                ' holding the counters. If any of the five counter columns is absent, the row
                ' lookup throws into the outer handler.
                dataSet.ReadXml(New StringReader(responseString))

                dsty = dataSet.Tables(0)


                For Each row As DataRow In dsty.Rows

                    If row("Created").ToString <> "0" Then
                        display += "Created :" + row("Created").ToString + Chr(13) + Chr(10)
                    End If


                    If row("Altered").ToString <> "0" Then
                        display += "Altered :" + row("Altered").ToString + Chr(13) + Chr(10)
                    End If

                    If row("Combined").ToString <> "0" Then
                        display += "Combined :" + row("Combined").ToString + Chr(13) + Chr(10)
                    End If

                    If row("Ignored").ToString <> "0" Then
                        display += "Ignored :" + row("Ignored").ToString + Chr(13) + Chr(10)
                    End If

                    If row("Deleted").ToString <> "0" Then
                        display += "Deleted :" + row("Deleted").ToString + Chr(13) + Chr(10)
                    End If

                Next

                sr.Close()
                fileStream.Close()
                response.Close()

                byteArray = Nothing
                status = Nothing
                responseString = Nothing
                status = Nothing
                fileStream = Nothing
                EndPrb()
                Try
                    ' AppActivate finds the window by its title; when no window matches, the
                    ' exception is ignored. Raising this form with TopMost and Activate afterwards
                    ' puts the result dialog above the workbook.
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception

                End Try
                ' Batch runs report through Frm_MessageBox, and interactive runs through the
                ' standard MessageBox.
                If (all) Then
                    Dim messageBox As New Frm_MessageBox()
                    messageBox.Text = "Units"
                    messageBox.lbl_Message.Text = display
                    messageBox.ShowDialog()
                Else
                    MessageBox.Show(display, "Units", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            Else

                ' Failure branch: the reply is parsed the same way and each row's LINEERROR text
                ' is added. A reply without a LINEERROR column therefore throws into the outer
                ' handler, which shows the connection message instead.
                Dim dataSet2 As New DataSet()
                dataSet2.ReadXml(New StringReader(responseString))

                dsty = dataSet2.Tables(0)


                For Each row As DataRow In dsty.Rows

                    If row("Created").ToString <> "0" Then
                        display += "Created :" + row("Created").ToString + Chr(13) + Chr(10)
                    End If


                    If row("Altered").ToString <> "0" Then
                        display += "Altered :" + row("Altered").ToString + Chr(13) + Chr(10)
                    End If

                    If row("Combined").ToString <> "0" Then
                        display += "Combined :" + row("Combined").ToString + Chr(13) + Chr(10)
                    End If

                    If row("Ignored").ToString <> "0" Then
                        display += "Ignored :" + row("Ignored").ToString + Chr(13) + Chr(10)
                    End If

                    If row("Deleted").ToString <> "0" Then
                        display += "Deleted :" + row("Deleted").ToString + Chr(13) + Chr(10)
                    End If
                    If (row("LINEERROR").ToString <> "") Then
                        display += "Error :" + row("LINEERROR").ToString + Chr(13) + Chr(10)
                    End If

                Next


                EndPrb()
                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception

                End Try

                ' exitStatus records the rejection here, just as the outer handler records a
                ' failed connection.
                exitStatus = True
                MessageBox.Show("Failed to POST," + display + "", "Units", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' Reached for network errors and also for parsing or column errors in the reply, so
            ' the same message covers all of them.
            EndPrb()
            exitStatus = True
            MessageBox.Show("Unable to connect to the tally server", "Units", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


    End Sub
    ''' <summary>
    ''' Escapes &amp;, " and &lt; in the cells of the sheet itself, so values copied into the XML string
    ''' are already escaped. The sheet stays changed until undo_change_symbol runs.
    ''' </summary>
    Protected Sub change_symbol()
        ' Selecting the whole used range makes the following Selection.Replace calls act on every
        ' used cell. LookAt xlPart replaces each occurrence inside a cell, so "A&B" becomes
        ' "A&amp;B".
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()

        ' The ampersand must be escaped before the quote. Otherwise the "&" inside each new
        ' "&quot;" would itself become "&amp;quot;".
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
        SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Excel.XlLookAt.xlPart, _
            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
            ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="&lt;", LookAt:=Excel.XlLookAt.xlPart, _
            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
            ReplaceFormat:=False)

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

    End Sub

    ''' <summary>
    ''' Acts on whichever sheet is active. It must run after the XML has been built, and the import
    ''' methods call it on both their normal and their error paths.
    ''' </summary>
    Protected Sub undo_change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()

        ' Reverses change_symbol in the opposite order, so "&quot;" is read before "&amp;" turns
        ' back into "&".
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=Excel.XlLookAt.xlPart, _
            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
            ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&lt;", Replacement:="<", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
        SearchFormat:=False, ReplaceFormat:=False)
        ' Done last: restoring "&amp;" earlier would turn a cell that first held the text "&lt;"
        ' (escaped to "&amp;lt;") into "&lt;" and then into "<", instead of giving back "&lt;".
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
        SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' Interactive entry point. It records the active sheet first because CheckIfSampleDataImport
    ''' selects every sheet in turn and leaves the last one active. It then refuses an empty sheet
    ''' or an XML run without a folder, and asks before importing sample data. After that it starts
    ''' the progress bar and runs ImportUnits. Any exception is discarded.
    ''' </summary>
    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The check reports through the shared flag GlobalFunctions.workSheetNotEmpty, which
            ' is read on the next line.
            GlobalFunctions.ValidateWorksheetIsNotEmpty()
            If GlobalFunctions.workSheetNotEmpty = False Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Only the folder text is checked here. ImportUnits builds the path from savePAth,
            ' which the browse handler fills together with this text box.
            If (rb_XML.Checked = True And txt_FolderPath.Text = "") Then
                MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            If CheckIfSampleDataImport() = True Then
                ' Declining turns back on the Excel settings that CheckIfSampleDataImport switched
                ' off, then closes the form without importing.
                If MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> DialogResult.Yes Then
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    Me.Close()
                    Return
                End If
            End If
            StartPrB()
            ' Nothing runs when rb_CurrentWorksheet is unchecked, and this button never reaches
            ' AlterUnits.
            If (rb_CurrentWorksheet.Checked) Then
                ImportUnits()
            End If
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            Try
                AppActivate("Microsoft excel")
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Scans every sheet of the active workbook whose A1 is exactly "Unit Name" (case-sensitive,
    ''' unlike ValidateIfContainsUnitName). On each, it tests rows 2 and 3 for the sample rows "Box"
    ''' and "Dys", where B must contain "Days". The match count runs across all sheets, and the
    ''' result is True only when it totals exactly 2. One sample sheet gives 2, so True; two sample
    ''' sheets give 4, so False.
    ''' </summary>
    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            CheckIfSampleDataImport = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim columnName As String = Nothing

            Dim totalRecords As Integer = 1
            Dim sampleDataCount As Integer = 0
            Dim description As String
            Dim exampleData As String

            totalRecords = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count

            For ctr As Integer = 1 To totalRecords
                ' Selecting each sheet changes the active sheet, so callers must capture
                ' actWorksheet before calling this.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ctr).Select()


                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Unit Name" Then
                    Dim rowcount As Integer = 2
                    Do While (rowcount <= 3)
                        description = ""
                        exampleData = ""
                        ' An empty cell's Value is Nothing, so ToString throws. The exception is
                        ' swallowed and the cell counts as an empty string, which matches neither
                        ' sample name.
                        Try

                            description = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowcount).Value.ToString
                            exampleData = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & rowcount).Value.ToString

                        Catch ex As Exception

                        End Try

                        If (description = "Box") And exampleData.Contains("") Then
                            sampleDataCount += 1
                        ElseIf (description = "Dys") And exampleData.Contains("Days") Then
                            sampleDataCount += 1
                        End If

                        rowcount += 1
                    Loop

                End If

            Next
            If sampleDataCount = 2 Then
                CheckIfSampleDataImport = True
            End If

            Return CheckIfSampleDataImport
        Catch ex As Exception
            ' On error the message is shown and the function falls through, returning the False
            ' assigned at its start.
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Could not identify column name in the template.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Function

    Protected Sub ImportUnits()
        Try
            'Load sheet in which data is there

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()

            ' Sorting must come before change_symbol and before any row is read, since it reorders
            ' rows and adds, then deletes, a helper column.
            SortDataInorder()
            SortDataInorder2()
            Dim uniName As String

            Dim textToWrite As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim uname, reser, oname, gst, decp, base, muliplier As String

            Dim conver As String
            Dim xv As Double

            Dim Totalcols As Integer = 1
            ' The row count of UsedRange doubles as the last row index; the loop below reads rows
            ' 2 through this number.
            Totalcols = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' The string "0" is converted for the comparison. The message does not stop the run,
            ' so the envelope is still built with no units in it.
            If Totalcols = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If

            textToWrite &= "<ENVELOPE>" & vbCrLf
            textToWrite &= "<HEADER>" & vbCrLf
            textToWrite &= "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            textToWrite &= "</HEADER>" & vbCrLf
            textToWrite &= "<BODY>" & vbCrLf
            textToWrite &= "<IMPORTDATA>" & vbCrLf
            textToWrite &= "<REQUESTDESC>" & vbCrLf
            textToWrite &= "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            textToWrite &= "</REQUESTDESC>" & vbCrLf
            textToWrite &= "<REQUESTDATA>" & vbCrLf
            textToWrite &= "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf


            ' Escaping happens in the cells themselves before any value is read. Every value
            ' copied below, including the one placed inside the NAME attribute, already has its
            ' ampersands, quotes and "<" escaped.
            change_symbol()
            xv = 1

            Dim myList As New List(Of Long)

            Dim abc As Long = 1
            Dim pqr As Long = 1

            xv = 1
            ' xv is increased before each read, so rows 2 through Totalcols are processed. With
            ' Totalcols 4 the rows read are 2, 3 and 4; with only a header row the loop body never
            ' runs.
            While xv < Totalcols
                xv = xv + 1
                uniName = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 1).Value

                ' An empty cell gives Nothing, which VB string comparison treats as equal to "".
                ' The optional tags below are therefore skipped for blank cells.
                uname = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 2).Value
                reser = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 3).Value

                oname = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 4).Value
                gst = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 5).Value
                decp = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 6).Value
                base = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 7).Value
                muliplier = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 8).Value
                conver = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 9).Value
                ' Case-sensitive: only the exact text "Yes" gives a simple unit. "yes", a blank or
                ' any other value falls to the compound branch.
                If uname = "Yes" Then


                    ' RESERVEDNAME is written empty in both branches. For the name Box the element
                    ' opens as <UNIT NAME="Box" RESERVEDNAME="">.
                    textToWrite &= "<UNIT NAME=" & Chr(34) & uniName & Chr(34) & " RESERVEDNAME=""" & """>"
                    textToWrite &= "<NAME>" & uniName & "</NAME>"
                    If reser <> "" Then
                        textToWrite &= "<ORIGINALNAME>" & reser & "</ORIGINALNAME>"
                    End If
                    If oname <> "" Then
                        textToWrite &= "<ASORIGINAL>" & oname & "</ASORIGINAL>"
                    End If
                    If gst <> "" Then
                        textToWrite &= "<ISGSTEXCLUDED>" & gst & "</ISGSTEXCLUDED>"
                    End If
                    textToWrite &= "<ISSIMPLEUNIT>Yes</ISSIMPLEUNIT>"
                    If decp <> "" Then
                        textToWrite &= "<DECIMALPLACES>" & decp & "</DECIMALPLACES>"

                    End If
                    textToWrite &= "</UNIT>"

                Else

                    ' Compound branch: same opening as above, plus the base, additional and
                    ' conversion columns, and ISSIMPLEUNIT set to No.
                    textToWrite &= "<UNIT NAME=" & Chr(34) & uniName & Chr(34) & " RESERVEDNAME=""" & """>"
                    textToWrite &= "<NAME>" & uniName & "</NAME>"
                    If reser <> "" Then
                        textToWrite &= "<ORIGINALNAME>" & reser & "</ORIGINALNAME>"
                    End If
                    If base <> "" Then
                        textToWrite &= "<BASEUNITS>" & base & "</BASEUNITS>"
                    End If

                    If muliplier <> "" Then
                        textToWrite &= "<ADDITIONALUNITS>" & muliplier & "</ADDITIONALUNITS>"
                    End If
                    If oname <> "" Then
                        textToWrite &= "<ASORIGINAL>" & oname & "</ASORIGINAL>"
                    End If
                    If gst <> "" Then
                        textToWrite &= "<ISGSTEXCLUDED>" & gst & "</ISGSTEXCLUDED>"
                    End If
                    textToWrite &= "<ISSIMPLEUNIT>No</ISSIMPLEUNIT>"
                    If conver <> "" Then
                        textToWrite &= "<CONVERSION>" & conver & "</CONVERSION>"
                    End If
                    If decp <> "" Then
                        textToWrite &= "<DECIMALPLACES>" & decp & "</DECIMALPLACES>"
                    End If
                    textToWrite &= "</UNIT>"
                End If


            End While


            textToWrite &= "</TALLYMESSAGE>" & vbCrLf
            textToWrite &= "</REQUESTDATA>" & vbCrLf
            textToWrite &= "</IMPORTDATA>" & vbCrLf
            textToWrite &= "</BODY>" & vbCrLf
            textToWrite &= "</ENVELOPE>"

            ' AsXMlData forces file output whatever the radio buttons say, and file output takes
            ' precedence over rb_TAlly.
            If rb_XML.Checked = True Or AsXMlData = True Then
                ' The time stamp has one-second resolution in day, month abbreviation, year, hour,
                ' minute, second order. Two runs within the same second get the same path, and the
                ' second one reports "File already exists".
                Dim path As String = savePAth + "\" + "Units_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"

                ' This text is added only once to the file.
                If Not File.Exists(path) Then

                    File.WriteAllText(path, textToWrite)
                    EndPrb()

                    If (all) Then
                        Dim messageBox As New Frm_MessageBox()
                        messageBox.Text = "Units"
                        messageBox.lbl_Message.Text = "Units are converted to xml format"
                        messageBox.ShowDialog()
                        ' exitStatusG is set only after the file has been written; the "File
                        ' already exists" branch leaves it unchanged.
                        GlobalFunctions.exitStatusG = True
                    Else
                        MessageBox.Show("Units are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        GlobalFunctions.exitStatusG = True

                    End If
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            ElseIf rb_TAlly.Checked = True Then

                ' The envelope, the caption and the all flag are passed on, and no message is
                ' shown here for this route.
                GlobalFunctions.TallyPushData_Masters(textToWrite, "Units", all)
            End If


            ' Runs before the form closes so the sheet gets back its original characters. The
            ' error handler below repeats the same cleanup.
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

            ' A batch run leaves both settings off, while an interactive run turns them back on.
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()

        Catch ex As Exception
            ' The error path repeats the normal cleanup, so the sheet is unescaped and the form
            ' closed either way, after the error text is shown.
            EndPrb()
            MessageBox.Show("Units could not be imported: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
    Protected Sub AlterUnits()

        Try

            'Load sheet in which data is there
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()

            SortDataInorder()
            SortDataInorder2()
            Dim uniName, alterName As String

            Dim textToWrite As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim uname, reser, oname, gst, decp, base, muliplier As String

            Dim conver As String
            Dim xv As Double

            Dim Totalcols As Integer = 1
            Totalcols = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If Totalcols = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If

            textToWrite &= "<ENVELOPE>" & vbCrLf
            textToWrite &= "<HEADER>" & vbCrLf
            textToWrite &= "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            textToWrite &= "</HEADER>" & vbCrLf
            textToWrite &= "<BODY>" & vbCrLf
            textToWrite &= "<IMPORTDATA>" & vbCrLf
            textToWrite &= "<REQUESTDESC>" & vbCrLf
            textToWrite &= "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            textToWrite &= "</REQUESTDESC>" & vbCrLf
            textToWrite &= "<REQUESTDATA>" & vbCrLf
            textToWrite &= "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf


            change_symbol()
            xv = 1

            Dim myList As New List(Of Long)

            Dim abc As Long = 1
            Dim pqr As Long = 1

            xv = 1
            While xv < Totalcols
                xv = xv + 1
                uniName = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 2).Value
                ' For example, A "Nos" and B "Numbers" give <UNIT NAME="Nos"  ACTION="Alter">
                ' followed by <NAME>Numbers</NAME>.
                alterName = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 1).Value
                uname = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 3).Value
                reser = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 4).Value

                oname = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 5).Value
                gst = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 6).Value
                decp = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 7).Value
                base = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 8).Value
                muliplier = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 9).Value
                conver = Globals.ThisAddIn.Application.ActiveSheet.Cells(xv, 10).Value
                ' As in ImportUnits, only the exact text "Yes", here in column C, gives a simple
                ' unit.
                If uname = "Yes" Then


                    textToWrite &= "<UNIT NAME=" & Chr(34) & alterName & Chr(34) & "  ACTION=" & Chr(34) & "Alter" & Chr(34) & ">" & vbCrLf
                    textToWrite &= "<NAME>" & uniName & "</NAME>" & vbCrLf

                    If reser <> "" Then
                        textToWrite &= "<ORIGINALNAME>" & reser & "</ORIGINALNAME>" & vbCrLf
                    End If
                    If oname <> "" Then
                        textToWrite &= "<ASORIGINAL>" & oname & "</ASORIGINAL>" & vbCrLf
                    End If
                    If gst <> "" Then
                        textToWrite &= "<ISGSTEXCLUDED>" & gst & "</ISGSTEXCLUDED>" & vbCrLf
                    End If
                    textToWrite &= "<ISSIMPLEUNIT>Yes</ISSIMPLEUNIT>" & vbCrLf
                    If decp <> "" Then
                        textToWrite &= "<DECIMALPLACES>" & decp & "</DECIMALPLACES>" & vbCrLf

                    End If
                    textToWrite &= "</UNIT>" & vbCrLf

                Else

                    textToWrite = textToWrite & "<UNIT NAME=" & Chr(34) & alterName & Chr(34) & "  ACTION=" & Chr(34) & "Alter" & Chr(34) & ">" & vbCrLf
                    textToWrite = textToWrite & "<NAME>" & uniName & "</NAME>" & vbCrLf

                    If reser <> "" Then
                        textToWrite = textToWrite + "<ORIGINALNAME>" & reser & "</ORIGINALNAME>" & vbCrLf
                    End If
                    If base <> "" Then
                        textToWrite = textToWrite + "<BASEUNITS>" & base & "</BASEUNITS>" & vbCrLf
                    End If

                    If muliplier <> "" Then
                        textToWrite = textToWrite + "<ADDITIONALUNITS>" & muliplier & "</ADDITIONALUNITS>" & vbCrLf
                    End If
                    If oname <> "" Then
                        textToWrite = textToWrite + "<ASORIGINAL>" & oname & "</ASORIGINAL>" & vbCrLf
                    End If
                    If gst <> "" Then
                        textToWrite = textToWrite + "<ISGSTEXCLUDED>" & gst & "</ISGSTEXCLUDED>" & vbCrLf
                    End If
                    textToWrite = textToWrite + "<ISSIMPLEUNIT>No</ISSIMPLEUNIT>" & vbCrLf
                    If conver <> "" Then
                        textToWrite = textToWrite + "<CONVERSION>" & conver & "</CONVERSION>" & vbCrLf
                    End If
                    If decp <> "" Then
                        textToWrite = textToWrite + "<DECIMALPLACES>" & decp & "</DECIMALPLACES>" & vbCrLf
                    End If
                    textToWrite = textToWrite + "</UNIT>" & vbCrLf
                End If


            End While


            textToWrite &= "</TALLYMESSAGE>" & vbCrLf


            textToWrite &= "</REQUESTDATA>" & vbCrLf
            textToWrite &= "</IMPORTDATA>" & vbCrLf
            textToWrite &= "</BODY>" & vbCrLf
            textToWrite &= "</ENVELOPE>"


            ' File naming matches ImportUnits, so an import and an alter run in the same second
            ' compete for one path.
            If rb_XML.Checked = True Or AsXMlData = True Then
                Dim pathString As String = savePAth + "\" + "Units_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"

                ' This text is added only once to the file.
                If Not File.Exists(pathString) Then

                    File.WriteAllText(pathString, textToWrite)
                    EndPrb()
                    If (all) Then
                        Dim messageBox As New Frm_MessageBox()
                        messageBox.Text = "Units"
                        messageBox.lbl_Message.Text = "Units are converted to xml format"
                        messageBox.ShowDialog()
                        GlobalFunctions.exitStatusG = True
                    Else
                        MessageBox.Show("Units are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        GlobalFunctions.exitStatusG = True

                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            ElseIf rb_TAlly.Checked = True Then
                GlobalFunctions.TallyPushData_Masters(textToWrite, "Units", all)
            End If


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
            MessageBox.Show("Units could not be altered: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
    ''' Reorders the data rows using a helper column of counts, placed just right of the used range
    ''' and headed "count". Row 2 gets COUNTIF(A3:A&lt;last&gt;,G2), and AutoFill shifts both
    ''' references down, so each row counts the rows below it whose column A equals its own column
    ''' G. Rows are sorted by that count ascending, which moves rows whose G value is still named
    ''' further down after the others. Any exception is swallowed, and the caller reads the rows as
    ''' they then stand.
    ''' </summary>
    Protected Sub SortDataInorder()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.Select()
            Dim sheetname As String = ""
            sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name

            Dim lastColumn As Integer = 1
            Dim rowCount As Integer = 1
            lastColumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            rowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lastColumn + 1).Value = "count"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, lastColumn + 1).Select()

            Globals.ThisAddIn.Application.ActiveCell.Formula = "=COUNTIF(A3:A" & rowCount & ",G2)"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, lastColumn + 1).Select()
            ' For example, with 9 used columns the helper lands in column 10. Its address "$J$2"
            ' splits on "$" into "", "J" and "2", so index 1 gives the letter J.
            Dim countColumn As String = Split(Globals.ThisAddIn.Application.ActiveCell.Address, "$")(1)

            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & "2:" & countColumn & rowCount))

            Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & "2:" & countColumn & rowCount).Select()
Loop1:

            ' Re-entered after each sort. Reading Value again picks up the counts recalculated for
            ' the new row order.
            Dim ModArray As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & "2:" & countColumn & rowCount).Value

            ' Store Values in Array List
            Dim ArrayObj As New ArrayList

            ' A single data row reads as one value, not an array, and needs no sorting.
            If IsArray(ModArray) Then
                For Each element As Object In ModArray
                    ArrayObj.Add(element.ToString())
                Next
            End If

            Do While ArrayObj.Contains("1")

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetname).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & "2"), _
            SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, _
            DataOption:=Excel.XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetname).Sort
                    ' The sort range runs from row 2 to the helper column, so each row moves as a
                    ' whole and the header stays in place.
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & countColumn & rowCount))
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
                GoTo Loop1
            Loop

            ' Deleting the whole helper column returns the sheet to its original columns before
            ' the import methods read the rows.
            Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & ":" & countColumn).Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same procedure as SortDataInorder, but the COUNTIF compares column A against column H
    ''' instead of G; the import methods run it second.
    ''' </summary>
    Protected Sub SortDataInorder2()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.Select()
            Dim sheetname As String = ""
            sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name

            Dim lastColumn As Integer = 1
            Dim rowCount As Integer = 1
            lastColumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            rowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lastColumn + 1).Value = "count"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, lastColumn + 1).Select()

            Globals.ThisAddIn.Application.ActiveCell.Formula = "=COUNTIF(A3:A" & rowCount & ",H2)"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, lastColumn + 1).Select()
            Dim countColumn As String = Split(Globals.ThisAddIn.Application.ActiveCell.Address, "$")(1)

            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & "2:" & countColumn & rowCount))

            Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & "2:" & countColumn & rowCount).Select()
Loop1:

            Dim ModArray As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & "2:" & countColumn & rowCount).Value

            ' Store Values in Array List
            Dim ArrayObj As New ArrayList

            ' A single data row reads as one value, not an array, and needs no sorting.
            If IsArray(ModArray) Then
                For Each element As Object In ModArray
                    ArrayObj.Add(element.ToString())
                Next
            End If

            Do While ArrayObj.Contains("1")

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetname).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & "2"), _
            SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, _
            DataOption:=Excel.XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetname).Sort
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & countColumn & rowCount))
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
                GoTo Loop1
            Loop

            Globals.ThisAddIn.Application.ActiveSheet.Range(countColumn & ":" & countColumn).Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes the form without changing any Excel setting.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' SelectedPath is copied whichever way the dialog closes. An empty path then makes
    ''' btn_Ok_Click refuse an XML run.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Only shows the folder controls. rb_TAlly_CheckedChanged hides them, so together the two
    ''' handlers match the controls to the chosen output.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If (rb_XML.Checked = True) Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    Private Sub rb_TAlly_CheckedChanged(sender As Object, e As EventArgs) Handles rb_TAlly.CheckedChanged
        If (rb_TAlly.Checked = True) Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the Masters_Units.html topic of the help file named by gReHelpFile; any error while
    ''' opening it is ignored.
    ''' </summary>
    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Masters_Units.html")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Turns Excel's alerts and screen updating back on before closing, since
    ''' CheckIfSampleDataImport switches both off and does not restore them when it succeeds.
    ''' </summary>
    Private Sub btn_Cancel_Click1(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' Whenever this event is raised, both settings go back on, whichever path closed the form,
    ''' including after a batch run switched them off.
    ''' </summary>
    Private Sub Frm_ImportUnits_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
