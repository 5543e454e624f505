' Turns the data rows of the active Excel worksheet into a Tally master-import XML envelope of
' stock items, then either writes it to a timestamped file or hands it on for posting. Work starts
' in btn_Ok_Click or PerformFunction. Both record the sheet name in actWorksheet and run
' import_StockItems_to_Tally, which creates items, or Update_StockItems_to_Tally, which marks each
' item ACTION Alter. Both builders call change_symbol to XML-escape every cell before reading, and
' each of their exits runs undo_change_symbol to put the sheet text back. The fields all,
' AsXMlData, savePAth and ActionType decide the output target and message style. TallyPushData
' posts XML to a local HTTP port and summarises the counters in the reply.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.Math
Imports System.IO
Public Class Frm_Stock_Items

    ''' <summary>
    ''' Set True by TallyPushData when the reply reports errors or the request throws.
    ''' </summary>
    Private exitStatus As Boolean = False
    ''' <summary>
    ''' Becomes True only in PerformFunction. Once set, results appear in Frm_MessageBox instead of
    ''' a plain MessageBox, and the builders' cleanup leaves ScreenUpdating and DisplayAlerts off
    ''' instead of turning them back on.
    ''' </summary>
    Private all As Boolean = False
    ''' <summary>
    ''' When True, output goes to an XML file in savePAth even if the rb_XML option is not checked.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder for the XML file; a backslash, StockItems_ and a timestamp are appended to it. It is
    ''' set by the browse button or by an outside caller before the builders run.
    ''' </summary>
    Public savePAth As String = Nothing

    ''' <summary>
    ''' Name of the sheet to work on, captured before anything else can change the active sheet. The
    ''' builders reactivate it by name because CheckIfSampleDataImport selects every sheet in turn.
    ''' </summary>
    Private actWorksheet As String = Nothing
    Public fileNAme As String = Nothing
    ''' <summary>
    ''' Read only by PerformFunction: "Import" runs the create path, "Update" runs the alter path,
    ''' and any other value does nothing.
    ''' </summary>
    Public ActionType As String = Nothing
    ''' <summary>
    ''' Per-row values from columns 11 and 13 to 16 of the import layout. Each row overwrites them
    ''' just before they are written into that row's XML.
    ''' </summary>
    Private Hsndesc As String = Nothing
    Private Hsncode As String = Nothing
    Private Integ_tax As String = Nothing
    Private Centrl_tax As String = Nothing
    Private State_tax As String = Nothing
    Private cess As String = Nothing


    ''' <summary>
    ''' Entry point for callers that skip the dialog. It captures the active sheet, sets all so
    ''' results go through Frm_MessageBox, and dispatches on ActionType. Any exception is swallowed
    ''' without a message, so a failure here is silent.
    ''' </summary>
    Public Sub PerformFunction()
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name

            all = True
            If ActionType = "Import" Then

                import_StockItems_to_Tally()

            ElseIf ActionType = "Update" Then

                Update_StockItems_to_Tally()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when A1 of the active sheet holds exactly the header text of the import
    ''' layout; a blank A1 or any other value gives False.
    ''' </summary>
    Public Function ValidateIfContainsStockItems() As Boolean
        ValidateIfContainsStockItems = False

        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "Stock Item Name" Then
            ValidateIfContainsStockItems = True
        End If
        Return ValidateIfContainsStockItems
    End Function


    ''' <summary>
    ''' Posts the XML as UTF-8 to a Tally server on localhost port 9000 and shows the counters from
    ''' its reply. ContentLength is the encoded byte count rather than the string length, so names
    ''' with non-ASCII characters still send a body of the declared size.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)

        Dim req As Net.WebRequest = Nothing
        Dim XMLStringContent As String = ""

        XMLStringContent = XMLData
        ' The endpoint is fixed, so a server must be listening on this port or GetRequestStream
        ' throws into the outer catch.
        req = Net.WebRequest.Create("http://localhost:9000")
        CType(req, Net.HttpWebRequest).UserAgent = ".NET Framework Example Client"
        req.Method = "POST"
        Dim daTa As String = XMLStringContent
        Dim byTeArR() As Byte = System.Text.Encoding.UTF8.GetBytes(daTa)
        req.ContentType = "application/strXml-www-form-urlencoded"
        req.ContentLength = byTeArR.Length
        Try
            Dim dataStream As Stream = req.GetRequestStream()
            dataStream.Write(byTeArR, 0, byTeArR.Length)
            dataStream.Close()
            Dim response As Net.WebResponse = req.GetResponse()
            Dim output As String = CType(response, Net.HttpWebResponse).StatusDescription.ToString()
            dataStream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim returnStrXML As String = reader.ReadToEnd.ToString()
            Dim index As Integer = 0
            ' InStrRev returns 0 when the reply has no LINEERROR element, and the success test
            ' below relies on that.
            index = InStrRev(returnStrXML, "<LINEERROR>")
            Dim t1 As String = Nothing
            Dim oNlytext As String = Nothing
            oNlytext = ""
            Dim dT As New DataTable
            t1 = returnStrXML
            ' True when an ERRORS element starts with a digit from 1 to 9, that is, a nonzero
            ' error count; a count of 0 does not match.
            Dim ss = System.Text.RegularExpressions.Regex.IsMatch(t1, "<ERRORS>[1-9]")

            ' The reply counts as a success only when it has no LINEERROR element and its ERRORS
            ' count is 0.
            If index = 0 And ss = False Then
                Dim ds As New DataSet
                ' The reply is loaded into a DataSet and only its first table is read. Each row's
                ' nonzero counters are appended, so Created 3 with Altered 0 gives just "Created
                ' :3".
                ds.ReadXml(New System.IO.StringReader(returnStrXML))
                dT = ds.Tables(0)
                For Each dr As DataRow In dT.Rows
                    If dr("Created").ToString() <> "0" Then
                        oNlytext = oNlytext & "Created :" & dr("Created").ToString() & vbCrLf
                    End If
                    If dr("Altered").ToString() <> "0" Then
                        oNlytext = oNlytext & "Altered :" & dr("Altered").ToString() & vbCrLf
                    End If
                    If dr("Combined").ToString() <> "0" Then
                        oNlytext = oNlytext & "Combined :" & dr("Combined").ToString() & vbCrLf
                    End If
                    If dr("Ignored").ToString() <> "0" Then
                        oNlytext = oNlytext & "Ignored :" & dr("Ignored").ToString() & vbCrLf
                    End If
                    If dr("Deleted").ToString() <> "0" Then
                        oNlytext = oNlytext & "Deleted :" & dr("Deleted").ToString() & vbCrLf
                    End If
                Next
                reader.Close()
                dataStream.Close()
                response.Close()

                byTeArR = Nothing
                output = Nothing
                returnStrXML = Nothing
                output = Nothing
                dataStream = Nothing
                EndPrb()

                ' Brings Excel to the front by window title, then puts this form on top so the
                ' message is not hidden behind the workbook. A failure in either step is ignored.
                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception
                End Try
                ' With all set, the summary goes to the add-in's own message form; otherwise it
                ' goes to a standard MessageBox.
                If all Then
                    Dim objMessage As New Frm_MessageBox
                    objMessage.Text = "Stock Items"
                    objMessage.lbl_Message.Text = oNlytext
                    objMessage.ShowDialog()
                Else
                    MessageBox.Show(oNlytext, "Stock Items", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                Dim ds As New DataSet
                ds.ReadXml(New System.IO.StringReader(returnStrXML))
                dT = ds.Tables(0)
                For Each dr As DataRow In dT.Rows
                    If dr("Created").ToString() <> "0" Then
                        oNlytext = oNlytext & "Created :" & dr("Created").ToString() & vbCrLf
                    End If
                    If dr("Altered").ToString() <> "0" Then
                        oNlytext = oNlytext & "Altered :" & dr("Altered").ToString() & vbCrLf
                    End If
                    If dr("Combined").ToString() <> "0" Then
                        oNlytext = oNlytext & "Combined :" & dr("Combined").ToString() & vbCrLf
                    End If
                    If dr("Ignored").ToString() <> "0" Then
                        oNlytext = oNlytext & "Ignored :" & dr("Ignored").ToString() & vbCrLf
                    End If
                    If dr("Deleted").ToString() <> "0" Then
                        oNlytext = oNlytext & "Deleted :" & dr("Deleted").ToString() & vbCrLf
                    End If
                    ' Only this failure branch reads LINEERROR, appending each row's error text
                    ' after that row's counters.
                    If dr("LINEERROR").ToString() <> "" Then
                        oNlytext = oNlytext & "Error :" & dr("LINEERROR").ToString() & vbCrLf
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
                exitStatus = True
                ' The collected text follows the fixed prefix directly, for example "Failed to
                ' POST,Ignored :1" followed by an Error line.
                MessageBox.Show("Failed to POST," & oNlytext & "", "Stock Items", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Every exception from sending, reading or parsing lands here and gets the same
            ' connection message.
            EndPrb()
            exitStatus = True
            MessageBox.Show("Unable to connect to the tally server", "Stock Items", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
#Region "Import Sub"


    ''' <summary>
    ''' Builds one TALLYMESSAGE per data row to create stock items, then saves or posts the whole
    ''' envelope. Columns: 1 name, 2 parent group, 3 category, 4 base unit, 5 second language name,
    ''' 6 godown, 7 to 9 opening quantity, rate and value, 10 taxability, 11 HSN description, 12 HSN
    ''' code, 13 to 16 integrated, central, state and cess rates, 17 GST applicability, 18 type of
    ''' supply, 20 applicable-from date.
    ''' </summary>
    Protected Sub import_StockItems_to_Tally()
        Try
            ' Reactivates the sheet captured in actWorksheet, since CheckIfSampleDataImport may
            ' have left another sheet selected.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()
            Dim Name As String = Nothing
            Dim Alias_ As String = Nothing
            Dim Nome As String = Nothing
            Dim StockGroup As String = Nothing
            Dim Unit As String = Nothing
            Dim BatchName As String = Nothing
            Dim itemHsnCode As String = Nothing
            Dim TAxability As String = Nothing
            Dim ApplicableFrom As String = Nothing
            Dim Dob As String = Nothing
            Dim openRate As Double
            Dim openvalue As Double
            Dim opening As Double

            Dim strXML As String = ""
            Dim tempStr As String = Nothing
            ' Screen updates and alerts stay off while cells are rewritten. The cleanup at
            ' lastline or in the catch turns them back on unless all is set.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim x As Double
            Dim rowcount As Integer = 1
            Dim days As Date = Nothing
            tempStr = Chr(34)
            Dim j As Integer = 1
            Dim daysLeft As String = 1
            Dim GSTapplic As String = Nothing
            Dim gstTypeOfSuppl As String = Nothing
            ' The used-range row count includes the header row. A sheet with a header and 5 items
            ' gives 6, and the loop then reads rows 2 to 6.
            rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' The message does not stop the method; building carries on with whatever the loop
            ' finds.
            If rowcount = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If
            ' The envelope header asks Tally to import into the All Masters report. The matching
            ' closing tags are added after the loop.
            strXML = strXML & "<ENVELOPE>" & vbCrLf
            strXML = strXML & "<HEADER>" & vbCrLf
            strXML = strXML & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            strXML = strXML & "</HEADER>" & vbCrLf
            strXML = strXML & "<BODY>" & vbCrLf
            strXML = strXML & "<IMPORTDATA>" & vbCrLf
            strXML = strXML & "<REQUESTDESC>" & vbCrLf
            strXML = strXML & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            strXML = strXML & "</REQUESTDESC>" & vbCrLf
            strXML = strXML & "<REQUESTDATA>" & vbCrLf


            ' Escaping runs after rowcount is taken and before any cell is read, so every value
            ' concatenated into the XML below is already entity-encoded.
            change_symbol()
            x = 1
            Dim listTran As New List(Of Long)
            Dim CounT As Long = 1
            Dim VcHsRNo As Long = 1
            x = "1"
            ' x starts at 1 and is incremented before reading, so row 1, the header, is never read
            ' as data.
            While (x < rowcount)
                ApplicableFrom = ""

                x = x + 1
                Name = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 1).Value
                StockGroup = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 2).Value
                Alias_ = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 3).Value
                Unit = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 4).Value
                Nome = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 5).Value
                BatchName = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 6).Value

                opening = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 7).Value
                openRate = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 8).Value
                openvalue = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 9).Value
                TAxability = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 10).Value
                Me.Hsndesc = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 11).Value
                itemHsnCode = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 12).Value

                Me.Integ_tax = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 13).Value
                Me.Centrl_tax = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 14).Value
                Me.State_tax = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 15).Value
                Me.cess = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 16).Value

                GSTapplic = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 17).Value
                gstTypeOfSuppl = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 18).Value

                j = CInt(Dob) / 2
                If j = 0 Then
                    daysLeft = ""
                End If

                ' An empty cell leaves days as Nothing. ApplicableFrom then stays empty, and the
                ' fixed default date is used further down.
                days = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 20).Value
                If days <> Nothing Then

                    ' Builds a yyyyMMdd string and pads a one-digit month or day with a leading 0.
                    ' For example, month 3 and day 5 give 0305 after the four-digit year.
                    Dim yeAR As String = days.Year.ToString
                    Dim mnTH As String = days.Month.ToString
                    Dim dAY As String = days.Day.ToString()
                    If Len(mnTH) = 1 Then
                        ApplicableFrom = yeAR & "0" & mnTH
                    Else
                        ApplicableFrom = yeAR & mnTH
                    End If
                    If Len(dAY) = 1 Then
                        ApplicableFrom = ApplicableFrom & "0" & dAY
                    Else
                        ApplicableFrom = ApplicableFrom & dAY
                    End If
                End If


                ' The sheet value is negated before writing: 500 in column 9 is sent as
                ' OPENINGVALUE -500, and -500 as 500. A 0 stays 0, and its tag is skipped.
                Try
                    openvalue = openvalue * -1
                Catch ex As Exception
                End Try

                ' Each item gets its own TALLYMESSAGE, so one envelope carries every row.
                strXML = strXML & "<TALLYMESSAGE xmlns:UDF=" & Chr(34) & "TallyUDF" & Chr(34) & ">" & vbCrLf
                ' The name goes into an attribute, so any double quote in it must already be
                ' &quot;, which change_symbol ensures.
                strXML = strXML & "<STOCKITEM NAME=" & Chr(34) & Name & Chr(34) & " RESERVEDNAME=" & Chr(34) & Chr(34) & ">" & vbCrLf
                strXML = strXML & "<PARENT>" & StockGroup & "</PARENT>" & vbCrLf
                strXML = strXML & "<CATEGORY>" & Alias_ & "</CATEGORY>" & vbCrLf
                ' Optional tags are written only when their cell is non-empty. An empty cell omits
                ' the tag instead of sending an empty value.
                If GSTapplic <> Nothing Then
                    strXML = strXML & "<GSTAPPLICABLE>&#4; " & GSTapplic & "</GSTAPPLICABLE>" & vbCrLf
                End If
                If gstTypeOfSuppl <> "" Then
                    strXML = strXML & "<GSTTYPEOFSUPPLY>" & gstTypeOfSuppl & "</GSTTYPEOFSUPPLY>" & vbCrLf
                End If
                If Unit <> Nothing Then
                    strXML = strXML & "<BASEUNITS>" & Unit & "</BASEUNITS>" & vbCrLf
                End If
                ' The quantity carries the unit after a space, so 10 and Nos give "10 Nos", and
                ' the rate is written per unit, as in 250/Nos. The same three opening tags are
                ' repeated inside BATCHALLOCATIONS.LIST below.
                If opening <> 0 Then
                    strXML = strXML & "<OPENINGBALANCE>" & opening & " " & Unit & "</OPENINGBALANCE>" & vbCrLf
                End If
                If openvalue <> 0 Then
                    strXML = strXML & "<OPENINGVALUE>" & openvalue & "</OPENINGVALUE>" & vbCrLf
                End If
                If openRate <> 0 Then
                    strXML = strXML & "<OPENINGRATE>" & openRate & "/" & Unit & "</OPENINGRATE>" & vbCrLf
                End If

                strXML = strXML & "<GSTDETAILS.LIST>" & vbCrLf
                ' Falls back to a fixed applicable-from date when column 20 is empty.
                If ApplicableFrom <> "" Then
                    strXML = strXML & "<APPLICABLEFROM>" & ApplicableFrom & "</APPLICABLEFROM>" & vbCrLf
                Else
                    strXML = strXML & "<APPLICABLEFROM>20210909</APPLICABLEFROM>" & vbCrLf
                End If
                strXML = strXML & "<CALCULATIONTYPE>On Value</CALCULATIONTYPE>" & vbCrLf
                If itemHsnCode <> Nothing Then
                    strXML = strXML & "<HSNCODE>" & itemHsnCode & "</HSNCODE>" & vbCrLf
                End If
                If Me.Hsndesc <> Nothing Then
                    strXML = strXML & "<HSN>" & Me.Hsndesc & "</HSN>" & vbCrLf
                End If
                ' An empty taxability cell sends Taxable.
                If TAxability <> Nothing Then
                    strXML = strXML & "<TAXABILITY>" & TAxability & "</TAXABILITY>" & vbCrLf
                Else
                    strXML = strXML & "<TAXABILITY>Taxable</TAXABILITY>" & vbCrLf
                End If
                strXML = strXML & "<ISREVERSECHARGEAPPLICABLE>No</ISREVERSECHARGEAPPLICABLE>" & vbCrLf
                strXML = strXML & "<ISNONGSTGOODS>No</ISNONGSTGOODS>" & vbCrLf
                strXML = strXML & "<GSTINELIGIBLEITC>No</GSTINELIGIBLEITC>" & vbCrLf
                strXML = strXML & "<INCLUDEEXPFORSLABCALC>No</INCLUDEEXPFORSLABCALC>" & vbCrLf
                ' One STATEWISEDETAILS entry covers all states and holds four RATEDETAILS blocks
                ' in a fixed order: central, state, integrated, cess. Each block's GSTRATE appears
                ' only when its column has a value, while the duty head and valuation type are
                ' always sent.
                strXML = strXML & "<STATEWISEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "<STATENAME>&#4; Any</STATENAME>" & vbCrLf
                strXML = strXML & "<RATEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "<GSTRATEDUTYHEAD>Central Tax</GSTRATEDUTYHEAD>" & vbCrLf
                strXML = strXML & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbCrLf
                If Centrl_tax <> Nothing Then
                    strXML = strXML & "<GSTRATE>" & Centrl_tax & "</GSTRATE>" & vbCrLf
                End If
                strXML = strXML & "</RATEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "<RATEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "<GSTRATEDUTYHEAD>State Tax</GSTRATEDUTYHEAD>" & vbCrLf
                strXML = strXML & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbCrLf
                If State_tax <> Nothing Then
                    strXML = strXML & "<GSTRATE>" & State_tax & "</GSTRATE>" & vbCrLf
                End If
                strXML = strXML & "</RATEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "<RATEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "<GSTRATEDUTYHEAD>Integrated Tax</GSTRATEDUTYHEAD>" & vbCrLf
                strXML = strXML & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbCrLf
                If Integ_tax <> Nothing Then
                    strXML = strXML & "<GSTRATE>" & Integ_tax & "</GSTRATE>" & vbCrLf
                End If
                strXML = strXML & "</RATEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "<RATEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "<GSTRATEDUTYHEAD>Cess</GSTRATEDUTYHEAD>" & vbCrLf
                strXML = strXML & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbCrLf
                If cess <> Nothing Then
                    strXML = strXML & "<GSTRATE>" & cess & "</GSTRATE>" & vbCrLf
                End If
                strXML = strXML & "</RATEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "</STATEWISEDETAILS.LIST>" & vbCrLf
                strXML = strXML & "</GSTDETAILS.LIST>" & vbCrLf

                ' Column 1 is written as the first name, and column 5, when present, as a second
                ' NAME in the same list.
                strXML = strXML & "<LANGUAGENAME.LIST>" & vbCrLf
                strXML = strXML & "<NAME.LIST TYPE=" & Chr(34) & "String" & Chr(34) & ">" & vbCrLf
                strXML = strXML & "<NAME>" & Name & "</NAME>" & vbCrLf
                If Nome <> Nothing Then
                    strXML = strXML & "<NAME>" & Nome & "</NAME>" & vbCrLf
                End If
                strXML = strXML & "</NAME.LIST>" & vbCrLf
                strXML = strXML & "<LANGUAGEID>1033</LANGUAGEID>" & vbCrLf
                strXML = strXML & "</LANGUAGENAME.LIST>" & vbCrLf
                ' The batch allocation holds the godown from column 6 and repeats the opening
                ' quantity, value and rate.
                strXML = strXML & "<BATCHALLOCATIONS.LIST>" & vbCrLf

                If BatchName <> Nothing Then
                    strXML = strXML & "<GODOWNNAME>" & BatchName & "</GODOWNNAME>" & vbCrLf
                End If

                If opening <> 0 Then
                    strXML = strXML & "<OPENINGBALANCE>" & opening & " " & Unit & "</OPENINGBALANCE>" & vbCrLf
                End If
                If openvalue <> 0 Then
                    strXML = strXML & "<OPENINGVALUE>" & openvalue & "</OPENINGVALUE>" & vbCrLf
                End If
                If openRate <> 0 Then
                    strXML = strXML & "<OPENINGRATE>" & openRate & "/" & Unit & "</OPENINGRATE>" & vbCrLf
                End If
                strXML = strXML & "</BATCHALLOCATIONS.LIST>" & vbCrLf
                strXML = strXML & " </STOCKITEM>" & vbCrLf
                strXML = strXML & "</TALLYMESSAGE>" & vbCrLf

            End While
            ' The closing tags mirror the header opened before the loop. Appending them after the
            ' loop keeps the envelope well-formed even when there are no data rows.
            strXML = strXML & "</REQUESTDATA>" & vbCrLf
            strXML = strXML & "</IMPORTDATA>" & vbCrLf
            strXML = strXML & "</BODY>" & vbCrLf
            strXML = strXML & "</ENVELOPE>"

            ' File output wins when rb_XML is checked or AsXMlData is set. Only otherwise, and
            ' only with rb_TAlly checked, is the XML sent on to Tally.
            If rb_XML.Checked = True Or AsXMlData = True Then
                ' The file name carries a timestamp down to the second. A second run within the
                ' same second finds the file already there and writes nothing.
                Dim strFile As String = Me.savePAth & "\StockItems_" & System.DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not File.Exists(strFile) Then
                    File.WriteAllText(strFile, strXML)
                    EndPrb()
                    If all Then
                        Dim objMessage As New Frm_MessageBox
                        objMessage.Text = "Stock Items"
                        objMessage.lbl_Message.Text = "Stock Items are converted to xml format"
                        objMessage.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Stock Items are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Jumps to cleanup so the cells are still un-escaped and the form is closed.
                    GoTo lastline
                End If

            ElseIf rb_TAlly.Checked = True Then
                TallyPushData_Masters(strXML, "Stock Items", all)
            End If

            If rowcount <> "0" Then
                If exitStatusG = True Then
                    GoTo lastline
                End If
            End If
' Cleanup shared by every normal exit. It restores the cell text, moves the selection from the
' whole used range back to A1, sets the Excel display settings according to all, and closes the
' form.
lastline:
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
            ' The catch repeats the cleanup, so a failure while building still un-escapes the
            ' cells. The exception message is shown to the user.
            EndPrb()
            MessageBox.Show("Stock Items could not be imported." & vbCrLf & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
    ''' Same envelope as the create path, but each STOCKITEM carries ACTION Alter, with column 1 as
    ''' the NAME attribute and column 2 as the NAME element. Columns: 1 existing name, 2 name
    ''' element, 3 parent, 4 category, 5 base unit, 6 second language name, 7 godown, 8 to 10
    ''' opening quantity, rate and value, 11 read into itemHsnCode.
    ''' </summary>
    Protected Sub Update_StockItems_to_Tally()
        Try
            ' As on the create path, the captured sheet is reactivated before its used range is
            ' measured.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate()

            Dim Name As String = Nothing
            Dim Alias_ As String = Nothing
            Dim StockGroup As String = Nothing
            Dim Unit As String = Nothing
            Dim BatchName As String = Nothing
            Dim itemHsnCode As String = Nothing
            Dim TAxability As String = Nothing
            Dim gstTypeOfSuppl As String = Nothing
            Dim ApplicableFrom As String = Nothing
            Dim openrate As Double
            Dim openvalue As Double
            Dim opening As Double
            Dim Parent_ As String = Nothing
            Dim ToTa As String = Nothing
            Dim Id As String = Nothing


            Dim strXML As String = ""
            Dim tempStr As String = Nothing

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim x As Double
            Dim rowcount As Integer = 1
            Dim days As Date = Nothing
            tempStr = Chr(34)
            Dim j As Integer = 1
            Dim daysLeft As String = 1
            rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If rowcount = "0" Then
                MsgBox("NO RECORDS CREATED")
            End If
            strXML = strXML & "<ENVELOPE>" & vbCrLf
            strXML = strXML & "<HEADER>" & vbCrLf
            strXML = strXML & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbCrLf
            strXML = strXML & "</HEADER>" & vbCrLf
            strXML = strXML & "<BODY>" & vbCrLf
            strXML = strXML & "<IMPORTDATA>" & vbCrLf
            strXML = strXML & "<REQUESTDESC>" & vbCrLf
            strXML = strXML & "<REPORTNAME>All Masters</REPORTNAME>" & vbCrLf
            strXML = strXML & "</REQUESTDESC>" & vbCrLf
            strXML = strXML & "<REQUESTDATA>" & vbCrLf

            ' Cells are escaped before the loop reads them, and restored at lastline or in the
            ' catch.
            change_symbol()
            x = 1
            Dim listTran As New List(Of Long)
            Dim CounT As Long = 1
            Dim VcHsRNo As Long = 1
            x = "1"
            ' As on the create path, the loop reads rows 2 to rowcount and skips the header.
            While (x < rowcount)

                ToTa = ""
                x = x + 1
                Alias_ = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 2).Value
                Name = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 1).Value
                Parent_ = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 3).Value
                StockGroup = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 4).Value
                Unit = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 5).Value
                Id = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 6).Value
                BatchName = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 7).Value

                opening = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 8).Value
                openrate = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 9).Value
                openvalue = Globals.ThisAddIn.Application.ActiveSheet.cells(x, 10).Value
                itemHsnCode = Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 11).Value


                j = CInt(ApplicableFrom) / 2
                If j = 0 Then
                    daysLeft = ""
                End If


                Try
                    ' The opening value is negated exactly as on the create path, so 500 becomes
                    ' -500.
                    openvalue = openvalue * -1
                Catch ex As Exception
                End Try


                strXML = strXML & "<TALLYMESSAGE xmlns:UDF=" & Chr(34) & "TallyUDF" & Chr(34) & ">" & vbCrLf
                ' Column 1 fills the NAME attribute, and column 2 fills the NAME element and the
                ' first language name, so the two can hold different text.
                strXML = strXML & "<STOCKITEM NAME=" & Chr(34) & Name & Chr(34) & " ACTION = " & Chr(34) & "Alter" & Chr(34) & ">" & vbCrLf
                strXML = strXML & "<NAME>" & Alias_ & "</NAME>" & vbCrLf
                strXML = strXML & "<PARENT>" & Parent_ & "</PARENT>" & vbCrLf
                strXML = strXML & "<CATEGORY>" & StockGroup & "</CATEGORY>" & vbCrLf

                ' The opening tags follow the same rules and formats as the create path: they are
                ' skipped when zero, and quantity and rate are suffixed with the unit.
                If Unit <> Nothing Then
                    strXML = strXML & "<BASEUNITS>" & Unit & "</BASEUNITS>" & vbCrLf
                End If
                If opening <> 0 Then
                    strXML = strXML & "<OPENINGBALANCE>" & opening & " " & Unit & "</OPENINGBALANCE>" & vbCrLf
                End If
                If openvalue <> 0 Then
                    strXML = strXML & "<OPENINGVALUE>" & openvalue & "</OPENINGVALUE>" & vbCrLf
                End If
                If openrate <> 0 Then
                    strXML = strXML & "<OPENINGRATE>" & openrate & "/" & Unit & "</OPENINGRATE>" & vbCrLf
                End If


                If gstTypeOfSuppl = "" Or ToTa = "" Or ApplicableFrom = "" Or TAxability = "" Then

                Else
                    strXML = strXML & "<GSTDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "<APPLICABLEFROM>" & ToTa & "</APPLICABLEFROM>" & vbCrLf
                    strXML = strXML & "<CALCULATIONTYPE>On Value</CALCULATIONTYPE>" & vbCrLf
                    strXML = strXML & "<HSNCODE>" & gstTypeOfSuppl & "</HSNCODE>" & vbCrLf
                    strXML = strXML & "<TAXABILITY>" & TAxability & "</TAXABILITY>" & vbCrLf
                    strXML = strXML & "<ISREVERSECHARGEAPPLICABLE>No</ISREVERSECHARGEAPPLICABLE>" & vbCrLf
                    strXML = strXML & "<ISNONGSTGOODS>No</ISNONGSTGOODS>" & vbCrLf
                    strXML = strXML & "<GSTINELIGIBLEITC>No</GSTINELIGIBLEITC>" & vbCrLf
                    strXML = strXML & "<STATEWISEDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "<STATENAME>Any</STATENAME>" & vbCrLf
                    strXML = strXML & "<RATEDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "<GSTRATEDUTYHEAD>Central Tax</GSTRATEDUTYHEAD>" & vbCrLf
                    strXML = strXML & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbCrLf
                    strXML = strXML & "<GSTRATE>" & daysLeft & "</GSTRATE>" & vbCrLf
                    strXML = strXML & "</RATEDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "<RATEDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "<GSTRATEDUTYHEAD>State Tax</GSTRATEDUTYHEAD>" & vbCrLf
                    strXML = strXML & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbCrLf
                    strXML = strXML & "<GSTRATE>" & daysLeft & "</GSTRATE>" & vbCrLf
                    strXML = strXML & "</RATEDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "<RATEDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "<GSTRATEDUTYHEAD>Integrated Tax</GSTRATEDUTYHEAD>" & vbCrLf
                    strXML = strXML & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbCrLf
                    strXML = strXML & "<GSTRATE>" & ApplicableFrom & "</GSTRATE>" & vbCrLf
                    strXML = strXML & "</RATEDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "<RATEDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "<GSTRATEDUTYHEAD>Cess</GSTRATEDUTYHEAD>" & vbCrLf
                    strXML = strXML & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbCrLf
                    strXML = strXML & "</RATEDETAILS.LIST>" & vbCrLf
                    strXML = strXML & "</GSTDETAILS.LIST>" & vbCrLf


                End If

                ' Column 2 leads the language name list, and column 6, when present, is added as a
                ' second NAME.
                strXML = strXML & "<LANGUAGENAME.LIST>" & vbCrLf
                strXML = strXML & "<NAME.LIST TYPE=" & Chr(34) & "String" & Chr(34) & ">" & vbCrLf
                strXML = strXML & "<NAME>" & Alias_ & "</NAME>" & vbCrLf
                If Id <> Nothing Then
                    strXML = strXML & "<NAME>" & Id & "</NAME>" & vbCrLf
                End If
                strXML = strXML & "</NAME.LIST>" & vbCrLf
                strXML = strXML & "<LANGUAGEID>1033</LANGUAGEID>" & vbCrLf
                strXML = strXML & "</LANGUAGENAME.LIST>" & vbCrLf
                strXML = strXML & "<BATCHALLOCATIONS.LIST>" & vbCrLf

                If BatchName <> Nothing Then
                    strXML = strXML & "<GODOWNNAME>" & BatchName & "</GODOWNNAME>" & vbCrLf
                End If

                If opening <> 0 Then
                    strXML = strXML & "<OPENINGBALANCE>" & opening & " " & Unit & "</OPENINGBALANCE>" & vbCrLf
                End If
                If openvalue <> 0 Then
                    strXML = strXML & "<OPENINGVALUE>" & openvalue & "</OPENINGVALUE>" & vbCrLf
                End If
                If openrate <> 0 Then
                    strXML = strXML & "<OPENINGRATE>" & openrate & "/" & Unit & "</OPENINGRATE>" & vbCrLf
                End If
                strXML = strXML & "</BATCHALLOCATIONS.LIST>" & vbCrLf
                strXML = strXML & " </STOCKITEM>" & vbCrLf
                strXML = strXML & "</TALLYMESSAGE>" & vbCrLf

            End While
            strXML = strXML & "</REQUESTDATA>" & vbCrLf
            strXML = strXML & "</IMPORTDATA>" & vbCrLf
            strXML = strXML & "</BODY>" & vbCrLf
            strXML = strXML & "</ENVELOPE>"


            ' Output selection, file naming and cleanup match the create path step for step.
            If rb_XML.Checked = True Or AsXMlData = True Then
                Dim strFile As String = Me.savePAth & "\StockItems_" & System.DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not File.Exists(strFile) Then
                    File.WriteAllText(strFile, strXML)
                    EndPrb()
                    If all Then
                        Dim objMessage As New Frm_MessageBox
                        objMessage.Text = "Stock Items"
                        objMessage.lbl_Message.Text = "Stock Items are converted to xml format"
                        objMessage.ShowDialog()
                        exitStatusG = True
                    Else
                        MessageBox.Show("Stock Items are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GoTo lastline
                End If
            ElseIf rb_TAlly.Checked = True Then
                TallyPushData_Masters(strXML, "Stock Items", all)
            End If

            If rowcount <> "0" Then
                If exitStatusG = True Then
                    GoTo lastline
                End If
            End If
lastline:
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
            MessageBox.Show("Stock Items could not be imported." & vbCrLf & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
    ''' Rewrites every cell of the used range: &amp; becomes &amp;amp; first, then " becomes
    ''' &amp;quot; and &lt; becomes &amp;lt;. The order matters, because doing quotes first would
    ''' turn the ampersand of &amp;quot; into &amp;amp;quot;. Matching is partial and case-insensitive.
    ''' </summary>
    Protected Sub change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Replace acts on the current selection, so the used range is selected first. The whole
        ' range then stays selected until cleanup selects A1.
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:=Chr(34), Replacement:="&quot;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="&lt;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub
    ''' <summary>
    ''' Reverses change_symbol in the opposite order, with &amp;lt; and &amp;quot; first and
    ''' &amp;amp; last. A cell that originally held the text &amp;quot; was escaped to
    ''' &amp;amp;quot;, which contains no &amp;quot;. It therefore survives the first two passes,
    ''' and the last pass turns it back into &amp;quot;; undoing &amp;amp; first would turn it into
    ''' a bare quote instead.
    ''' </summary>
    Protected Sub undo_change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="&lt;", Replacement:="<", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:=Chr(34), LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

#End Region

    ''' <summary>
    ''' Dialog path. It checks that the sheet is not empty, that a folder is chosen when XML output
    ''' is selected, and asks for confirmation on sample data before running the create path. This
    ''' handler never runs the update path and does not set all.
    ''' </summary>
    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name

            ValidateWorksheetIsNotEmpty()
            If workSheetNotEmpty = False Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            If rb_XML.Checked = True And txt_FolderPath.Text = "" Then

                MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            ' Declining the prompt restores the Excel display settings and closes the form without
            ' importing. Answering Yes falls through to the import.
            If CheckIfSampleDataImport() Then
                If MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            End If

            ' The progress indicator started here is ended by the EndPrb calls in the import
            ' path's file and error branches.
            StartPrB()

            ' The import runs only when the current-worksheet option is checked; otherwise only
            ' focus and cursor are restored.
            If rb_CurrentWorksheet.Checked Then

                import_StockItems_to_Tally()

            End If

            Try
                AppActivate("Microsoft excel")
            Catch ex As Exception

            End Try
            ' Restores the default mouse pointer. Any exception anywhere in the handler is
            ' swallowed.
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Scans every worksheet whose A1 holds the stock item header and counts sample rows in A2:B3,
    ''' matching two known name-and-group pairs. It returns True only when the total across all
    ''' sheets is exactly 2: one sheet with both pairs gives 2 and True, while two such sheets give
    ''' 4 and False.
    ''' </summary>
    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            CheckIfSampleDataImport = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim voucherType As String = Nothing
            Dim names As Integer = 1
            Dim sampleData As Integer = 0
            names = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For i = 1 To names
                ' The sheet is selected rather than just referenced, so ActiveSheet below means
                ' sheet i. The last sheet is left active afterwards.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Stock Item Name" Then
                    'Verify sample data

                    Dim str1 As String = Nothing
                    Dim str2 As String = Nothing
                    For j = 2 To 3
                        ' An empty cell in A2:B3 makes Value Nothing, which converts to Nothing
                        ' and simply does not match a sample row.
                        str1 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CType(j, String)).Value)
                        str2 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("B" & CType(j, String)).Value)
                        ' Each matching row adds 1; any other content in A2:B3 adds nothing.
                        If str1 = "Assembled PIV" And str2 = "Computers" Then
                            sampleData = sampleData + 1
                        ElseIf str1 = "CDROM Disks 100s" And str2 = "Accessories" Then
                            sampleData = sampleData + 1
                        End If
                    Next
                End If

            Next


            If sampleData = 2 Then
                CheckIfSampleDataImport = True
            End If
            Return CheckIfSampleDataImport
        Catch ex As Exception
            ' On any error the function returns False, the value set at its start, after restoring
            ' the Excel settings and showing a message.
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Could not identify column name in the template.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function

    ''' <summary>
    ''' Turns back on the Excel settings the builders may have switched off, then closes.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The dialog result is not checked, so whatever SelectedPath then holds is copied. The text
    ''' box is what btn_Ok_Click checks for XML output, and savePAth is what the builders use for
    ''' the file path.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        Me.txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Shows the folder controls for XML output; hiding them is done in rb_TAlly_CheckedChanged.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked = True Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    Private Sub rb_TAlly_CheckedChanged(sender As Object, e As EventArgs) Handles rb_TAlly.CheckedChanged
        If rb_TAlly.Checked = True Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            ' Opens the stock items topic of the help file named in gReHelpFile; any error is
            ' ignored.
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Masters_StockItems.html")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Whatever path closes the form, Excel alerts and screen updating are switched back on here.
    ''' </summary>
    Private Sub Frm_Stock_Items_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
