' Converts rows of the active Excel worksheet into XML import envelopes for master records (cost
' categories, attendance types, and employees sent as cost centres), either in create form or in
' ACTION="Alter" form. The finished envelope is either written to a timestamped file or handed to
' TallyPushData_Masters for posting. A run starts in btn_Ok_Click, which only creates cost
' categories, or in PerformFunction and the attendance and employee subs, which also set the all
' flag; that flag picks the message form and decides whether screen updating is switched back on.
' Every builder follows one order: reactivate the sheet named in actWorksheet, escape the sheet in
' place with change_symbol, read rows 2 onward into the XML string, pick the output, then run
' undo_change_symbol, select A1 and close the form. The catch path repeats that cleanup, and the
' FormClosed handler turns Excel's screen updating and alerts back on.
Imports System.IO
Imports System.Net
Imports System.Text

Public Class Frm_ImportCostCategory
    ''' <summary>
    ''' Set True by TallyPushData when the server reports errors or the request itself fails; the
    ''' shown code does not read it back.
    ''' </summary>
    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' True when a run comes through PerformFunction or one of the attendance or employee subs. It
    ''' then selects Frm_MessageBox instead of MessageBox.Show, and at the end of a builder it
    ''' leaves ScreenUpdating and DisplayAlerts switched off rather than on. It stays False on the
    ''' btn_Ok_Click path unless an earlier call on the same form instance set it.
    ''' </summary>
    Dim all As Boolean = False
    ''' <summary>
    ''' Public switch read by every builder: when True, the envelope is written to a file even if
    ''' rb_XML is not checked, and it takes precedence over rb_TAlly.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Target folder for XML files. A backslash and the generated file name are appended to it, so
    ''' it must be a folder path with no trailing separator. The browse button fills it, and callers
    ''' can also set it directly.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet that was active when the run began. Builders reactivate it by name because
    ''' CheckIfSampleDataImport selects every worksheet in turn and leaves the last one active.
    ''' </summary>
    Private actWorksheet As String = Nothing
    Public fileNAme As String = Nothing
    ''' <summary>
    ''' Read only by PerformFunction: "Import" runs ImportCostCategory, "Update" runs
    ''' UpdateCostCategory, and any other value, including Nothing, runs neither.
    ''' </summary>
    Public ActionType As String = Nothing

    ''' <summary>
    ''' Entry point for callers that drive the form from code rather than the OK button. It records
    ''' the active sheet and sets all to True before dispatching, so the builder later reactivates
    ''' that sheet and uses the batch-style messages. Any exception is swallowed here. Unlike
    ''' btn_Ok_Click, it runs no emptiness or sample-data checks and does not call StartPrB.
    ''' </summary>
    Sub PerformFunction()
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name()
            all = True
            If ActionType = "Import" Then
                ImportCostCategory()
            ElseIf ActionType = "Update" Then
                UpdateCostCategory()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Posts an XML envelope over HTTP and turns the server's reply into a message. The reply is
    ''' parsed as XML, and its first table supplies the Created, Altered, Combined, Ignored and
    ''' Deleted counts. A success summary is shown only when the reply has no LINEERROR tag and no
    ''' ERRORS count starting with a digit from 1 to 9. Otherwise the counts and line errors are
    ''' shown under a failure prefix and exitStatus is set.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)
        'Returning error massages under Tally Networking.

        Dim _WebRequest As WebRequest = Nothing
        ' PostingString and postData both carry the envelope unchanged; the body sent is exactly
        ' XMLData.
        Dim PostingString As String = ""
        PostingString = XMLData
        _WebRequest = HttpWebRequest.Create("http://localhost:9000")
        DirectCast(_WebRequest, HttpWebRequest).UserAgent = ".NET Framework Example Client"
        _WebRequest.Method = "POST"
        Dim postData As String = PostingString
        ' The body is encoded as UTF-8, and ContentLength is taken from the byte array rather than
        ' the string length, so characters that need several bytes are counted correctly; for
        ' example, a single accented letter counts as two bytes.
        Dim postBytes As Byte() = Encoding.UTF8.GetBytes(postData)
        _WebRequest.ContentType = "application/strXml-www-form-urlencoded"
        _WebRequest.ContentLength = postBytes.Length
        Try
            ' Everything from here on is inside the Try. A refused connection, an HTTP error
            ' status raised by GetResponse, a reply that is not valid XML, or a missing column
            ' name on a DataRow all end in the outer catch. That catch shows the same "Unable to
            ' connect" message whatever the cause.
            Dim postStream As Stream = _WebRequest.GetRequestStream()
            postStream.Write(postBytes, 0, postBytes.Length)
            postStream.Close()
            ' GetResponse is only called after the request stream is written and closed, because
            ' the body has to be complete before the reply is requested.
            Dim _WebResponse As WebResponse = _WebRequest.GetResponse()
            Dim responseDescription As String = DirectCast(_WebResponse, HttpWebResponse).StatusDescription.ToString()
            postStream = _WebResponse.GetResponseStream()
            Dim responseReader As StreamReader = New StreamReader(postStream)
            Dim tallyretruntext As String = responseReader.ReadToEnd().ToString
            Dim indexedPOS As Integer = 0
            ' InStrRev returns the 1-based position of the last "<LINEERROR>" or 0 when the tag is
            ' absent, so indexedPOS = 0 means the reply carries no line error at all.
            indexedPOS = InStrRev(tallyretruntext, "<LINEERROR>")
            Dim xmlString As String = Nothing
            Dim errr As String = Nothing
            errr = ""
            Dim TagsTbl As New DataTable
            xmlString = tallyretruntext
            ' The pattern needs a digit from 1 to 9 straight after "<ERRORS>".
            ' "<ERRORS>0</ERRORS>" does not match, while "<ERRORS>2</ERRORS>" or
            ' "<ERRORS>12</ERRORS>" does, so only a count that begins with a non-zero digit sends
            ' the run to the failure branch.
            Dim flagStatus As Boolean = System.Text.RegularExpressions.Regex.IsMatch(xmlString, "<ERRORS>[1-9]")
            ' The summary branch needs both conditions: no LINEERROR tag and no
            ' ERRORS count above 0. Otherwise the failure branch lists the same counts plus
            ' the error text.
            If indexedPOS = 0 And flagStatus = False Then
                Dim Ds As New DataSet
                ' ReadXml infers tables from the reply text, and Tables(0) is the one expected to
                ' hold the count columns. Indexing a row by a column name that the inferred table
                ' lacks throws, which lands in the outer catch.
                Ds.ReadXml(New StringReader(tallyretruntext))
                TagsTbl = Ds.Tables(0)
                ' Each count that is not the string "0" adds a "Label :value" line. For example,
                ' Created 3, Altered 1 and the rest 0 produce "Created :3" and "Altered :1" on two
                ' lines. When every count is "0", errr stays empty and the dialog shows no text.
                For Each row As DataRow In TagsTbl.Rows
                    If row("Created").ToString <> "0" Then
                        errr = errr & "Created :" & row("Created").ToString & vbCrLf
                    End If
                    If row("Altered").ToString <> "0" Then
                        errr = errr & "Altered :" & row("Altered").ToString & vbCrLf
                    End If
                    If row("Combined").ToString <> "0" Then
                        errr = errr & "Combined :" & row("Combined").ToString & vbCrLf
                    End If
                    If row("Ignored").ToString <> "0" Then
                        errr = errr & "Ignored :" & row("Ignored").ToString & vbCrLf
                    End If
                    If row("Deleted").ToString <> "0" Then
                        errr = errr & "Deleted :" & row("Deleted").ToString & vbCrLf
                    End If
                Next
                ' The reader, response stream and response are closed before any dialog opens, so
                ' the connection is released while the user reads the message.
                responseReader.Close()
                postStream.Close()
                _WebResponse.Close()
                postBytes = Nothing
                responseDescription = Nothing
                tallyretruntext = Nothing
                responseDescription = Nothing
                postStream = Nothing
                ' EndPrb is called on every outcome path of this method (success, server-reported
                ' failure and exception) before a message box appears.
                EndPrb()
                Try
                    ' AppActivate matches a window by its title to bring Excel forward. If no
                    ' window matches it throws, and the empty catch lets the run continue.
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try
                Try
                    ' TopMost and Activate put this form above the now-active Excel window so that
                    ' the following modal message is not hidden behind it; failures are ignored.
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception

                End Try
                ' With all True, the result goes into the custom Frm_MessageBox shown modally;
                ' otherwise a standard information box shows the same text.
                If all Then
                    Dim objFrm_MessageBoxFrm As New Frm_MessageBox()
                    objFrm_MessageBoxFrm.Text = "Cost Categories"
                    objFrm_MessageBoxFrm.lbl_Message.Text = errr
                    objFrm_MessageBoxFrm.ShowDialog()
                Else
                    MessageBox.Show(errr, "Cost Categories", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                ' Failure branch, reached when either a LINEERROR tag exists or the ERRORS count
                ' starts with 1 to 9; the reply is parsed the same way as the success branch.
                Dim dsJson = New DataSet()
                ' This table must also carry a LINEERROR column. Each line error is appended with
                ' "&apos;" turned back into an apostrophe.
                dsJson.ReadXml(New StringReader(xmlString))
                TagsTbl = dsJson.Tables(0)
                For Each row As DataRow In TagsTbl.Rows
                    If row("Created").ToString <> "0" Then
                        errr = errr & "Created :" & row("Created").ToString & vbCrLf
                    End If
                    If row("Altered").ToString <> "0" Then
                        errr = errr & "Altered :" & row("Altered").ToString & vbCrLf
                    End If
                    If row("Combined").ToString <> "0" Then
                        errr = errr & "Combined :" & row("Combined").ToString & vbCrLf
                    End If
                    If row("Ignored").ToString <> "0" Then
                        errr = errr & "Ignored :" & row("Ignored").ToString & vbCrLf
                    End If
                    If row("Deleted").ToString <> "0" Then
                        errr = errr & "Deleted :" & row("Deleted").ToString & vbCrLf
                    End If
                    ' A row without a line error gives an empty string here and adds nothing. The
                    ' apostrophe replacement runs over the whole accumulated text after each line
                    ' error is appended, so earlier lines are covered as well.
                    If row("LINEERROR").ToString <> "" Then
                        errr = errr & "Error :" & row("LINEERROR").ToString & vbCrLf
                        errr = errr.Replace("&apos;", "'")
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
                ' exitStatus is set only here and in the outer catch, so it stays False after a
                ' fully successful post.
                exitStatus = True
                ' The failure text is the fixed prefix followed by the same count lines as the
                ' success branch plus one "Error :" line per row that carries a line error.
                MessageBox.Show("Failed to POST! ," & errr, "Cost Categories", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Reached for network failures and for reply-parsing failures alike; the progress
            ' indicator is ended before the message so it does not stay on screen behind the
            ' dialog.
            EndPrb()
            exitStatus = True
            MessageBox.Show("Unable to connect to the tally server", "Cost Categories", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Escapes, in place across the active sheet's used range, the characters (&amp;, " and &lt;) that would break
    ''' the generated XML. Example: a cell holding R&amp;D "North" becomes R&amp;amp;D
    ''' &amp;quot;North&amp;quot;.
    ''' </summary>
    Protected Sub change_symbol()
        ' Screen updating and alerts are turned off before the used range is selected, so the
        ' three passes over the sheet run without redraws or replace prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The replace calls act on the current Selection, so the used range must be selected first
        ' and the sheet must be active. The passes rewrite the cells themselves, which is why
        ' every builder calls undo_change_symbol afterwards, including on its error path.
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' Ampersand goes first. If the quote were replaced first, the second pass would turn the
        ' new "&quot;" into "&amp;quot;".
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ' Double quotes are escaped because builders insert cell text inside NAME="..."
        ' attributes; an unescaped quote would end the attribute early.
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ' Only these three characters are rewritten; every other character in the cells reaches
        ' the XML string as typed.
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="&lt;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ' The settings are left off on exit; the calling builder or the FormClosed handler decides
        ' when they come back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub
    ''' <summary>
    ''' Reverses change_symbol over the active sheet's used range. It must run after the XML string
    ''' is complete, because the builders read cell values while they are still escaped. A round
    ''' trip preserves text that already looked like an entity: a cell holding "&amp;quot;" is
    ''' escaped to "&amp;amp;quot;". The first pass here finds no "&amp;quot;" inside it, because
    ''' its ampersand is followed by "amp;", so the last pass restores "&amp;quot;".
    ''' </summary>
    Protected Sub undo_change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' This works only on the sheet that is active at the time, so the builders call it while
        ' the sheet reactivated from actWorksheet is still active.
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' The quote entity is turned back first and "&amp;" last, the reverse of the escape
        ' order.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&lt;", Replacement:="<", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ' As in change_symbol, the settings are left off; the builder's closing code sets them.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

    End Sub
    ''' <summary>
    ''' Order matters here. The sheet name is captured before CheckIfSampleDataImport runs, because
    ''' that check selects every worksheet in turn; ImportCostCategory then reactivates the captured
    ''' sheet by name. This path only creates cost categories. Alterations go through
    ''' PerformFunction with ActionType "Update". Exceptions from any step are swallowed.
    ''' </summary>
    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name()
            ' The emptiness result is read through workSheetNotEmpty after
            ' ValidateWorksheetIsNotEmpty has run, so the two must stay in this order.
            ValidateWorksheetIsNotEmpty()
            If Not workSheetNotEmpty Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' In XML mode a folder must be chosen first. The builders write to savePAth, which the
            ' browse button fills from the same dialog as this textbox.
            If rb_XML.Checked And txt_FolderPath.Text = "" Then
                MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' If the user answers anything but Yes, alerts and screen updating are restored and
            ' the form closes before StartPrB or any escaping of the sheet, so nothing needs
            ' undoing.
            If CheckIfSampleDataImport() Then
                If MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> System.Windows.Forms.DialogResult.Yes Then
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            End If
            ' The progress indicator starts only after every check has passed; the builders and
            ' TallyPushData end it with EndPrb on their exit paths.
            StartPrB()
            ' Nothing is built unless rb_CurrentWorksheet is checked; in that case the indicator
            ' started above is left to the code outside this form.
            If rb_CurrentWorksheet.Checked Then
                ImportCostCategory()
            End If
            Try
                AppActivate("Microsoft excel")
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when cell A1 of the active sheet equals "Cost Category Name" exactly; any
    ''' other value or an empty cell gives False.
    ''' </summary>
    Function ValidateIfContainsCostCategory() As Boolean
        ValidateIfContainsCostCategory = False
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Cost Category Name" Then
            ValidateIfContainsCostCategory = True
        End If
        Return ValidateIfContainsCostCategory
    End Function
    ''' <summary>
    ''' Looks across the whole workbook for the shipped sample rows. For each sheet whose A1 is
    ''' "Cost Category Name", rows 2 and 3 each add 1 when they hold "Branch Office" or "Head
    ''' Office" with "No" in column B. The result is True only when the total is exactly 4. Two
    ''' sample sheets give 2 + 2 = 4 and return True, while one such sheet gives 2 and three give 6,
    ''' and both of those return False.
    ''' </summary>
    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            CheckIfSampleDataImport = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim ws_name As String = Nothing
            Dim sheet_last As Integer = 1
            Dim count As Integer = 0
            ' Every worksheet is selected in turn, which changes the active sheet; after the loop
            ' the last worksheet in the workbook stays active.
            sheet_last = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For sheetIndex As Integer = 1 To sheet_last
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetIndex).Select()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Cost Category Name" Then
                    For i As Integer = 2 To 3
                        Dim costCategory As String = ""
                        Dim affectStock As String = ""
                        Try
                            ' An empty cell gives a Nothing value, so ToString throws. The catch
                            ' leaves both strings at "", or leaves only affectStock at "" when
                            ' column A had text. Either way the row does not count.
                            costCategory = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i).Value.ToString
                            affectStock = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & i).Value.ToString
                        Catch ex As Exception

                        End Try
                        If costCategory = "Branch Office" And affectStock = "No" Then
                            count = count + 1
                        ElseIf costCategory = "Head Office" And affectStock = "No" Then
                            count = count + 1
                        End If
                    Next

                End If
            Next
            ' A workbook without any sheet headed "Cost Category Name" gives a count of 0 and
            ' returns False.
            If count = 4 Then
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
    ''' Builds create messages for cost categories from the active sheet. Column A holds the
    ''' category name, B a second name, and C, D and E the affects-stock, allocate-revenue and
    ''' allocate-non-revenue values. Row 1 is treated as the header and rows 2 through the
    ''' used-range row count become one TALLYMESSAGE each. Because rows are addressed as absolute
    ''' sheet rows, this matches the data only when the used range begins in row 1.
    ''' </summary>
    Protected Sub ImportCostCategory()
        Try
            ' Reactivates the sheet captured at the start of the run, because
            ' CheckIfSampleDataImport may have left another sheet active. Every later ActiveSheet
            ' read depends on this.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim costCategoryName As String
            Dim parentName As String
            Dim affectStock As String
            Dim allocateRevenue As String
            Dim allocateNonRevenue As String
            Dim Strxml As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim row_count As Integer = 1
            ' For example, a used range of 4 rows yields rows 2, 3 and 4, which become three
            ' messages.
            row_count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' The message does not stop the run. With a row count of 0 or 1 the loop body never
            ' executes, and an envelope with an empty REQUESTDATA section is still produced and
            ' sent or saved.
            If row_count = CDbl("0") Then
                MsgBox("NO RECORDS CREATED")
            End If
            ' The envelope header, request type and report name are fixed literals and the same in
            ' every builder; only the records inside REQUESTDATA differ.
            Strxml = Strxml & "<ENVELOPE>" & vbCrLf
            Strxml = Strxml & "<HEADER>" & vbCrLf
            Strxml = Strxml & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            Strxml = Strxml & "</HEADER>" & vbCrLf
            Strxml = Strxml & "<BODY>" & vbCrLf
            Strxml = Strxml & "<IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "<REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            Strxml = Strxml & "</REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REQUESTDATA>" & vbCrLf
            ' Escaping happens after the literal header is built and before any cell is read. Cell
            ' values are concatenated into the XML as text, so they must already carry the
            ' escapes; running it later would leave raw "&", quotes or "<" in the envelope.
            change_symbol()
            ' i starts at 1 and is incremented before the reads, so the first row read is 2 and
            ' the last is row_count.
            Dim i As Double = 1
            Dim seq As New List(Of Long)
            Dim slno As Long = 1
            Dim CostCategory_Id As Long = 1
            i = 1
            Do While i < row_count
                i = i + 1
                ' Assigning a cell's Value to a String converts numbers to text, and an empty cell
                ' gives Nothing. In the "<> """ tests below, Nothing compares equal to "", so
                ' empty optional cells leave their element out. When concatenated, Nothing adds no
                ' text.
                costCategoryName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                parentName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                affectStock = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                allocateRevenue = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                allocateNonRevenue = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value
                Strxml = Strxml & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf
                ' The category name goes into both the NAME attribute and the first NAME entry
                ' below, so a quote in it must already have been escaped by change_symbol.
                Strxml = Strxml & "<COSTCATEGORY NAME=""" & costCategoryName & """ RESERVEDNAME="""">" & vbCrLf
                ' The three flag elements are written only when their cell is non-empty, so a
                ' blank cell leaves that setting out of the message entirely rather than sending
                ' an empty value.
                If affectStock <> "" Then
                    Strxml = Strxml & "<AFFECTSSTOCK>" & affectStock & "</AFFECTSSTOCK>" & vbCrLf
                End If
                If allocateRevenue <> "" Then
                    Strxml = Strxml & "<ALLOCATEREVENUE>" & allocateRevenue & "</ALLOCATEREVENUE>" & vbCrLf
                End If
                If allocateNonRevenue <> "" Then
                    Strxml = Strxml & "<ALLOCATENONREVENUE>" & allocateNonRevenue & "</ALLOCATENONREVENUE>" & vbCrLf
                End If
                Strxml = Strxml & "<LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "<NAME.LIST TYPE=""String"">" & vbCrLf
                Strxml = Strxml & "<NAME>" & costCategoryName & "</NAME>" & vbCrLf
                ' Column B is written as a second NAME inside the same NAME.LIST, after the
                ' category name, and only when it is non-empty.
                If parentName <> "" Then
                    Strxml = Strxml & "<NAME>" & parentName & "</NAME>" & vbCrLf
                End If
                Strxml = Strxml & "</NAME.LIST>" & vbCrLf
                Strxml = Strxml & "</LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "</COSTCATEGORY>" & vbCrLf
                Strxml = Strxml & "</TALLYMESSAGE>" & vbCrLf
            Loop
            Strxml = Strxml & "</REQUESTDATA>" & vbCrLf
            Strxml = Strxml & "</IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "</BODY>" & vbCrLf
            Strxml = Strxml & "</ENVELOPE>"
            ' File output wins when rb_XML is checked or AsXMlData is True. Otherwise the envelope
            ' is posted only if rb_TAlly is checked. If neither holds, nothing is sent, but the
            ' cleanup after the branch still runs.
            If rb_XML.Checked Or AsXMlData = True Then
                ' The file name is the prefix plus the current time in dd_MMM_yyyy_HH_mm_ss form,
                ' with the month abbreviation taken from the current culture. Two exports in the
                ' same second produce the same name, and the second one takes the "File already
                ' exists" branch.
                Dim ssavePAth As String = savePAth & "\CostCategory_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not System.IO.File.Exists(ssavePAth) Then
                    System.IO.File.WriteAllText(ssavePAth, Strxml)
                    EndPrb()
                    If all Then
                        Dim objFrm_MessageBoxFrm As New Frm_MessageBox()
                        objFrm_MessageBoxFrm.Text = "Cost Category"
                        objFrm_MessageBoxFrm.lbl_Message.Text = "Cost Categories are converted to xml format"
                        objFrm_MessageBoxFrm.ShowDialog()
                        ' exitStatusG is set only after a successful file write, in either message
                        ' style.
                        exitStatusG = True
                    Else
                        MessageBox.Show("Cost Categories are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    ' An existing file is left untouched and nothing is written; the run still
                    ' goes on to the cleanup below.
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked Then
                ' The caption and the all flag are passed through so the posting routine can title
                ' and style its own messages.
                TallyPushData_Masters(Strxml, "Cost Categories", all)
            End If
            ' Whether or not the GoTo is taken, control reaches jm next, so the cleanup below runs
            ' on every path that does not throw.
            If row_count <> CDbl("0") Then
                If exitStatusG Then
                    GoTo jm
                End If
            End If
' Cleanup shared by all outcomes. The sheet is unescaped first, then A1 is selected so the
' selection made by change_symbol does not remain.
jm:
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            ' With all True the screen settings are left off for the batch caller. Otherwise they
            ' are turned back on here before the form closes.
            If all Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            ' Closing the form raises FormClosed, whose handler turns alerts and screen updating
            ' on.
            Me.Close()
        Catch ex As Exception
            EndPrb()
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all Then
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
    ''' Builds alter messages for existing cost categories. The column layout differs from the
    ''' create form: column A holds the name of the existing category and goes into the NAME
    ''' attribute that identifies it. Column B is the name written in the NAME element and as the
    ''' first NAME.LIST entry, and C is an optional second NAME.LIST entry. D, E and F carry the
    ''' three flags. For example, a row "Old", "New", "" becomes COSTCATEGORY NAME="Old"
    ''' ACTION="Alter" with NAME New.
    ''' </summary>
    Protected Sub UpdateCostCategory()
        Try
            ' Depends on actWorksheet having been set by PerformFunction, which is this method's
            ' only caller in the shown code.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim costCategoryName As String
            Dim parentName As String
            Dim category As String
            Dim affectStock As String
            Dim allocateRevenue As String
            Dim allocateNonRevenue As String
            Dim Strxml As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim row_count As Integer = 1
            row_count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' As in the create builder, a zero count only shows a message; the envelope is still
            ' built and handed on.
            If row_count = CDbl("0") Then
                MsgBox("NO RECORDS CREATED")
            End If
            Strxml = Strxml & "<ENVELOPE>" & vbCrLf
            Strxml = Strxml & "<HEADER>" & vbCrLf
            Strxml = Strxml & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            Strxml = Strxml & "</HEADER>" & vbCrLf
            Strxml = Strxml & "<BODY>" & vbCrLf
            Strxml = Strxml & "<IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "<REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            Strxml = Strxml & "</REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REQUESTDATA>" & vbCrLf
            ' Escaping must happen before the row reads below, for the same reason as in
            ' ImportCostCategory.
            change_symbol()
            Dim i As Double = 1
            Dim seq As New List(Of Long)
            Dim slno As Long = 1
            Dim CostCategory_Id As Long = 1
            i = 1
            Do While i < row_count
                i = i + 1
                costCategoryName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                parentName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                category = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                affectStock = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                allocateRevenue = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value
                allocateNonRevenue = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 6).Value
                Strxml = Strxml & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf
                ' The spaces around "=" in ACTION = "Alter" are valid XML attribute syntax.
                Strxml = Strxml & "<COSTCATEGORY NAME=""" & parentName & """ ACTION = ""Alter"">" & vbCrLf
                Strxml = Strxml & "<NAME>" & costCategoryName & "</NAME>" & vbCrLf
                ' Empty flag cells omit their element, so an alter sends only the settings whose
                ' cells have values.
                If affectStock <> "" Then
                    Strxml = Strxml & "<AFFECTSSTOCK>" & affectStock & "</AFFECTSSTOCK>" & vbCrLf
                End If
                If allocateRevenue <> "" Then
                    Strxml = Strxml & "<ALLOCATEREVENUE>" & allocateRevenue & "</ALLOCATEREVENUE>" & vbCrLf
                End If
                If allocateNonRevenue <> "" Then
                    Strxml = Strxml & "<ALLOCATENONREVENUE>" & allocateNonRevenue & "</ALLOCATENONREVENUE>" & vbCrLf
                End If
                Strxml = Strxml & "<LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "<NAME.LIST TYPE=""String"">" & vbCrLf
                Strxml = Strxml & "<NAME>" & costCategoryName & "</NAME>" & vbCrLf
                ' Column C adds a second NAME entry only when non-empty.
                If category <> "" Then
                    Strxml = Strxml & "<NAME>" & category & "</NAME>" & vbCrLf
                End If
                Strxml = Strxml & "</NAME.LIST>" & vbCrLf
                Strxml = Strxml & "</LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "</COSTCATEGORY>" & vbCrLf
                Strxml = Strxml & "</TALLYMESSAGE>" & vbCrLf
            Loop
            Strxml = Strxml & "</REQUESTDATA>" & vbCrLf
            Strxml = Strxml & "</IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "</BODY>" & vbCrLf
            Strxml = Strxml & "</ENVELOPE>"
            ' Output choice, file naming and the already-exists check are the same as in
            ' ImportCostCategory, including the shared CostCategory_ file prefix.
            If rb_XML.Checked Or AsXMlData = True Then

                Dim ssavePAth As String = savePAth & "\CostCategory_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not System.IO.File.Exists(ssavePAth) Then
                    System.IO.File.WriteAllText(ssavePAth, Strxml)
                    EndPrb()
                    If all Then
                        Dim objFrm_MessageBoxFrm As New Frm_MessageBox()
                        objFrm_MessageBoxFrm.Text = "Cost Category"
                        objFrm_MessageBoxFrm.lbl_Message.Text = "Cost Categories are converted to xml format"
                        objFrm_MessageBoxFrm.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Cost Categories are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked Then
                TallyPushData_Masters(Strxml, "Cost Categories", all)
            End If
            If row_count <> CDbl("0") Then
                If exitStatusG Then
                    GoTo jm
                End If
            End If
' Same cleanup as the create builder: undo the escaping, select A1, set the screen flags by all,
' then close.
jm:
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all Then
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
            If all Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()
        End Try
    End Sub
    'Sub procedure to Import attendance types data into Tally
    'Imports Attendance Types created in Excel file
    Sub ImportAttendanceTypes()
        ' Unlike the cost-category builders, this sub records the active sheet and sets all
        ' itself, so it can be called directly without PerformFunction. Column A is the attendance
        ' type name, B the parent, C the production type, D the period and E the base units.
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name()
            all = True
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim attendanceTypeName As String
            Dim parentName As String
            Dim attProductionType As String
            Dim attPeriod As String
            Dim baseAttTypeforProd As String
            Dim Strxml As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim row_count As Integer = 1
            row_count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' A zero row count only shows a message; an envelope with no records still follows.
            If row_count = CDbl("0") Then
                MsgBox("NO RECORDS CREATED")
            End If
            Strxml = Strxml & "<ENVELOPE>" & vbCrLf
            Strxml = Strxml & "<HEADER>" & vbCrLf
            Strxml = Strxml & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            Strxml = Strxml & "</HEADER>" & vbCrLf
            Strxml = Strxml & "<BODY>" & vbCrLf
            Strxml = Strxml & "<IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "<REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            Strxml = Strxml & "</REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REQUESTDATA>" & vbCrLf
            ' The cells are escaped before any row is read, as in the other builders.
            change_symbol()
            Dim i As Double = 1
            Dim seq As New List(Of Long)
            Dim slno As Long = 1
            Dim CostCategory_Id As Long = 1
            i = 1
            Do While i < row_count
                i = i + 1
                attendanceTypeName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                parentName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                ' An empty column 2 and any value containing "Primary" (case-sensitive) are sent
                ' as an empty PARENT.
                If parentName IsNot Nothing AndAlso parentName.Contains("Primary") Then
                    parentName = ""
                End If
                ' Columns C to E are read as text; empty cells give Nothing, which is written as
                ' an empty element.
                attProductionType = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                attPeriod = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                baseAttTypeforProd = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value
                Strxml = Strxml & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf
                ' Unlike the cost-category builders, every element below is written even when its
                ' cell is empty, so blank cells produce empty PARENT, BASEUNITS, production-type
                ' or period elements.
                Strxml = Strxml & "<ATTENDANCETYPE NAME=""" & attendanceTypeName & """ RESERVEDNAME="""">" & vbCrLf
                ' ISUPDATINGTARGETID and ASORIGINAL are fixed literals and do not depend on the
                ' sheet.
                Strxml = Strxml & "<ISUPDATINGTARGETID>No</ISUPDATINGTARGETID>" & vbCrLf
                Strxml = Strxml & "<PARENT>" & parentName & "</PARENT>" & vbCrLf
                Strxml = Strxml & "<BASEUNITS>" & baseAttTypeforProd & "</BASEUNITS>" & vbCrLf
                Strxml = Strxml & "<ASORIGINAL>Yes</ASORIGINAL>" & vbCrLf
                Strxml = Strxml & "<ATTENDANCEPRODUCTIONTYPE>" & attProductionType & "</ATTENDANCEPRODUCTIONTYPE>" & vbCrLf
                Strxml = Strxml & "<ATTENDANCEPERIOD>" & attPeriod & "</ATTENDANCEPERIOD>" & vbCrLf
                Strxml = Strxml & "<LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "<NAME.LIST TYPE=""String"">" & vbCrLf
                Strxml = Strxml & "<NAME>" & attendanceTypeName & "</NAME>" & vbCrLf
                Strxml = Strxml & "</NAME.LIST>" & vbCrLf
                Strxml = Strxml & "</LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "</ATTENDANCETYPE>" & vbCrLf
                Strxml = Strxml & "</TALLYMESSAGE>" & vbCrLf
            Loop
            Strxml = Strxml & "</REQUESTDATA>" & vbCrLf
            Strxml = Strxml & "</IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "</BODY>" & vbCrLf
            Strxml = Strxml & "</ENVELOPE>"
            If rb_XML.Checked Or AsXMlData = True Then
                ' Files use the AttendanceTypes_ prefix with the same timestamp format, so the
                ' one-second collision rule applies here too.
                Dim ssavePAth As String = savePAth & "\AttendanceTypes_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not System.IO.File.Exists(ssavePAth) Then
                    System.IO.File.WriteAllText(ssavePAth, Strxml)
                    EndPrb()
                    If all Then
                        Dim objFrm_MessageBoxFrm As New Frm_MessageBox()
                        objFrm_MessageBoxFrm.Text = "Attendance Types"
                        objFrm_MessageBoxFrm.lbl_Message.Text = "Attendance Types are converted to xml format"
                        objFrm_MessageBoxFrm.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Attendance Types are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked Then
                ' When posting, the caption "Attendance Types" is passed along with all, which
                ' this sub has already set to True.
                TallyPushData_Masters(Strxml, "Attendance Types", all)
            End If
            If row_count <> CDbl("0") Then
                If exitStatusG Then
                    GoTo jm
                End If
            End If
jm:
            ' Cleanup runs with all True here, so ScreenUpdating and DisplayAlerts are left off by
            ' this branch and turned on by the FormClosed handler when the form closes.
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all Then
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
            If all Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()
        End Try
    End Sub
    'Sub procedure to Update attendance types data into Tally
    'Updates Attendance Types created in Excel file
    Sub UpdateAttendanceTypes()
        ' Builds alter messages for attendance types, keyed on column A. That name fills the NAME
        ' attribute, the NAME element and the NAME.LIST entry, so the message carries no separate
        ' new name. Column C is the parent, D the production type, E the period and F the base
        ' units.
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name()
            all = True
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim attendanceTypeName As String
            Dim parentName As String
            Dim costCategory As String
            Dim attProductionType As String
            Dim attPeriod As String
            Dim baseAttTypeforProd As String
            Dim Strxml As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim row_count As Integer = 1
            row_count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If row_count = CDbl("0") Then
                MsgBox("NO RECORDS CREATED")
            End If
            Strxml = Strxml & "<ENVELOPE>" & vbCrLf
            Strxml = Strxml & "<HEADER>" & vbCrLf
            Strxml = Strxml & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            Strxml = Strxml & "</HEADER>" & vbCrLf
            Strxml = Strxml & "<BODY>" & vbCrLf
            Strxml = Strxml & "<IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "<REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            Strxml = Strxml & "</REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REQUESTDATA>" & vbCrLf
            change_symbol()
            Dim i As Double = 1
            Dim seq As New List(Of Long)
            Dim slno As Long = 1
            Dim CostCategory_Id As Long = 1
            i = 1
            Do While i < row_count
                i = i + 1
                attendanceTypeName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                costCategory = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                parentName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                ' The same "Primary" rule as the create form applies, here to column C.
                If parentName IsNot Nothing AndAlso parentName.Contains("Primary") Then
                    parentName = ""
                End If
                attProductionType = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                attPeriod = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value
                baseAttTypeforProd = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 6).Value
                Strxml = Strxml & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf
                ' The same value is used to find the record and as its name, so an alter through
                ' this sub changes the other fields but keeps the name.
                Strxml = Strxml & "<ATTENDANCETYPE NAME=""" & attendanceTypeName & """ ACTION = ""Alter"">" & vbCrLf
                Strxml = Strxml & "<NAME>" & attendanceTypeName & "</NAME>" & vbCrLf
                Strxml = Strxml & "<ISUPDATINGTARGETID>No</ISUPDATINGTARGETID>" & vbCrLf
                Strxml = Strxml & "<PARENT>" & parentName & "</PARENT>" & vbCrLf
                Strxml = Strxml & "<BASEUNITS>" & baseAttTypeforProd & "</BASEUNITS>" & vbCrLf
                Strxml = Strxml & "<ASORIGINAL>Yes</ASORIGINAL>" & vbCrLf
                Strxml = Strxml & "<ATTENDANCEPRODUCTIONTYPE>" & attProductionType & "</ATTENDANCEPRODUCTIONTYPE>" & vbCrLf
                Strxml = Strxml & "<ATTENDANCEPERIOD>" & attPeriod & "</ATTENDANCEPERIOD>" & vbCrLf
                Strxml = Strxml & "<LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "<NAME.LIST TYPE=""String"">" & vbCrLf
                Strxml = Strxml & "<NAME>" & attendanceTypeName & "</NAME>" & vbCrLf
                Strxml = Strxml & "</NAME.LIST>" & vbCrLf
                Strxml = Strxml & "</LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "</ATTENDANCETYPE>" & vbCrLf
                Strxml = Strxml & "</TALLYMESSAGE>" & vbCrLf
            Loop
            Strxml = Strxml & "</REQUESTDATA>" & vbCrLf
            Strxml = Strxml & "</IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "</BODY>" & vbCrLf
            Strxml = Strxml & "</ENVELOPE>"
            If rb_XML.Checked Or AsXMlData = True Then

                ' File naming is shared with ImportAttendanceTypes, so an import and an update in
                ' the same second collide.
                Dim ssavePAth As String = savePAth & "\AttendanceTypes_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not System.IO.File.Exists(ssavePAth) Then
                    System.IO.File.WriteAllText(ssavePAth, Strxml)
                    EndPrb()
                    If all Then
                        Dim objFrm_MessageBoxFrm As New Frm_MessageBox()
                        objFrm_MessageBoxFrm.Text = "Attendance Types"
                        objFrm_MessageBoxFrm.lbl_Message.Text = "Attendance Types are converted to xml format"
                        objFrm_MessageBoxFrm.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Attendance Types are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked Then
                TallyPushData_Masters(Strxml, "Attendance Types", all)
            End If
            If row_count <> CDbl("0") Then
                If exitStatusG Then
                    GoTo jm
                End If
            End If
jm:
            ' Same cleanup order as the other builders: undo escaping, select A1, set the screen
            ' flags, close.
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all Then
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
            If all Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()
        End Try
    End Sub

    'Sub procedure to Import employee info data into Tally
    'Imports Employee Info created in Excel file
    Sub ImportEmployeeInfo()
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name()
            all = True
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim empName As String
            Dim costCategory As String
            Dim empCategory As String
            Dim mailingName As String
            Dim employeeDisplayName As String
            Dim effectiveDateStr As String
            Dim originalDateOfJoinStr As String
            Dim ESIJoiningStr As String
            Dim PFJoiningStr As String
            Dim bankDetails As String
            Dim branchOffice As String
            Dim costCentre As String
            Dim designation As String
            Dim PFAccNo As String
            Dim panNumber As String
            Dim gender As String
            Dim emailId As String
            Dim bankAccountNo As String
            Dim bankBranch As String
            Dim FpfAccountNumber As String
            ' Date variables are declared once outside the loop; converting an empty cell's
            ' Nothing gives Date.MinValue, which is what the checks below look for.
            Dim effectiveDate As Date = Nothing
            Dim originalDateOfJoin As Date = Nothing
            Dim ESIJoining As Date = Nothing
            Dim PFJoining As Date = Nothing


            Dim Strxml As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim row_count As Integer = 1
            row_count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If row_count = CDbl("0") Then
                MsgBox("NO RECORDS CREATED")
            End If
            Strxml = Strxml & "<ENVELOPE>" & vbCrLf
            Strxml = Strxml & "<HEADER>" & vbCrLf
            Strxml = Strxml & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            Strxml = Strxml & "</HEADER>" & vbCrLf
            Strxml = Strxml & "<BODY>" & vbCrLf
            Strxml = Strxml & "<IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "<REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            Strxml = Strxml & "</REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REQUESTDATA>" & vbCrLf
            ' Escaping before the reads also covers name, email and bank fields, which are written
            ' as element text.
            change_symbol()
            Dim i As Double = 1
            Dim seq As New List(Of Long)
            Dim slno As Long = 1
            Dim CostCategory_Id As Long = 1
            i = 1
            Do While i < row_count
                i = i + 1
                empName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                costCategory = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                ' Same rule as the attendance parent: an empty column 2 and any value containing
                ' "Primary" are sent as an empty PARENT.
                If costCategory IsNot Nothing AndAlso costCategory.Contains("Primary") Then
                    costCategory = ""
                End If
                empCategory = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                mailingName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                employeeDisplayName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value

                Try
                    effectiveDate = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 6).Value
                    ' Month and day are padded to two digits. For example, month 3 and day 9 give
                    ' the four-digit year followed by "0309".
                    Dim year As String = effectiveDate.Year.ToString()
                    Dim month As String = effectiveDate.Month.ToString()
                    Dim day As String = effectiveDate.Day.ToString()
                    If Len(month) = 1 Then
                        effectiveDateStr = year & "0" & month
                    Else
                        effectiveDateStr = year & month
                    End If
                    If Len(day) = 1 Then
                        effectiveDateStr = effectiveDateStr & "0" & day
                    Else
                        effectiveDateStr = effectiveDateStr & day
                    End If
                Catch ex As Exception

                End Try
                ' These strings are cleared at the start of every row. A row whose date cell is
                ' empty or holds text that cannot convert then sends an empty element instead of
                ' the previous employee's date.
                originalDateOfJoinStr = ""
                ESIJoiningStr = ""
                PFJoiningStr = ""
                Try
                    ' A cell holding text that cannot convert to Date throws here, and the empty
                    ' catch leaves the string "". An empty cell converts to Date.MinValue instead.
                    originalDateOfJoin = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 7).Value
                    ' Exit Try skips the formatting for an empty cell. Without it, Date.MinValue
                    ' has year 1, month 1 and day 1, and would be sent as "10101".
                    If originalDateOfJoin = Date.MinValue Then Exit Try
                    Dim year As String = originalDateOfJoin.Year.ToString()
                    Dim month As String = originalDateOfJoin.Month.ToString()
                    Dim day As String = originalDateOfJoin.Day.ToString()
                    If Len(month) = 1 Then
                        originalDateOfJoinStr = year & "0" & month
                    Else
                        originalDateOfJoinStr = year & month
                    End If
                    If Len(day) = 1 Then
                        originalDateOfJoinStr = originalDateOfJoinStr & "0" & day
                    Else
                        originalDateOfJoinStr = originalDateOfJoinStr & day
                    End If
                Catch ex As Exception

                End Try
                Try
                    ESIJoining = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 8).Value
                    Dim year As String = ESIJoining.Year.ToString()
                    Dim month As String = ESIJoining.Month.ToString()
                    Dim day As String = ESIJoining.Day.ToString()
                    If Len(month) = 1 Then
                        ESIJoiningStr = year & "0" & month
                    Else
                        ESIJoiningStr = year & month
                    End If
                    If Len(day) = 1 Then
                        ESIJoiningStr = ESIJoiningStr & "0" & day
                    Else
                        ESIJoiningStr = ESIJoiningStr & day
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' The PF joining date follows the same rules: an empty cell leaves "", and an
                    ' unconvertible value is caught and also leaves "".
                    PFJoining = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 9).Value
                    If PFJoining = Date.MinValue Then Exit Try
                    Dim year As String = PFJoining.Year.ToString()
                    Dim month As String = PFJoining.Month.ToString()
                    Dim day As String = PFJoining.Day.ToString()
                    If Len(month) = 1 Then
                        PFJoiningStr = year & "0" & month
                    Else
                        PFJoiningStr = year & month
                    End If
                    If Len(day) = 1 Then
                        PFJoiningStr = PFJoiningStr & "0" & day
                    Else
                        PFJoiningStr = PFJoiningStr & day
                    End If
                Catch ex As Exception

                End Try
                ' Columns J to T are read as text; empty cells give Nothing and produce empty
                ' elements, since none of these fields is conditional.
                bankDetails = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 10).Value
                branchOffice = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 11).Value
                costCentre = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 12).Value
                designation = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 13).Value
                PFAccNo = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 14).Value
                panNumber = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 15).Value
                gender = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 16).Value
                emailId = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 17).Value
                bankAccountNo = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 18).Value
                bankBranch = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 19).Value
                FpfAccountNumber = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 20).Value
                Strxml = Strxml & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf
                ' Column A names the cost centre in both the NAME attribute and the NAME.LIST
                ' entry.
                Strxml = Strxml & "<COSTCENTRE NAME=""" & empName & """ RESERVEDNAME="""">" & vbCrLf
                Strxml = Strxml & "<MAILINGNAME.LIST TYPE=""String"">" & vbCrLf
                Strxml = Strxml & " <MAILINGNAME>" & mailingName & "</MAILINGNAME>" & vbCrLf
                Strxml = Strxml & "</MAILINGNAME.LIST>" & vbCrLf
                Strxml = Strxml & "<DATEOFJOIN>" & originalDateOfJoinStr & "</DATEOFJOIN>" & vbCrLf
                Strxml = Strxml & "<PFJOININGDATE>" & PFJoiningStr & "</PFJOININGDATE>" & vbCrLf
                ' Column B goes to PARENT after the "Primary" rule, and column C goes to CATEGORY.
                Strxml = Strxml & "<PARENT>" & costCategory & "</PARENT>" & vbCrLf
                Strxml = Strxml & "<CATEGORY>" & empCategory & "</CATEGORY>" & vbCrLf
                Strxml = Strxml & "<BANKDETAILS>" & bankDetails & "</BANKDETAILS>" & vbCrLf
                ' Column K is written to FUNCTION and column L to LOCATION; the element names
                ' differ from the variable names.
                Strxml = Strxml & " <FUNCTION>" & branchOffice & "</FUNCTION>" & vbCrLf
                Strxml = Strxml & "<LOCATION>" & costCentre & "</LOCATION>" & vbCrLf
                Strxml = Strxml & "<DESIGNATION>" & designation & "</DESIGNATION>" & vbCrLf
                Strxml = Strxml & "<PFACCOUNTNUMBER>" & PFAccNo & "</PFACCOUNTNUMBER>" & vbCrLf
                Strxml = Strxml & "<PANNUMBER>" & panNumber & "</PANNUMBER>" & vbCrLf
                Strxml = Strxml & "<GENDER>" & gender & "</GENDER>" & vbCrLf
                Strxml = Strxml & "<EMAILID>" & emailId & "</EMAILID>" & vbCrLf
                Strxml = Strxml & "<BANKACCOUNTNUMBER>" & bankAccountNo & "</BANKACCOUNTNUMBER>" & vbCrLf
                Strxml = Strxml & "<BANKBRANCH>" & bankBranch & "</BANKBRANCH>" & vbCrLf
                Strxml = Strxml & "<FPFACCOUNTNUMBER>" & FpfAccountNumber & "</FPFACCOUNTNUMBER>" & vbCrLf
                Strxml = Strxml & "<EMPDISPLAYNAME>" & employeeDisplayName & "</EMPDISPLAYNAME>" & vbCrLf
                ' These five elements are fixed literals: every employee record is marked for
                ' payroll, not for job costing, and not as an employee group.
                Strxml = Strxml & "<ASORIGINAL>Yes</ASORIGINAL>" & vbCrLf
                Strxml = Strxml & "<AFFECTSSTOCK>No</AFFECTSSTOCK>" & vbCrLf
                Strxml = Strxml & "<FORPAYROLL>Yes</FORPAYROLL>" & vbCrLf
                Strxml = Strxml & "<FORJOBCOSTING>No</FORJOBCOSTING>" & vbCrLf
                Strxml = Strxml & "<ISEMPLOYEEGROUP>No</ISEMPLOYEEGROUP>" & vbCrLf
                Strxml = Strxml & "<LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "<NAME.LIST TYPE=""String"">" & vbCrLf
                Strxml = Strxml & "<NAME>" & empName & "</NAME>" & vbCrLf
                Strxml = Strxml & "</NAME.LIST>" & vbCrLf
                Strxml = Strxml & "</LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "</COSTCENTRE>" & vbCrLf
                Strxml = Strxml & "</TALLYMESSAGE>" & vbCrLf
            Loop
            Strxml = Strxml & "</REQUESTDATA>" & vbCrLf
            Strxml = Strxml & "</IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "</BODY>" & vbCrLf
            Strxml = Strxml & "</ENVELOPE>"
            If rb_XML.Checked Or AsXMlData = True Then
                ' Files use the EmployeeInfo_ prefix with the same timestamp format as the other
                ' builders.
                Dim ssavePAth As String = savePAth & "\EmployeeInfo_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not System.IO.File.Exists(ssavePAth) Then
                    System.IO.File.WriteAllText(ssavePAth, Strxml)
                    EndPrb()
                    If all Then
                        Dim objFrm_MessageBoxFrm As New Frm_MessageBox()
                        objFrm_MessageBoxFrm.Text = "Employee Info"
                        objFrm_MessageBoxFrm.lbl_Message.Text = "Employee Info are converted to xml format"
                        objFrm_MessageBoxFrm.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Employee Info are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked Then
                ' Posting passes the caption "Employee Info" along with all.
                TallyPushData_Masters(Strxml, "Employee Info", all)
            End If
            If row_count <> CDbl("0") Then
                If exitStatusG Then
                    GoTo jm
                End If
            End If
jm:
            ' Cleanup undoes the escaping before closing, so the employee sheet returns to its
            ' original text.
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all Then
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
            If all Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()
        End Try
    End Sub

    'Sub procedure to Update Employee Info data into Tally
    'Updates Employee Info created in Excel file
    Sub UpdateEmployeeInfo()
        ' Builds alter messages for employee cost centres with the same 20-column layout as
        ' ImportEmployeeInfo. Column A supplies both the record to alter and its name, so the
        ' update keeps the employee's name and replaces the other fields from the row.
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name()
            all = True
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim empName As String
            Dim empNameAlias As String
            Dim costCategory As String
            Dim empCategory As String
            Dim mailingName As String
            Dim employeeDisplayName As String
            Dim effectiveDateStr As String
            Dim originalDateOfJoinStr As String
            Dim ESIJoiningStr As String
            Dim PFJoiningStr As String
            Dim bankDetails As String
            Dim branchOffice As String
            Dim costCentre As String
            Dim designation As String
            Dim PFAccNo As String
            Dim panNumber As String
            Dim gender As String
            Dim emailId As String
            Dim bankAccountNo As String
            Dim bankBranch As String
            Dim FpfAccountNumber As String
            Dim effectiveDate As Date = Nothing
            Dim originalDateOfJoin As Date = Nothing
            Dim ESIJoining As Date = Nothing
            Dim PFJoining As Date = Nothing


            Dim Strxml As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim row_count As Integer = 1
            row_count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If row_count = CDbl("0") Then
                MsgBox("NO RECORDS CREATED")
            End If
            Strxml = Strxml & "<ENVELOPE>" & vbCrLf
            Strxml = Strxml & "<HEADER>" & vbCrLf
            Strxml = Strxml & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            Strxml = Strxml & "</HEADER>" & vbCrLf
            Strxml = Strxml & "<BODY>" & vbCrLf
            Strxml = Strxml & "<IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "<REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            Strxml = Strxml & "</REQUESTDESC>" & vbCrLf
            Strxml = Strxml & "<REQUESTDATA>" & vbCrLf
            change_symbol()
            Dim i As Double = 1
            Dim seq As New List(Of Long)
            Dim slno As Long = 1
            Dim CostCategory_Id As Long = 1
            i = 1
            Do While i < row_count
                i = i + 1
                ' empNameAlias and empName both read column A, so the NAME attribute, NAME element
                ' and NAME.LIST entry all carry the same value.
                empNameAlias = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                empName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                costCategory = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                If costCategory IsNot Nothing AndAlso costCategory.Contains("Primary") Then
                    costCategory = ""
                End If
                empCategory = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                mailingName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                employeeDisplayName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value

                Try
                    effectiveDate = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 6).Value
                    Dim year As String = effectiveDate.Year.ToString()
                    Dim month As String = effectiveDate.Month.ToString()
                    Dim day As String = effectiveDate.Day.ToString()
                    If Len(month) = 1 Then
                        effectiveDateStr = year & "0" & month
                    Else
                        effectiveDateStr = year & month
                    End If
                    If Len(day) = 1 Then
                        effectiveDateStr = effectiveDateStr & "0" & day
                    Else
                        effectiveDateStr = effectiveDateStr & day
                    End If
                Catch ex As Exception

                End Try
                ' Per-row clearing keeps a previous row's dates from carrying over, as in the
                ' create form.
                originalDateOfJoinStr = ""
                ESIJoiningStr = ""
                PFJoiningStr = ""
                Try
                    originalDateOfJoin = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 7).Value
                    ' The MinValue check keeps an empty join-date cell from being sent as "10101".
                    If originalDateOfJoin = Date.MinValue Then Exit Try
                    Dim year As String = originalDateOfJoin.Year.ToString()
                    Dim month As String = originalDateOfJoin.Month.ToString()
                    Dim day As String = originalDateOfJoin.Day.ToString()
                    If Len(month) = 1 Then
                        originalDateOfJoinStr = year & "0" & month
                    Else
                        originalDateOfJoinStr = year & month
                    End If
                    If Len(day) = 1 Then
                        originalDateOfJoinStr = originalDateOfJoinStr & "0" & day
                    Else
                        originalDateOfJoinStr = originalDateOfJoinStr & day
                    End If
                Catch ex As Exception

                End Try
                Try
                    ESIJoining = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 8).Value
                    Dim year As String = ESIJoining.Year.ToString()
                    Dim month As String = ESIJoining.Month.ToString()
                    Dim day As String = ESIJoining.Day.ToString()
                    If Len(month) = 1 Then
                        ESIJoiningStr = year & "0" & month
                    Else
                        ESIJoiningStr = year & month
                    End If
                    If Len(day) = 1 Then
                        ESIJoiningStr = ESIJoiningStr & "0" & day
                    Else
                        ESIJoiningStr = ESIJoiningStr & day
                    End If
                Catch ex As Exception

                End Try
                Try
                    PFJoining = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 9).Value
                    If PFJoining = Date.MinValue Then Exit Try
                    Dim year As String = PFJoining.Year.ToString()
                    Dim month As String = PFJoining.Month.ToString()
                    Dim day As String = PFJoining.Day.ToString()
                    If Len(month) = 1 Then
                        PFJoiningStr = year & "0" & month
                    Else
                        PFJoiningStr = year & month
                    End If
                    If Len(day) = 1 Then
                        PFJoiningStr = PFJoiningStr & "0" & day
                    Else
                        PFJoiningStr = PFJoiningStr & day
                    End If
                Catch ex As Exception

                End Try
                bankDetails = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 10).Value
                branchOffice = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 11).Value
                costCentre = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 12).Value
                designation = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 13).Value
                PFAccNo = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 14).Value
                panNumber = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 15).Value
                gender = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 16).Value
                emailId = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 17).Value
                bankAccountNo = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 18).Value
                bankBranch = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 19).Value
                FpfAccountNumber = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 20).Value
                Strxml = Strxml & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbCrLf
                ' The record is located by the column A name with ACTION = "Alter"; every element
                ' below is sent, empty or not, so blank cells send empty values for those fields.
                Strxml = Strxml & "<COSTCENTRE NAME=""" & empName & """ ACTION = ""Alter"">" & vbCrLf
                Strxml = Strxml & "<NAME>" & empNameAlias & "</NAME>" & vbCrLf
                Strxml = Strxml & "<MAILINGNAME.LIST TYPE=""String"">" & vbCrLf
                Strxml = Strxml & " <MAILINGNAME>" & mailingName & "</MAILINGNAME>" & vbCrLf
                Strxml = Strxml & "</MAILINGNAME.LIST>" & vbCrLf
                Strxml = Strxml & "<DATEOFJOIN>" & originalDateOfJoinStr & "</DATEOFJOIN>" & vbCrLf
                Strxml = Strxml & "<PFJOININGDATE>" & PFJoiningStr & "</PFJOININGDATE>" & vbCrLf
                Strxml = Strxml & "<PARENT>" & costCategory & "</PARENT>" & vbCrLf
                Strxml = Strxml & "<CATEGORY>" & empCategory & "</CATEGORY>" & vbCrLf
                Strxml = Strxml & "<BANKDETAILS>" & bankDetails & "</BANKDETAILS>" & vbCrLf
                Strxml = Strxml & " <FUNCTION>" & branchOffice & "</FUNCTION>" & vbCrLf
                Strxml = Strxml & "<LOCATION>" & costCentre & "</LOCATION>" & vbCrLf
                Strxml = Strxml & "<DESIGNATION>" & designation & "</DESIGNATION>" & vbCrLf
                Strxml = Strxml & "<PFACCOUNTNUMBER>" & PFAccNo & "</PFACCOUNTNUMBER>" & vbCrLf
                Strxml = Strxml & "<PANNUMBER>" & panNumber & "</PANNUMBER>" & vbCrLf
                Strxml = Strxml & "<GENDER>" & gender & "</GENDER>" & vbCrLf
                Strxml = Strxml & "<EMAILID>" & emailId & "</EMAILID>" & vbCrLf
                Strxml = Strxml & "<BANKACCOUNTNUMBER>" & bankAccountNo & "</BANKACCOUNTNUMBER>" & vbCrLf
                Strxml = Strxml & "<BANKBRANCH>" & bankBranch & "</BANKBRANCH>" & vbCrLf
                Strxml = Strxml & "<FPFACCOUNTNUMBER>" & FpfAccountNumber & "</FPFACCOUNTNUMBER>" & vbCrLf
                Strxml = Strxml & "<EMPDISPLAYNAME>" & employeeDisplayName & "</EMPDISPLAYNAME>" & vbCrLf
                Strxml = Strxml & "<ASORIGINAL>Yes</ASORIGINAL>" & vbCrLf
                Strxml = Strxml & "<AFFECTSSTOCK>No</AFFECTSSTOCK>" & vbCrLf
                Strxml = Strxml & "<FORPAYROLL>Yes</FORPAYROLL>" & vbCrLf
                Strxml = Strxml & "<FORJOBCOSTING>No</FORJOBCOSTING>" & vbCrLf
                Strxml = Strxml & "<ISEMPLOYEEGROUP>No</ISEMPLOYEEGROUP>" & vbCrLf
                Strxml = Strxml & "<LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "<NAME.LIST TYPE=""String"">" & vbCrLf
                Strxml = Strxml & "<NAME>" & empNameAlias & "</NAME>" & vbCrLf
                Strxml = Strxml & "</NAME.LIST>" & vbCrLf
                Strxml = Strxml & "</LANGUAGENAME.LIST>" & vbCrLf
                Strxml = Strxml & "</COSTCENTRE>" & vbCrLf
                Strxml = Strxml & "</TALLYMESSAGE>" & vbCrLf
            Loop
            Strxml = Strxml & "</REQUESTDATA>" & vbCrLf
            Strxml = Strxml & "</IMPORTDATA>" & vbCrLf
            Strxml = Strxml & "</BODY>" & vbCrLf
            Strxml = Strxml & "</ENVELOPE>"
            If rb_XML.Checked Or AsXMlData = True Then

                ' File naming is shared with ImportEmployeeInfo, so an import and an update in the
                ' same second produce the same file name.
                Dim ssavePAth As String = savePAth & "\EmployeeInfo_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not System.IO.File.Exists(ssavePAth) Then
                    System.IO.File.WriteAllText(ssavePAth, Strxml)
                    EndPrb()
                    If all Then
                        Dim objFrm_MessageBoxFrm As New Frm_MessageBox()
                        objFrm_MessageBoxFrm.Text = "Employee Info"
                        objFrm_MessageBoxFrm.lbl_Message.Text = "Employee Info are converted to xml format"
                        objFrm_MessageBoxFrm.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Employee Info are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked Then
                TallyPushData_Masters(Strxml, "Employee Info", all)
            End If
            If row_count <> CDbl("0") Then
                If exitStatusG Then
                    GoTo jm
                End If
            End If
jm:
            ' Cleanup mirrors the other builders; with all True the screen flags are left to the
            ' FormClosed handler.
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Me.Close()
        Catch ex As Exception
            ' Exceptions are handled silently apart from ending progress, unescaping the sheet and
            ' closing.
            EndPrb()
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all Then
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
    ''' Copies the dialog's SelectedPath into both the textbox and savePAth, the field the builders
    ''' append file names to.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Each handler acts only when its own button becomes checked, so the two radio buttons
    ''' together decide whether the folder controls are shown.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Choosing direct posting hides the folder controls; savePAth keeps any folder chosen earlier.
    ''' </summary>
    Private Sub rb_TAlly_CheckedChanged(sender As Object, e As EventArgs) Handles rb_TAlly.CheckedChanged
        If rb_TAlly.Checked Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Opens the cost-category topic of the help file named by gReHelpFile; any failure to open it
    ''' is ignored.
    ''' </summary>
    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Masters_CostCategory.html")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Cancel restores Excel's alerts and screen updating before closing, since the earlier checks
    ''' may have turned them off.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs whenever the form closes, including through the Me.Close calls at the end of each
    ''' builder. It turns alerts and screen updating back on, so the user is not left with a frozen
    ''' Excel window.
    ''' </summary>
    Private Sub Frm_ImportCostCategory_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
