' Turns the rows of the active Excel worksheet into an XML import envelope of stock groups, then
' either saves it as a file or hands it to GlobalFunctions.TallyPushData_Masters to be posted.
' btn_Ok_Click (interactive) and PerformFunction (batch, with all set True) both record the active
' sheet name in actWorksheet before anything else. The import or update routine then reactivates
' that sheet, escapes XML-special characters in the cells themselves with change_symbol, and reads
' row 2 onward into one XML string. It restores the cells with undo_change_symbol on both the
' normal path and the exception path. The all flag decides between Frm_MessageBox and plain
' message boxes, and whether Excel's screen updating and alerts are switched back on.
' TallyPushData posts XML over HTTP by itself and turns the counts in the reply into a readable
' summary.
Imports System.Net
Imports System.IO
Imports System.Xml
Imports System.Text
Imports Excel = Microsoft.Office.Interop.Excel
Public Class Frm_ImportStockItems
    ''' <summary>
    ''' Set to True by TallyPushData when the reply reports errors or when the request throws.
    ''' </summary>
    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' True only after PerformFunction has run. In that mode results go to Frm_MessageBox, and
    ''' ScreenUpdating and DisplayAlerts stay off after a run. Otherwise a MessageBox is used and
    ''' both settings are turned back on.
    ''' </summary>
    Dim all As Boolean = False
    ''' <summary>
    ''' When True, this forces the save-to-file branch even if rb_XML is not checked. It is tested
    ''' before rb_TAlly, so it wins over a checked rb_TAlly.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder that receives the XML file. It is set by btn_BrowseForFolder_Click, or directly by a
    ''' caller before PerformFunction. The export file name is joined to it with a backslash.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet that was active when the run began. It is captured before
    ''' CheckIfSampleDataImport, which selects every sheet in turn and leaves a different one
    ''' active. The import and update routines reactivate it before reading any cell.
    ''' </summary>
    Dim actWorksheet As String = Nothing
    Public fileNAme As String = Nothing
    ''' <summary>
    ''' "Import" or "Update" picks the routine in PerformFunction. Any other value, including
    ''' Nothing, makes PerformFunction do nothing.
    ''' </summary>
    Public ActionType As String = Nothing

    ''' <summary>
    ''' Returns True only when cell A1 of the active sheet equals "Stock Group Name". This is the
    ''' same header that CheckIfSampleDataImport uses to recognise a stock group sheet. The result
    ''' is carried in the function-name variable, which starts as False.
    ''' </summary>
    Function ValidateIfcontainsstockGroup() As Boolean
        ValidateIfcontainsstockGroup = False
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Stock Group Name" Then
            ValidateIfcontainsstockGroup = True
        End If
        Return ValidateIfcontainsstockGroup

    End Function

    ''' <summary>
    ''' Posts the given XML as a UTF-8 request body and reads the whole reply as one string. Both
    ''' the success branch and the failure branch parse the reply into a DataSet and list every
    ''' nonzero count from its first table. The failure branch also lists LINEERROR text and sets
    ''' exitStatus. Any exception in the Try, whether from connecting, writing or parsing, ends in
    ''' the outer Catch with the connection message.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)
        Dim tallyPush As System.Net.WebRequest = Nothing

        Dim strXml As String = ""
        strXml = XMLData
        tallyPush = System.Net.WebRequest.Create("http://localhost:9000")
        DirectCast(tallyPush, HttpWebRequest).UserAgent = ".NET Framework Example Client"
        tallyPush.Method = "POST"
        Dim xmlStr As String = strXml
        ' ContentLength must be the byte count, not the character count. In UTF-8 a character such
        ' as "é" takes 2 bytes, so xmlStr.Length would report too little for non-ASCII names.
        Dim xmlArray As Byte() = System.Text.Encoding.UTF8.GetBytes(xmlStr)
        tallyPush.ContentType = "application/strXml-www-form-urlencoded"
        tallyPush.ContentLength = xmlArray.Length
        ' Write the XML to request's body
        Try
            Dim dataStream As Stream = tallyPush.GetRequestStream()
            dataStream.Write(xmlArray, 0, xmlArray.Length)
            ' Closing the request stream completes the body before GetResponse sends the request
            ' and waits for the reply.
            dataStream.Close()
            ' Retrieve the response from Tally
            Dim statusCode As System.Net.WebResponse = tallyPush.GetResponse()
            Dim responseString As String = DirectCast(statusCode, HttpWebResponse).StatusDescription.ToString()
            dataStream = statusCode.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd().ToString()
            Dim instrrev As Integer
            instrrev = 0
            ' InStrRev returns 0 when the tag is absent, and otherwise its 1-based position. Only
            ' zero versus nonzero matters below.
            instrrev = Microsoft.VisualBasic.Strings.InStrRev(responseFromServer, "<LINEERROR>")

            Dim xmlText As String = Nothing
            Dim xmlText1 As String = Nothing
            xmlText1 = ""
            Dim detailsTable = New DataTable
            xmlText = responseFromServer

            Dim skip As Boolean
            ' The pattern needs a digit from 1 to 9 right after the tag. "<ERRORS>0</ERRORS>" does
            ' not match, while "<ERRORS>2" or "<ERRORS>12" does.
            skip = System.Text.RegularExpressions.Regex.IsMatch(xmlText, "<ERRORS>[1-9]")

            ' The response counts as a success only with no LINEERROR tag and an
            ' ERRORS count of 0.
            If instrrev = 0 And skip = False Then

                Dim tf As New DataSet()
                tf.ReadXml(New StringReader(responseFromServer))
                ' ReadXml infers tables from the reply's element structure, and the first inferred
                ' table is expected to hold the count columns. Reading a column by name throws if
                ' the reply has no such column.
                detailsTable = tf.Tables(0)

                For Each row As DataRow In detailsTable.Rows
                    ' Counts are compared as text, so a "0" is left out. A row with Created 3 and
                    ' Altered 0 adds only "Created :3".
                    If row("Created").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Created :" + row("Created").ToString + vbCrLf
                    End If
                    If row("Altered").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Altered :" + row("Altered").ToString + vbCrLf
                    End If
                    If row("Combined").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Combined :" + row("Combined").ToString + vbCrLf
                    End If
                    If row("Ignored").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Ignored :" + row("Ignored").ToString + vbCrLf
                    End If
                    If row("Deleted").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Deleted :" + row("Deleted").ToString + vbCrLf
                    End If

                Next
                reader.Close()
                dataStream.Close()
                statusCode.Close()

                xmlArray = Nothing '''byte data to Null
                responseString = Nothing
                responseFromServer = Nothing
                responseString = Nothing
                dataStream = Nothing
                ' Paired with GlobalVariable1.StartPrB in btn_Ok_Click. It is called on each exit
                ' path before a message box appears.
                GlobalVariable1.EndPrb()
                Try
                    ' AppActivate throws when no window title matches, so the empty Catch lets the
                    ' run continue without focusing Excel.
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try

                Try
                    ' TopMost followed by Activate brings this form in front of Excel so the
                    ' result message is not hidden behind the workbook.
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception
                End Try
                ' In batch mode the summary goes into the Frm_MessageBox label. Otherwise Excel is
                ' focused first and a standard MessageBox shows the same text.
                If all = True Then
                    Dim frm As New Frm_MessageBox
                    frm.Text = "Stock Groups"
                    frm.lbl_Message.Text = xmlText1
                    frm.ShowDialog()
                Else
                    Try
                        AppActivate("Microsoft excel")
                    Catch ex As Exception
                    End Try
                    MessageBox.Show(xmlText1, "Stock Groups", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                ' Failure branch. It builds the same count summary and adds each row's LINEERROR
                ' text so the user sees which entries were rejected.
                Dim tf As New DataSet()
                tf.ReadXml(New StringReader(responseFromServer))
                detailsTable = tf.Tables(0)

                For Each row As DataRow In detailsTable.Rows
                    If row("Created").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Created :" + row("Created").ToString + vbCrLf
                    End If
                    If row("Altered").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Altered :" + row("Altered").ToString + vbCrLf
                    End If
                    If row("Combined").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Combined :" + row("Combined").ToString + vbCrLf
                    End If
                    If row("Ignored").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Ignored :" + row("Ignored").ToString + vbCrLf
                    End If
                    If row("Deleted").ToString <> "0" Then
                        xmlText1 = xmlText1 + "Deleted :" + row("Deleted").ToString + vbCrLf
                    End If
                    ' LINEERROR is read as text. A row with no error text gives "" and adds
                    ' nothing.
                    If row("LINEERROR").ToString <> "" Then
                        xmlText1 = xmlText1 + "Error :" + row("LINEERROR").ToString + vbCrLf
                    End If
                Next
                GlobalVariable1.EndPrb()
                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception
                End Try
                ' Marks the run as failed for code that checks exitStatus after this call.
                exitStatus = True

                AppActivate("Microsoft excel")
                MessageBox.Show("Failed to POST," + xmlText1 + "", "Stock Groups", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Reached on any exception inside the Try. The message always names a connection
            ' problem, even when the fault was in parsing the reply.
            GlobalVariable1.EndPrb()
            exitStatus = True
            MessageBox.Show("Unable to connect to the tally server", "Stock Groups", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a create request with one TALLYMESSAGE per data row of the sheet named in
    ''' actWorksheet. It then saves the XML as a file or passes it on for posting, depending on
    ''' rb_XML, AsXMlData and rb_TAlly. The sheet's cells are escaped for the duration of the read
    ''' and restored afterwards, even when an exception occurs.
    ''' </summary>
    Protected Sub import_StockGroup_to_Tally()
        Try
            ' This sheet must be active again because the reads below all go through ActiveSheet,
            ' and CheckIfSampleDataImport may have left another sheet selected.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim Name As String
            Dim FNameLang As String
            Dim FtallyXML As String = ""


            ' These settings are turned off for the whole run and set again at the end, according
            ' to all.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim parent_name, costing_method, valuation_method, base_units, is_batchwise_on As String
            Dim is_perishable_on, is_addable, as_primary, ignore_physical_difference, ignore_neg_stock As String
            Dim treat_sale_manufactured, treat_purchase_consumed, treat_rejects_scrap, has_mfg_dt As String
            Dim allow_expired, ignore_batches, ignore_goldowns, prior_state_name As String
            Dim ltslRowCount As Integer
            ltslRowCount = 1
            Dim irow As Double


            Dim hsn As String = Nothing
            Dim hsn_code As String = Nothing
            Dim i_gst_rate As String = Nothing
            Dim c_gst_rate As String = Nothing
            Dim state_gst_rate As String = Nothing
            Dim cess_gst_rate As String = Nothing

            ' The loop below reads rows 2 through this count; row 1 is the header. For example, a
            ' used range of 5 rows gives rows 2, 3, 4 and 5, which is four stock groups.
            ltslRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            ' The message does not stop the run. The envelope is still built and output even if no
            ' data row is read.
            If ltslRowCount = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If

            ' Opening envelope tags. The closing tags after the loop must stay in the reverse
            ' order of these.
            FtallyXML = FtallyXML + "<ENVELOPE>" + vbCrLf
            FtallyXML = FtallyXML + "<HEADER>" + vbCrLf
            FtallyXML = FtallyXML + "<TALLYREQUEST>Import Data</TALLYREQUEST>" + vbCrLf
            FtallyXML = FtallyXML + "</HEADER>" + vbCrLf
            FtallyXML = FtallyXML + "<BODY>" + vbCrLf
            FtallyXML = FtallyXML + "<IMPORTDATA>" + vbCrLf
            FtallyXML = FtallyXML + "<REQUESTDESC>" + vbCrLf

            FtallyXML = FtallyXML + "<REPORTNAME>All Masters</REPORTNAME>" + vbCrLf
            FtallyXML = FtallyXML + "</REQUESTDESC>" + vbCrLf
            FtallyXML = FtallyXML + "<REQUESTDATA>" + vbCrLf

            ' This has to run before any cell is read so that the values already carry the &amp;,
            ' &quot; and &lt; entities. undo_change_symbol reverses it on both exit paths.
            change_symbol()
            irow = 1
            Dim TallyExistsList As New List(Of Long)
            Dim ImportRCount As Long = 1
            Dim msgcount As Long = 1
            irow = 1
80:         While irow < ltslRowCount
                irow = irow + 1
                ' An empty cell gives Nothing, which concatenates as empty text, so the NAME
                ' attribute becomes "".
                Name = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 1).Value
                parent_name = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 2).Value
                ' An empty cell gives Nothing here and is sent as an empty parent, as is any parent
                ' that contains "Primary" anywhere, such as "Primary" or "Primary Group".
                If parent_name IsNot Nothing AndAlso parent_name.Contains("Primary") Then
                    parent_name = ""
                End If
                ' The third column supplies an optional second name. It is added to NAME.LIST only
                ' when the cell is non-empty.
                FNameLang = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 3).Value
                costing_method = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 4).Value
                valuation_method = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 5).Value
                base_units = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 6).Value
                is_batchwise_on = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 7).Value
                is_perishable_on = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 8).Value
                is_addable = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 9).Value
                as_primary = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 10).Value
                ignore_physical_difference = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 11).Value
                ignore_neg_stock = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 12).Value
                treat_sale_manufactured = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 13).Value
                treat_purchase_consumed = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 14).Value
                treat_rejects_scrap = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 15).Value
                has_mfg_dt = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 16).Value
                allow_expired = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 17).Value
                ignore_batches = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 18).Value
                ignore_goldowns = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 19).Value
                prior_state_name = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 20).Value
                hsn = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 21).Value
                hsn_code = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 22).Value
                i_gst_rate = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 23).Value
                c_gst_rate = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 24).Value
                state_gst_rate = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 25).Value
                cess_gst_rate = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 26).Value

                ' Unlike update_StockGroup_to_Tally, each row is wrapped in its own TALLYMESSAGE.
                FtallyXML = FtallyXML + "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" + vbCrLf

                FtallyXML = FtallyXML + "<STOCKGROUP NAME=""" + Name + """ RESERVEDNAME="""">" + vbCrLf
                ' PARENT is always written, and is empty when the cell was empty or was cleared by
                ' the Primary rule above.
                FtallyXML = FtallyXML + "<PARENT>" + parent_name + "</PARENT>" + vbCrLf
                ' VB treats a Nothing string as equal to "", so an empty cell leaves the tag out.
                ' A numeric cell is converted to text on assignment, so 5 becomes "5". The
                ' optional flags below all follow this rule.
                If costing_method <> "" Then
                    FtallyXML = FtallyXML + "<COSTINGMETHOD>" + costing_method + "</COSTINGMETHOD>" + vbCrLf
                End If
                If valuation_method <> "" Then
                    FtallyXML = FtallyXML + "<VALUATIONMETHOD>" + valuation_method + "</VALUATIONMETHOD>" + vbCrLf
                End If
                If base_units <> "" Then
                    FtallyXML = FtallyXML + "<BASEUNITS>" + base_units + "</BASEUNITS>" + vbCrLf
                End If
                If is_batchwise_on <> "" Then
                    FtallyXML = FtallyXML + "<ISBATCHWISEON>" + is_batchwise_on + "</ISBATCHWISEON>" + vbCrLf
                End If
                If is_perishable_on <> "" Then
                    FtallyXML = FtallyXML + "<ISPERISHABLEON>" + is_perishable_on + "</ISPERISHABLEON>" + vbCrLf
                End If
                If is_addable <> "" Then
                    FtallyXML = FtallyXML + "<ISADDABLE>" + is_addable + "</ISADDABLE>" + vbCrLf
                End If
                ' The tenth column, read into as_primary, is written as ASORIGINAL.
                If as_primary <> "" Then
                    FtallyXML = FtallyXML + "<ASORIGINAL>" + as_primary + "</ASORIGINAL>" + vbCrLf
                End If
                If ignore_physical_difference <> "" Then
                    FtallyXML = FtallyXML + "<IGNOREPHYSICALDIFFERENCE>" + ignore_physical_difference + "</IGNOREPHYSICALDIFFERENCE>" + vbCrLf
                End If
                If ignore_neg_stock <> "" Then
                    FtallyXML = FtallyXML + "<IGNORENEGATIVESTOCK>" + ignore_neg_stock + "</IGNORENEGATIVESTOCK>" + vbCrLf
                End If
                If treat_sale_manufactured <> "" Then
                    FtallyXML = FtallyXML + "<TREATSALESASMANUFACTURED>" + treat_sale_manufactured + "</TREATSALESASMANUFACTURED>" + vbCrLf
                End If
                If treat_purchase_consumed <> "" Then
                    FtallyXML = FtallyXML + "<TREATPURCHASESASCONSUMED>" + treat_purchase_consumed + "</TREATPURCHASESASCONSUMED>" + vbCrLf
                End If
                If treat_rejects_scrap <> "" Then
                    FtallyXML = FtallyXML + "<TREATREJECTSASSCRAP>" + treat_rejects_scrap + "</TREATREJECTSASSCRAP>" + vbCrLf
                End If
                If has_mfg_dt <> "" Then
                    FtallyXML = FtallyXML + "<HASMFGDATE>" + has_mfg_dt + "</HASMFGDATE>" + vbCrLf
                End If
                If allow_expired <> "" Then
                    FtallyXML = FtallyXML + "<ALLOWUSEOFEXPIREDITEMS>" + allow_expired + "</ALLOWUSEOFEXPIREDITEMS>" + vbCrLf
                End If
                If ignore_batches <> "" Then
                    FtallyXML = FtallyXML + "<IGNOREBATCHES>" + ignore_batches + "</IGNOREBATCHES>" + vbCrLf
                End If
                If ignore_goldowns <> "" Then
                    FtallyXML = FtallyXML + "<IGNOREGODOWNS>" + ignore_goldowns + "</IGNOREGODOWNS>" + vbCrLf
                End If

                ' The GST block uses fixed values for the applicability, calculation type,
                ' taxability and the three No flags. Only the HSN fields and the four rates come
                ' from the row.
                FtallyXML = FtallyXML + "<GSTDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<APPLICABLEFROM>20210909</APPLICABLEFROM>" + vbCrLf
                FtallyXML = FtallyXML + "<CALCULATIONTYPE>On Value</CALCULATIONTYPE>" + vbCrLf
                ' HSNCODE comes from column 22 and is written before HSN, which comes from column
                ' 21.
                If hsn_code <> "" Then
                    FtallyXML = FtallyXML + "<HSNCODE>" + hsn_code + "</HSNCODE>" + vbCrLf
                End If
                If hsn <> "" Then
                    FtallyXML = FtallyXML + "<HSN>" + hsn + "</HSN>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "<TAXABILITY>Taxable</TAXABILITY>" + vbCrLf
                FtallyXML = FtallyXML + "<ISREVERSECHARGEAPPLICABLE>No</ISREVERSECHARGEAPPLICABLE>" + vbCrLf
                FtallyXML = FtallyXML + "<ISNONGSTGOODS>No</ISNONGSTGOODS>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTINELIGIBLEITC>No</GSTINELIGIBLEITC>" + vbCrLf
                FtallyXML = FtallyXML + "<INCLUDEEXPFORSLABCALC>No</INCLUDEEXPFORSLABCALC>" + vbCrLf
                ' One state-wise entry holds four rate heads in the order Central, State,
                ' Integrated, Cess. Their rates come from columns 24, 25, 23 and 26. A head is
                ' written even when its rate cell is empty; only its GSTRATE tag is left out.
                FtallyXML = FtallyXML + "<STATEWISEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<STATENAME>&#4; Any</STATENAME>" + vbCrLf
                FtallyXML = FtallyXML + "<RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEDUTYHEAD>Central Tax</GSTRATEDUTYHEAD>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" + vbCrLf
                If c_gst_rate <> "" Then
                    FtallyXML = FtallyXML + "<GSTRATE>" + c_gst_rate + "</GSTRATE>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEDUTYHEAD>State Tax</GSTRATEDUTYHEAD>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" + vbCrLf
                If state_gst_rate <> "" Then
                    FtallyXML = FtallyXML + "<GSTRATE>" + state_gst_rate + "</GSTRATE>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEDUTYHEAD>Integrated Tax</GSTRATEDUTYHEAD>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" + vbCrLf
                If i_gst_rate <> "" Then
                    FtallyXML = FtallyXML + "<GSTRATE>" + i_gst_rate + "</GSTRATE>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEDUTYHEAD>Cess</GSTRATEDUTYHEAD>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" + vbCrLf
                If cess_gst_rate <> "" Then
                    FtallyXML = FtallyXML + "<GSTRATE>" + cess_gst_rate + "</GSTRATE>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "</STATEWISEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "</GSTDETAILS.LIST>" + vbCrLf
                ' The first NAME repeats the main name. A second NAME holds the column 3 value
                ' when present.
                FtallyXML = FtallyXML + "<LANGUAGENAME.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<NAME.LIST TYPE=""String""> " + vbCrLf
                FtallyXML = FtallyXML + "<NAME>" + Name + "</NAME>" + vbCrLf
                If FNameLang <> "" Then
                    FtallyXML = FtallyXML + "<NAME>" + FNameLang + "</NAME>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</NAME.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<LANGUAGEID>1033</LANGUAGEID>" + vbCrLf
                FtallyXML = FtallyXML + "</LANGUAGENAME.LIST>" + vbCrLf

                FtallyXML = FtallyXML + "</STOCKGROUP>" + vbCrLf

                FtallyXML = FtallyXML + "</TALLYMESSAGE>" + vbCrLf
            End While

            ' These tags close the envelope opened before the loop.
            FtallyXML = FtallyXML + "</REQUESTDATA>" + vbCrLf
            FtallyXML = FtallyXML + "</IMPORTDATA>" + vbCrLf
            FtallyXML = FtallyXML + "</BODY>" + vbCrLf
            FtallyXML = FtallyXML + "</ENVELOPE>"
            ' When neither condition holds and rb_TAlly is not checked either, nothing is written
            ' or sent, but the cleanup below still runs.
            If rb_XML.Checked Or AsXMlData = True Then
                ' The time stamp is precise only to the second. A second export in the same second
                ' finds the file present and stops with the "File already exists" message.
                Dim fname = Me.savePAth + "\" + "StockGroups" + "_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"

                If IO.File.Exists(fname) = False Then
                    ' File.WriteAllText without an encoding argument writes UTF-8.
                    IO.File.WriteAllText(fname, FtallyXML)
                    GlobalVariable1.EndPrb()
                    If all = True Then
                        Dim frm As New Frm_MessageBox
                        frm.Text = "StockGorups"
                        frm.lbl_Message.Text = "StockGroups are converted to xml format"
                        frm.ShowDialog()
                        ' exitStatusG is set only after a file has actually been written. The
                        ' "File already exists" branch leaves it unchanged.
                        GlobalFunctions.exitStatusG = True
                    Else
                        MessageBox.Show("StockGroups are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        GlobalFunctions.exitStatusG = True

                    End If
                Else
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked Then
                ' Passing all lets the shared posting routine choose the same message style as
                ' this form.
                GlobalFunctions.TallyPushData_Masters(FtallyXML, "Stock Groups", all)
            End If

            If ltslRowCount <> "0" Then
                If GlobalFunctions.exitStatusG = True Then

                End If
            End If

            ' Runs after output so the workbook goes back to its original text. The built XML
            ' keeps the escaped values.
            undo_change_symbol()

            ' Selecting A1 replaces the whole-range selection left by change_symbol and
            ' undo_change_symbol.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            ' Closing raises FormClosed, whose handler sets DisplayAlerts and ScreenUpdating to
            ' True.
            Me.Close()
        Catch ex As Exception
            ' Exceptions get the same cleanup as a normal finish but show no message. Restoring
            ' the escaped characters here keeps a failed run from leaving entities in the cells.
            GlobalVariable1.EndPrb()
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
    ''' Builds an alter request for each data row and outputs it the same way as
    ''' import_StockGroup_to_Tally. Column 1 holds the existing name to match and column 2 the new
    ''' name, so columns 3 to 20 sit one place to the right of the import layout. The GST columns 21
    ''' to 26 are the same in both. All STOCKGROUP elements share a single TALLYMESSAGE.
    ''' </summary>
    Protected Sub update_StockGroup_to_Tally()
        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim Name As String
            Dim Name1 As String
            Dim FNameLang As String
            Dim FtallyXML As String = ""

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim parent_name, _as_primary, costing_method, valuation_method, base_units, is_batchwise_on As String
            Dim is_perishable_on, is_addable, ignore_physical_difference, ignore_neg_stock As String
            Dim treat_sale_manufactured, treat_purchase_consumed, treat_rejects_scrap, has_mfg_dt As String
            Dim allow_expired, ignore_batches, ignore_goldowns As String
            Dim irow As Double
            Dim ltslRowCount As Integer = 1

            Dim hsn As String = Nothing
            Dim hsn_code As String = Nothing
            Dim i_gst_rate As String = Nothing
            Dim c_gst_rate As String = Nothing
            Dim state_gst_rate As String = Nothing
            Dim cess_gst_rate As String = Nothing
            ltslRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            ' As in the import routine, this message does not stop the run.
            If ltslRowCount = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If

            FtallyXML = FtallyXML + "<ENVELOPE>" + vbCrLf
            FtallyXML = FtallyXML + "<HEADER>" + vbCrLf
            FtallyXML = FtallyXML + "<TALLYREQUEST>Import Data</TALLYREQUEST>" + vbCrLf
            FtallyXML = FtallyXML + "</HEADER>" + vbCrLf
            FtallyXML = FtallyXML + "<BODY>" + vbCrLf
            FtallyXML = FtallyXML + "<IMPORTDATA>" + vbCrLf
            FtallyXML = FtallyXML + "<REQUESTDESC>" + vbCrLf

            FtallyXML = FtallyXML + "<REPORTNAME>All Masters</REPORTNAME>" + vbCrLf
            FtallyXML = FtallyXML + "</REQUESTDESC>" + vbCrLf
            FtallyXML = FtallyXML + "<REQUESTDATA>" + vbCrLf
            ' A single TALLYMESSAGE is opened before the loop and closed after it, so every
            ' altered group sits inside it.
            FtallyXML = FtallyXML + "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" + vbCrLf
            change_symbol()
            irow = 1
            Dim TallyExistsList As New List(Of Long)
            Dim ImportRCount As Long = 1
            Dim msgcount As Long = 1
            irow = 1
80:         While irow < ltslRowCount
                irow = irow + 1
                ' Name is the new name from column 2, and Name1 is the current name from column 1.
                ' For example, "Tools" in column 1 and "Hand Tools" in column 2 give STOCKGROUP
                ' NAME="Tools" with NAME Hand Tools.
                Name = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 2).Value
                Name1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 1).Value
                ' As in the import routine, any parent containing "Primary" is sent empty, and an
                ' empty cell stays Nothing.
                parent_name = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 3).Value
                If parent_name IsNot Nothing AndAlso parent_name.Contains("Primary") Then
                    parent_name = ""
                End If
                FNameLang = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 4).Value
                costing_method = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 5).Value
                valuation_method = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 6).Value
                base_units = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 7).Value
                is_batchwise_on = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 8).Value
                is_perishable_on = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 9).Value
                is_addable = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 10).Value
                _as_primary = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 11).Value
                ignore_physical_difference = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 12).Value
                ignore_neg_stock = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 13).Value
                treat_sale_manufactured = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 14).Value
                treat_purchase_consumed = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 15).Value
                treat_rejects_scrap = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 16).Value
                has_mfg_dt = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 17).Value
                allow_expired = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 18).Value
                ignore_batches = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 19).Value
                ignore_goldowns = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 20).Value
                hsn = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 21).Value
                hsn_code = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 22).Value
                i_gst_rate = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 23).Value
                c_gst_rate = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 24).Value
                state_gst_rate = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 25).Value
                cess_gst_rate = Globals.ThisAddIn.Application.ActiveSheet.Cells(irow, 26).Value


                ' The element is selected by its current name (Name1) and carries the Alter
                ' action. The inner NAME tag holds the name to be set.
                FtallyXML = FtallyXML + "<STOCKGROUP NAME=""" + Name1 + """ ACTION = ""Alter"">" + vbCrLf
                FtallyXML = FtallyXML + "<NAME>" + Name + "</NAME>" + vbCrLf
                FtallyXML = FtallyXML + "<PARENT>" + parent_name + "</PARENT>" + vbCrLf
                If costing_method <> "" Then
                    FtallyXML = FtallyXML + "<COSTINGMETHOD>" + costing_method + "</COSTINGMETHOD>" + vbCrLf
                End If
                If valuation_method <> "" Then
                    FtallyXML = FtallyXML + "<VALUATIONMETHOD>" + valuation_method + "</VALUATIONMETHOD>" + vbCrLf
                End If
                If base_units <> "" Then
                    FtallyXML = FtallyXML + "<BASEUNITS>" + base_units + "</BASEUNITS>" + vbCrLf
                End If
                If is_batchwise_on <> "" Then
                    FtallyXML = FtallyXML + "<ISBATCHWISEON>" + is_batchwise_on + "</ISBATCHWISEON>" + vbCrLf
                End If
                If is_perishable_on <> "" Then
                    FtallyXML = FtallyXML + "<ISPERISHABLEON>" + is_perishable_on + "</ISPERISHABLEON>" + vbCrLf
                End If
                If is_addable <> "" Then
                    FtallyXML = FtallyXML + "<ISADDABLE>" + is_addable + "</ISADDABLE>" + vbCrLf
                End If
                If _as_primary <> "" Then
                    FtallyXML = FtallyXML + "<ASORIGINAL>" + _as_primary + "</ASORIGINAL>" + vbCrLf
                End If
                If ignore_physical_difference <> "" Then
                    FtallyXML = FtallyXML + "<IGNOREPHYSICALDIFFERENCE>" + ignore_physical_difference + "</IGNOREPHYSICALDIFFERENCE>" + vbCrLf
                End If
                If ignore_neg_stock <> "" Then
                    FtallyXML = FtallyXML + "<IGNORENEGATIVESTOCK>" + ignore_neg_stock + "</IGNORENEGATIVESTOCK>" + vbCrLf
                End If
                If treat_sale_manufactured <> "" Then
                    FtallyXML = FtallyXML + "<TREATSALESASMANUFACTURED>" + treat_sale_manufactured + "</TREATSALESASMANUFACTURED>" + vbCrLf
                End If
                If treat_purchase_consumed <> "" Then
                    FtallyXML = FtallyXML + "<TREATPURCHASESASCONSUMED>" + treat_purchase_consumed + "</TREATPURCHASESASCONSUMED>" + vbCrLf
                End If
                If treat_rejects_scrap <> "" Then
                    FtallyXML = FtallyXML + "<TREATREJECTSASSCRAP>" + treat_rejects_scrap + "</TREATREJECTSASSCRAP>" + vbCrLf
                End If
                If has_mfg_dt <> "" Then
                    FtallyXML = FtallyXML + "<HASMFGDATE>" + has_mfg_dt + "</HASMFGDATE>" + vbCrLf
                End If
                If allow_expired <> "" Then
                    FtallyXML = FtallyXML + "<ALLOWUSEOFEXPIREDITEMS>" + allow_expired + "</ALLOWUSEOFEXPIREDITEMS>" + vbCrLf
                End If
                If ignore_batches <> "" Then
                    FtallyXML = FtallyXML + "<IGNOREBATCHES>" + ignore_batches + "</IGNOREBATCHES>" + vbCrLf
                End If
                If ignore_goldowns <> "" Then
                    FtallyXML = FtallyXML + "<IGNOREGODOWNS>" + ignore_goldowns + "</IGNOREGODOWNS>" + vbCrLf
                End If
                ' Here the language list comes before the GST block, and it repeats the new name
                ' rather than the current one.
                FtallyXML = FtallyXML + "<LANGUAGENAME.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<NAME.LIST TYPE=""String""> " + vbCrLf
                FtallyXML = FtallyXML + "<NAME>" + Name + "</NAME>" + vbCrLf
                If FNameLang <> "" Then
                    FtallyXML = FtallyXML + "<NAME>" + FNameLang + "</NAME>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</NAME.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<LANGUAGEID>1033</LANGUAGEID>" + vbCrLf
                FtallyXML = FtallyXML + "</LANGUAGENAME.LIST>" + vbCrLf
                ' The GST block in an alter request carries only HSN and the four rates. It has
                ' none of the fixed fields or the state-wise STATENAME that the import request
                ' writes.
                FtallyXML = FtallyXML + "<GSTDETAILS.LIST>" + vbCrLf
                If hsn_code <> "" Then
                    FtallyXML = FtallyXML + "<HSNCODE>" + hsn_code + "</HSNCODE>" + vbCrLf
                End If
                If hsn <> "" Then
                    FtallyXML = FtallyXML + "<HSN>" + hsn + "</HSN>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "<STATEWISEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEDUTYHEAD>Central Tax</GSTRATEDUTYHEAD>" + vbCrLf
                If c_gst_rate <> "" Then
                    FtallyXML = FtallyXML + "<GSTRATE>" + c_gst_rate + "</GSTRATE>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEDUTYHEAD>State Tax</GSTRATEDUTYHEAD>" + vbCrLf
                If state_gst_rate <> "" Then
                    FtallyXML = FtallyXML + "<GSTRATE>" + state_gst_rate + "</GSTRATE>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEDUTYHEAD>Integrated Tax</GSTRATEDUTYHEAD>" + vbCrLf
                If i_gst_rate <> "" Then
                    FtallyXML = FtallyXML + "<GSTRATE>" + i_gst_rate + "</GSTRATE>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "<GSTRATEDUTYHEAD>Cess</GSTRATEDUTYHEAD>" + vbCrLf
                If cess_gst_rate <> "" Then
                    FtallyXML = FtallyXML + "<GSTRATE>" + cess_gst_rate + "</GSTRATE>" + vbCrLf
                End If
                FtallyXML = FtallyXML + "</RATEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "</STATEWISEDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "</GSTDETAILS.LIST>" + vbCrLf
                FtallyXML = FtallyXML + "</STOCKGROUP>" + vbCrLf

            End While
            ' This closes the single TALLYMESSAGE opened before the loop.
            FtallyXML = FtallyXML + "</TALLYMESSAGE>" + vbCrLf
            FtallyXML = FtallyXML + "</REQUESTDATA>" + vbCrLf
            FtallyXML = FtallyXML + "</IMPORTDATA>" + vbCrLf
            FtallyXML = FtallyXML + "</BODY>" + vbCrLf
            FtallyXML = FtallyXML + "</ENVELOPE>"
            ' Same output choice, file naming and exists check as in import_StockGroup_to_Tally.
            If rb_XML.Checked Or AsXMlData = True Then
                Dim fname = Me.savePAth + "\" + "StockGroups" + "_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"

                If IO.File.Exists(fname) = False Then
                    IO.File.WriteAllText(fname, FtallyXML)
                    GlobalVariable1.EndPrb()
                    If all = True Then
                        Dim frm As New Frm_MessageBox
                        frm.Text = "StockGorups"
                        frm.lbl_Message.Text = "StockGroups are converted to xml format"
                        frm.ShowDialog()
                        GlobalFunctions.exitStatusG = True
                    Else
                        MessageBox.Show("StockGroups are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        GlobalFunctions.exitStatusG = True

                    End If
                Else
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf rb_TAlly.Checked Then
                GlobalFunctions.TallyPushData_Masters(FtallyXML, "Stock Groups", all)

            End If

            If ltslRowCount <> "0" Then
                If GlobalFunctions.exitStatusG = True Then

                End If
            End If

            ' Restores the cells after output, as in the import routine.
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
            ' Silent cleanup on any exception, matching the import routine.
            GlobalVariable1.EndPrb()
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
    ''' Escapes XML-special characters in the worksheet cells themselves with Range.Replace across
    ''' the UsedRange. LookAt xlPart replaces every occurrence inside a cell, not only whole-cell
    ''' matches. The import and update routines then concatenate cell text into XML without any
    ''' further escaping.
    ''' </summary>
    Protected Sub change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        ' The ampersand has to be replaced before the quote. If the order were reversed, the "&"
        ' inside each new "&quot;" would become "&amp;quot;". Example: A&"B becomes A&amp;&quot;B.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ' Escaping quotes keeps NAME="..." well formed. A name such as 12" Pipe becomes 12&quot;
        ' Pipe inside the attribute.
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ' "<" is escaped so cell text cannot open a tag inside an element body.
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="&lt;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

    End Sub

    ''' <summary>
    ''' Reverses change_symbol on the whole UsedRange. &amp;amp; is replaced last so that literal
    ''' entity text survives the round trip. For example, a cell holding A&amp;quot;B becomes
    ''' A&amp;amp;quot;B, which &amp;quot; no longer matches, and only the final step turns it back
    ''' into A&amp;quot;B.
    ''' </summary>
    Protected Sub undo_change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&lt;", Replacement:="<", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

    End Sub
    ''' <summary>
    ''' Entry point for batch runs. The caller sets ActionType, and savePAth or AsXMlData when a
    ''' file is wanted, before calling it. It skips the empty-sheet check, the sample-data check and
    ''' StartPrB that btn_Ok_Click performs. Any exception is swallowed.
    ''' </summary>
    Public Sub PerformFunction()
        Try
            all = True
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            If ActionType = "Import" Then
                import_StockGroup_to_Tally()
            ElseIf ActionType = "Update" Then
                update_StockGroup_to_Tally()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' ValidateWorksheetIsNotEmpty reports its result through
            ' GlobalFunctions.workSheetNotEmpty, which is read on the next line.
            GlobalFunctions.ValidateWorksheetIsNotEmpty()
            If GlobalFunctions.workSheetNotEmpty = False Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' A folder is required only for XML output. Posting needs no path.
            If rb_XML.Checked = True And txt_FolderPath.Text = "" Then
                MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Answering No restores Excel's alerts and screen updating and closes the form.
            ' Answering Yes continues with the import.
            If CheckIfSampleDataImport() = True Then
                If MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            End If

            GlobalVariable1.StartPrB()

            ' Only the current-worksheet option starts a run, and the button always runs the
            ' import routine. An alter request is reachable only through PerformFunction.
            If rb_CurrentWorksheet.Checked = True Then

                import_StockGroup_to_Tally()
            End If

            Try
                AppActivate("Microsoft excel")
            Catch ex As Exception
            End Try
            ' The cursor is reset to the default pointer after the run.
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the workbook appears to hold the sample data. Every sheet whose A1 is
    ''' "Stock Group Name" is checked in rows 2 and 3 for "Accessories" or "Components" with a
    ''' parent containing "Primary". Each hit adds one, and only a total of exactly 2 counts as
    ''' sample data.
    ''' </summary>
    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            CheckIfSampleDataImport = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim recFound As String = Nothing
            Dim Tsheets As Integer = 1
            Dim CountOfSample As Integer = 0
            Tsheets = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For tsCnt = 1 To Tsheets
                ' Select makes each sheet active in turn so the ActiveSheet reads below apply to
                ' it. The last sheet stays selected afterwards, which is why callers record
                ' actWorksheet first.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tsCnt).Select()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Stock Group Name" Then
                    For Rcount = 2 To 3
                        Dim GroupName As String = Nothing
                        Dim primary As String = ""
                        Try
                            ' An empty cell's Value is Nothing, and ToString then throws. The
                            ' empty Catch keeps whatever was read so far, so GroupName may be set
                            ' while primary stays "".
                            GroupName = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Rcount).Value.ToString
                            primary = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & Rcount).Value.ToString
                        Catch ex As Exception

                        End Try
                        ' For example, A2 "Accessories" with B2 "Primary" and A3 "Components" with
                        ' B3 "Primary" add 2. A second sheet with the same rows would raise the
                        ' total to 4.
                        If GroupName = "Accessories" And primary.Contains("Primary") Then
                            CountOfSample = CountOfSample + 1
                        ElseIf GroupName = "Components" And primary.Contains("Primary") Then
                            CountOfSample = CountOfSample + 1
                        End If
                    Next
                End If
            Next
            ' Exactly 2 is required, so a total of 1, 3 or 4 returns False.
            If CountOfSample = 2 Then

                CheckIfSampleDataImport = True
            End If
            Return CheckIfSampleDataImport
        Catch ex As Exception
            ' On an unexpected exception the function shows the message and returns the False set
            ' at its start.
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Could not identify column name in the template.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


    End Function

    ''' <summary>
    ''' Cancelling turns Excel's alerts and screen updating back on before closing.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' If the dialog is cancelled, SelectedPath keeps its previous value, so the text box and
    ''' savePAth are set to that value again.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Shows the folder controls only for file output. rb_TAlly_CheckedChanged hides them again.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked = True Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Posting needs no folder, so the path box and browse button are hidden.
    ''' </summary>
    Private Sub rb_TAlly_CheckedChanged(sender As Object, e As EventArgs) Handles rb_TAlly.CheckedChanged
        If rb_TAlly.Checked = True Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the stock group topic of the help file. Any failure, such as a missing file, is
    ''' ignored.
    ''' </summary>
    Private Sub btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Help.Click
        Try
            Help.ShowHelp(Me, GlobalVariable1.gReHelpFile, HelpNavigator.Topic, "Masters_StockGroups.html")

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every close of the form turns Excel's alerts and screen updating back on, whatever the run
    ''' left them as.
    ''' </summary>
    Private Sub Frm_ImportStockItems_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
