' Builds an XML import envelope of voucher types, either from the rows of the active Excel
' worksheet or from the fields on this form, and then saves it to a folder or posts it to a local
' HTTP server. The OK button and PerformFunction both record the active sheet's name in actSHeet
' and then call import_Voucher_to_Tally, update_Voucher_to_Tally or import_Voucher_to_Tally_Input.
' The worksheet routines escape cell text in place with change_symbol, read from the second row
' down, and call undo_change_symbol on both their success and error paths so the cells get their
' original text back. The all field is set only by PerformFunction; it routes messages to
' Frm_MessageBox and leaves Excel screen updating and alerts off when the routine ends. LoadParent
' fills the parent list over ODBC, and choosing a parent copies a mailing name into the form.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Net
Imports System.Text
Public Class Frm_ImportVoucherTypes
    ''' <summary>
    ''' Set to True when a post fails or cannot connect, and when the typed-input path writes its
    ''' XML file.
    ''' </summary>
    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' Becomes True only through PerformFunction. While it is True, results are shown in
    ''' Frm_MessageBox and screen updating and alerts stay off after an import. Otherwise a standard
    ''' message box is used and both settings are turned back on.
    ''' </summary>
    Dim all As Boolean = False
    ''' <summary>
    ''' A caller can set this to force file output even when rb_XML is unchecked. The routines
    ''' combine it with rb_XML using Or, so either one selects the file branch.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder that receives the XML file. It is filled from the folder dialog or by a caller, then
    ''' joined with a backslash and the generated file name.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet that was active when the action started. The worksheet routines reactivate
    ''' it by name because CheckIfSampleDataImport selects every sheet in turn and leaves the last
    ''' one active.
    ''' </summary>
    Dim actSHeet As String = Nothing
    ''' <summary>
    ''' PerformFunction acts only on "Import" or "Update". Any other value, including Nothing, does
    ''' nothing.
    ''' </summary>
    Public ActionType As String = Nothing
    ''' <summary>
    ''' Posts a finished envelope as UTF-8 to the local server, parses the reply into a DataSet and
    ''' reports the counters from its first table that are not "0". Only
    ''' import_Voucher_to_Tally_Input calls it; the worksheet routines hand their XML to
    ''' TallyPushData_Masters instead.
    ''' </summary>
    Private Sub TallyPushData(XMLData As String)
        Dim request As WebRequest = Nothing
        Dim xml As String = ""
        Dim message As String
        Dim byteArray As Byte()
        Dim response As WebResponse = Nothing
        Dim stat As String
        Dim Str As Stream
        Dim reader As StreamReader = Nothing
        Dim responseFromServer As String

        Dim Index As Integer

        Dim XMLStatus As Boolean

        xml = XMLData

        ' The port here is the same one named in the ODBC connection strings in LoadParent.
        request = WebRequest.Create("http://localhost:9000")
        'request User-Agent Header
        DirectCast(request, HttpWebRequest).UserAgent = ".NET Framework Example Client"
        'send data as "POST"
        request.Method = "POST"
        message = xml

        byteArray = Encoding.UTF8.GetBytes(message)
        request.ContentType = "application/strXml-www-form-urlencoded"
        ' ContentLength comes from the byte count, not the string length, because UTF-8 can use
        ' more than one byte per character. For example, a name with one accented letter adds two
        ' bytes but only one character.
        request.ContentLength = byteArray.Length

        Try

            'write data
            Str = request.GetRequestStream()
            Str.Write(byteArray, 0, byteArray.Length)
            Str.Close()
            'collect response from server
            response = request.GetResponse()
            stat = DirectCast(response, HttpWebResponse).StatusDescription.ToString()
            Str = response.GetResponseStream()
            reader = New StreamReader(Str)
            responseFromServer = reader.ReadToEnd().ToString()
            'response from server

            Index = 0
            ' InStrRev returns 0 when the marker is absent. The post counts as successful only
            ' when no "<LINEERROR>" appears and the ERRORS count is 0.
            Index = InStrRev(responseFromServer, "<LINEERROR>")
            Dim XMLString As String = Nothing
            Dim successMessage As String = Nothing
            successMessage = ""
            Dim dt As System.Data.DataTable = New System.Data.DataTable()
            XMLString = responseFromServer
            ' The pattern needs a first digit from 1 to 9 after the tag. So "<ERRORS>0" counts as
            ' no errors, while "<ERRORS>12" matches on its leading 1.
            XMLStatus = System.Text.RegularExpressions.Regex.IsMatch(XMLString, "<ERRORS>[1-9]")
            'Check whether the response reports no line error and no errors
            If Index = 0 And XMLStatus = False Then

                ' String to XML node 

                Dim da As DataSet = New DataSet()
                ' ReadXml infers tables from the reply. The loop below expects Created, Altered,
                ' Combined, Ignored and Deleted columns in the first table; if one is missing, the
                ' row indexer throws and control goes to the outer catch.
                da.ReadXml(New StringReader(responseFromServer))
                dt = da.Tables(0)

                ' Worked example: a row with Created "1" and every other counter "0" adds "Created
                ' :1" and a newline. A row whose counters are all "0" adds nothing, so the message
                ' shown can be blank.
                For Each rw As System.Data.DataRow In dt.Rows
                    If rw("Created").ToString() <> "0" Then
                        successMessage = successMessage & "Created :" & rw("Created").ToString() & vbNewLine
                    End If
                    If rw("Altered").ToString() <> "0" Then
                        successMessage = successMessage & "Altered :" & rw("Altered").ToString() & vbNewLine

                    End If

                    If rw("Combined").ToString() <> "0" Then
                        successMessage = successMessage & "Combined :" & rw("Combined").ToString() & vbNewLine
                    End If

                    If rw("Ignored").ToString() <> "0" Then
                        successMessage = successMessage & "Ignored :" & rw("Ignored").ToString() & vbNewLine
                    End If

                    If rw("Deleted").ToString() <> "0" Then
                        successMessage = successMessage & "Deleted :" & rw("Deleted").ToString() & vbNewLine
                    End If

                Next
                ' These objects are closed here on success. The Finally block closes the reader
                ' and response again on every path.
                reader.Close()
                Str.Close()
                response.Close()
                byteArray = Nothing
                stat = Nothing
                responseFromServer = Nothing
                stat = Nothing
                Str = Nothing
                EndPrb()
                Try
                    ' AppActivate throws when no window title matches. The empty catch lets the
                    ' result message still appear in that case.
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try
                Try
                    ' TopMost keeps this form above Excel so the message box that follows is not
                    ' hidden behind the workbook.
                    Me.TopMost = True
                    Me.Activate()

                Catch ex As Exception

                End Try

                ' A batch run through PerformFunction shows the counters in Frm_MessageBox; a run
                ' from the OK button uses a standard message box.
                If all = True Then
                    Dim msgfrm As New Frm_MessageBox
                    msgfrm.Text = "Voucher Types"
                    msgfrm.lbl_Message.Text = successMessage
                    msgfrm.ShowDialog()
                Else
                    EndPrb()
                    MessageBox.Show(successMessage, "Voucher Types", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Else

                ' The failure branch parses the reply the same way so it can list whatever
                ' counters did change next to the error text.
                Dim da As DataSet = New DataSet()
                da.ReadXml(New StringReader(responseFromServer))
                dt = da.Tables(0)

                For Each rw As System.Data.DataRow In dt.Rows
                    If rw("Created").ToString() <> "0" Then
                        successMessage = successMessage & "Created :" & rw("Created").ToString() & vbNewLine
                    End If
                    If rw("Altered").ToString() <> "0" Then
                        successMessage = successMessage & "Altered :" & rw("Altered").ToString() & vbNewLine

                    End If

                    If rw("Combined").ToString() <> "0" Then
                        successMessage = successMessage & "Combined :" & rw("Combined").ToString() & vbNewLine
                    End If

                    If rw("Ignored").ToString() <> "0" Then
                        successMessage = successMessage & "Ignored :" & rw("Ignored").ToString() & vbNewLine
                    End If

                    If rw("Deleted").ToString() <> "0" Then
                        successMessage = successMessage & "Deleted :" & rw("Deleted").ToString() & vbNewLine
                    End If
                    ' The indexer needs a LINEERROR column in the inferred table. A reply that
                    ' reached this branch only through a nonzero ERRORS count may lack that
                    ' column, which sends control to the outer catch.
                    If rw("LINEERROR").ToString() <> "" Then
                        successMessage = successMessage & "Error :" & rw("LINEERROR").ToString() & vbNewLine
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

                ' Marks the run as failed before the message is shown.
                exitStatus = True
                MessageBox.Show("Failed to POST," & successMessage, "Voucher Types", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Catch exHttp As Exception
            ' Every exception inside the Try ends up here, including a refused connection, a reply
            ' that is not XML, and a missing response column. All of them produce the same
            ' connection message.
            EndPrb()
            exitStatus = True
            MessageBox.Show("Unable to connect to the tally server", "Voucher Types", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Finally
            If reader IsNot Nothing Then reader.Close()
            If response IsNot Nothing Then response.Close()
        End Try


    End Sub
    ''' <summary>
    ''' Returns True when A1 of the active sheet reads "Voucher Type Name" in any letter case; an
    ''' empty A1 returns False. The comparison is case-insensitive, unlike the exact match used in
    ''' CheckIfSampleDataImport.
    ''' </summary>
    Public Function ValidateifContainsVoucherTypes() As Boolean
        ValidateifContainsVoucherTypes = False
        If LCase(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value) = LCase("Voucher Type Name") Then
            ValidateifContainsVoucherTypes = True
        End If
        Return ValidateifContainsVoucherTypes

    End Function
    ''' <summary>
    ''' Builds one create envelope from every data row of the sheet named by actSHeet, then writes
    ''' it to a file or hands it to TallyPushData_Masters. Row 1 is a header. Columns A to K hold
    ''' name, parent, alias, mailing name, numbering method, prevent duplicates, multi-narration,
    ''' affects stock, manufacturing journal, tax invoice and beginning number.
    ''' </summary>
    Public Sub import_Voucher_to_Tally()
        Try
            Dim NAME As String
            Dim PARENT As String
            Dim ALIASNAME As String
            Dim MAILINGNAME As String
            Dim NUMBERINGMETHOD As String
            Dim AFFECTSSTOCK As String
            Dim MULTINARRATION As String
            Dim PREVENTDUPLICATES As String
            Dim ASMFGJRNL As String
            Dim ISTAXINVOICE As String
            Dim BEGINNINGNUMBER As String

            Dim I As Double = 1
            Dim J As Integer = Nothing


            ' Reactivating by name puts the sheet captured at the start back in front before any
            ' cell is read, whichever sheet the sample check left selected.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actSHeet).Activate()
            ' The check reads workSheetNotEmpty after ValidateWorksheetIsNotEmpty runs. An empty
            ' sheet exits here, before any cell is escaped, so nothing needs undoing.
            ValidateWorksheetIsNotEmpty()
            If Not workSheetNotEmpty Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            StartPrb()
            Dim xml As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim Index As Integer = 1

            Dim Quotes As String
            Dim co As Double = 0

            Quotes = """"

            Index = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)

            'XML inhead part
            xml = xml & "<ENVELOPE>" & vbNewLine

            xml = xml & "<HEADER>" & vbNewLine

            xml = xml & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbNewLine

            xml = xml & "</HEADER>" & vbNewLine

            xml = xml & "<BODY>" & vbNewLine

            xml = xml & "<IMPORTDATA>" & vbNewLine

            xml = xml & "<REQUESTDESC>" & vbNewLine

            xml = xml & "<REPORTNAME>All Masters</REPORTNAME>" & vbNewLine

            xml = xml & "</REQUESTDESC>" & vbNewLine

            xml = xml & "<REQUESTDATA>" & vbNewLine
            xml = xml & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbNewLine

            ' change_symbol must run before the loop so every value read below is already escaped
            ' for XML. Because it rewrites the cells themselves, each later exit calls
            ' undo_change_symbol.
            change_symbol()
            I = 1


            Dim data As New List(Of Long)()
            Dim i2 As Long = 1
            Dim i1 As Long = 1
            I = 1

            'First loop Starts here ------------------------------------------------
            While I < Index


                I += 1

                ' Assigning a cell Value to a String converts numbers to text, so 1 becomes "1".
                ' An empty cell yields Nothing.
                NAME = Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 1).Value

                PARENT = Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 2).Value

                ALIASNAME = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 3).Value

                MAILINGNAME = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 4).Value

                NUMBERINGMETHOD = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 5).Value

                PREVENTDUPLICATES = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 6).Value

                MULTINARRATION = Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 7).Value

                AFFECTSSTOCK = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 8).Value

                ASMFGJRNL = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 9).Value

                ISTAXINVOICE = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 10).Value

                BEGINNINGNUMBER = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 11).Value


                ' The same name fills both the NAME and RESERVEDNAME attributes, and it is written
                ' again as the first entry of NAME.LIST below.
                xml = xml & "<VOUCHERTYPE NAME=""" & NAME & """ RESERVEDNAME=""" & NAME & """>" & vbNewLine

                xml = xml & "<PARENT>" & PARENT & "</PARENT>" & vbNewLine

                ' In Visual Basic string comparison Nothing equals "", so an empty cell leaves its
                ' element out entirely rather than sending an empty tag.
                If Not MAILINGNAME = "" Then
                    xml = xml & "<MAILINGNAME>" & MAILINGNAME & "</MAILINGNAME>" & vbNewLine
                End If

                If Not NUMBERINGMETHOD = "" Then
                    xml = xml & "<NUMBERINGMETHOD>" & NUMBERINGMETHOD & "</NUMBERINGMETHOD>" & vbNewLine
                End If

                If Not PREVENTDUPLICATES = "" Then
                    xml = xml & "<PREVENTDUPLICATES>" & PREVENTDUPLICATES & "</PREVENTDUPLICATES>" & vbNewLine

                End If
                If Not MULTINARRATION = "" Then
                    xml = xml & "<MULTINARRATION>" & MULTINARRATION & "</MULTINARRATION>" & vbNewLine
                End If

                If Not AFFECTSSTOCK = "" Then
                    xml = xml & "<AFFECTSSTOCK>" & AFFECTSSTOCK & "</AFFECTSSTOCK>" & vbNewLine
                End If

                If Not ASMFGJRNL = "" Then
                    xml = xml & "<ASMFGJRNL>" & ASMFGJRNL & "</ASMFGJRNL>" & vbNewLine
                End If
                If Not ISTAXINVOICE = "" Then


                    xml = xml & "<ISTAXINVOICE>" & ISTAXINVOICE & "</ISTAXINVOICE>" & vbNewLine
                End If
                If Not BEGINNINGNUMBER = "" Then
                    xml = xml & "<BEGINNINGNUMBER>" & BEGINNINGNUMBER & "</BEGINNINGNUMBER>" & vbNewLine
                End If
                xml = xml & "<LANGUAGENAME.LIST>" & vbNewLine

                xml = xml & "<NAME.LIST TYPE=""String"">" & vbNewLine
                ' NAME.LIST always starts with the name itself. The alias becomes a second NAME
                ' entry only when column C has text.
                xml = xml & "<NAME>" & NAME & "</NAME>" & vbNewLine

                If Not ALIASNAME = "" Then
                    xml = xml & "<NAME>" & ALIASNAME & "</NAME>" & vbNewLine
                End If
                xml = xml & "</NAME.LIST>" & vbNewLine
                xml = xml & "<LANGUAGEID>1033</LANGUAGEID>" & vbNewLine

                xml = xml & " </LANGUAGENAME.LIST>" & vbNewLine

                xml = xml & " </VOUCHERTYPE>" & vbNewLine

            End While

            'Fisrt loop Ends here
            xml = xml & "</TALLYMESSAGE>" & vbNewLine

            xml = xml & "</REQUESTDATA>" & vbNewLine

            xml = xml & "</IMPORTDATA>" & vbNewLine

            xml = xml & "</BODY>" & vbNewLine

            xml = xml & "</ENVELOPE>"

            ' The envelope is written to a file when either the form's XML option or a caller's
            ' AsXMlData flag is set. Otherwise it goes to TallyPushData_Masters together with the
            ' caption and the all flag.
            If rb_XML.Checked = True Or AsXMlData = True Then
                Dim path As String = savePAth & "\" & "VoucherTypes" & "_" & Date.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                ' When a file with the same stamped name already exists, nothing is written, and
                ' the routine still continues to the undo step and closes.
                If Not File.Exists(path) Then

                    File.WriteAllText(path, xml)
                    EndPrb()
                    If all = True Then
                        Dim msgfrm As New Frm_MessageBox
                        msgfrm.Text = "Voucher Types"
                        msgfrm.lbl_Message.Text = "Voucher Types are converted to xml format"
                        msgfrm.ShowDialog()
                        exitStatusG = True
                    Else
                        EndPrb()
                        MessageBox.Show("Voucher Types are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Else
                TallyPushData_Masters(xml, "Voucher Types", all)
            End If


            ' The undo runs after both branches, so the cells get their original text back before
            ' the form closes. Selecting A1 replaces the used-range selection that the replace
            ' routines left behind.
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()

            ' A batch run keeps screen updating and alerts off for whatever runs next; a single
            ' run turns both back on.
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False

                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If

            Me.Close()

        Catch ex As Exception
            ' The error path repeats the clean-up from the success path, so a failure still runs
            ' the undo and closes the form.
            EndPrb()
            MessageBox.Show("Voucher Types could not be imported: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()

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
    ''' Works like import_Voucher_to_Tally, but each row alters an existing voucher type. Column A
    ''' holds the current name, column B the new name, and the remaining fields sit one column
    ''' further right, from C to L.
    ''' </summary>
    Public Sub update_Voucher_to_Tally()
        Try
            Dim NAME As String
            Dim PARENT As String
            Dim ALIASNAME As String
            Dim MAILINGNAME As String
            Dim NUMBERINGMETHOD As String
            Dim AFFECTSSTOCK As String
            Dim MULTINARRATION As String
            Dim PREVENTDUPLICATES As String
            Dim ASMFGJRNL As String
            Dim ISTAXINVOICE As String
            Dim BEGINNINGNUMBER As String

            Dim OldName As String = Nothing
            Dim I As Double = 1
            Dim J As Integer = Nothing


            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actSHeet).Activate()
            ValidateWorksheetIsNotEmpty()
            If Not workSheetNotEmpty Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            StartPrb()
            Dim xml As String = ""
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim Index As Integer = 1

            Dim Quotes As String
            Dim co As Double = 0

            Quotes = """"

            Index = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)

            'XML inhead part
            xml = xml & "<ENVELOPE>" & vbNewLine

            xml = xml & "<HEADER>" & vbNewLine

            xml = xml & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbNewLine

            xml = xml & "</HEADER>" & vbNewLine

            xml = xml & "<BODY>" & vbNewLine

            xml = xml & "<IMPORTDATA>" & vbNewLine

            xml = xml & "<REQUESTDESC>" & vbNewLine

            xml = xml & "<REPORTNAME>All Masters</REPORTNAME>" & vbNewLine

            xml = xml & "</REQUESTDESC>" & vbNewLine

            xml = xml & "<REQUESTDATA>" & vbNewLine
            xml = xml & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbNewLine

            change_symbol()
            I = 1


            Dim data As New List(Of Long)()
            Dim i2 As Long = 1
            Dim i1 As Long = 1
            I = 1

            'First loop Starts here ------------------------------------------------
            While I < Index


                I += 1

                NAME = Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 2).Value

                ' The old name is read only to find the record; it is not escaped differently from
                ' the other cells, since change_symbol has already rewritten the whole sheet.
                OldName = Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 1).value

                PARENT = Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 3).Value

                ALIASNAME = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 4).Value

                MAILINGNAME = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 5).Value

                NUMBERINGMETHOD = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 6).Value

                PREVENTDUPLICATES = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 7).Value

                MULTINARRATION = Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 8).Value

                AFFECTSSTOCK = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 9).Value

                ASMFGJRNL = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 10).Value

                ISTAXINVOICE = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 11).Value

                BEGINNINGNUMBER = Globals.ThisAddIn.Application.ActiveSheet.cells(I, 12).Value


                ' The NAME attribute with ACTION="Alter" selects the existing record, and the NAME
                ' child carries the new name. For example, A "Sales 1" with B "Sales Local" asks
                ' for that record to be renamed; a row with A equal to B keeps the name and alters
                ' the other fields.
                xml = xml & "<VOUCHERTYPE NAME=""" & OldName & """ ACTION=""Alter"">" & vbNewLine

                xml = xml & "<NAME>" & NAME & "</NAME>" & vbNewLine

                xml = xml & "<PARENT>" & PARENT & "</PARENT>" & vbNewLine

                If Not MAILINGNAME = "" Then
                    xml = xml & "<MAILINGNAME>" & MAILINGNAME & "</MAILINGNAME>" & vbNewLine
                End If

                If Not NUMBERINGMETHOD = "" Then
                    xml = xml & "<NUMBERINGMETHOD>" & NUMBERINGMETHOD & "</NUMBERINGMETHOD>" & vbNewLine
                End If

                If Not PREVENTDUPLICATES = "" Then
                    xml = xml & "<PREVENTDUPLICATES>" & PREVENTDUPLICATES & "</PREVENTDUPLICATES>" & vbNewLine

                End If
                If Not MULTINARRATION = "" Then
                    xml = xml & "<MULTINARRATION>" & MULTINARRATION & "</MULTINARRATION>" & vbNewLine
                End If

                If Not AFFECTSSTOCK = "" Then
                    xml = xml & "<AFFECTSSTOCK>" & AFFECTSSTOCK & "</AFFECTSSTOCK>" & vbNewLine
                End If
                If Not ASMFGJRNL = "" Then
                    xml = xml & "<ASMFGJRNL>" & ASMFGJRNL & "</ASMFGJRNL>" & vbNewLine
                End If
                If Not ISTAXINVOICE = "" Then
                    xml = xml & "<ISTAXINVOICE>" & ISTAXINVOICE & "</ISTAXINVOICE>" & vbNewLine
                End If
                If Not BEGINNINGNUMBER = "" Then
                    xml = xml & "<BEGINNINGNUMBER>" & BEGINNINGNUMBER & "</BEGINNINGNUMBER>" & vbNewLine
                End If

                xml = xml & "<LANGUAGENAME.LIST>" & vbNewLine

                xml = xml & "<NAME.LIST TYPE=""String"">" & vbNewLine
                ' NAME.LIST receives the new name, so the renamed record's name list starts with
                ' the value from column B.
                xml = xml & "<NAME>" & NAME & "</NAME>" & vbNewLine

                If Not ALIASNAME = "" Then
                    xml = xml & "<NAME>" & ALIASNAME & "</NAME>" & vbNewLine
                End If
                xml = xml & "</NAME.LIST>" & vbNewLine
                xml = xml & "<LANGUAGEID>1033</LANGUAGEID>" & vbNewLine

                xml = xml & " </LANGUAGENAME.LIST>" & vbNewLine

                xml = xml & " </VOUCHERTYPE>" & vbNewLine

            End While

            'Fisrt loop Ends here
            xml = xml & "</TALLYMESSAGE>" & vbNewLine

            xml = xml & "</REQUESTDATA>" & vbNewLine

            xml = xml & "</IMPORTDATA>" & vbNewLine

            xml = xml & "</BODY>" & vbNewLine

            xml = xml & "</ENVELOPE>"

            If rb_XML.Checked = True Or AsXMlData = True Then
                Dim path As String = savePAth & "\" & "VoucherTypes" & "_" & Date.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not File.Exists(path) Then

                    File.WriteAllText(path, xml)
                    EndPrb()
                    If all = True Then
                        Dim msgfrm As New Frm_MessageBox
                        msgfrm.Text = "Voucher Types"
                        msgfrm.lbl_Message.Text = "Voucher Types are converted to xml format"
                        msgfrm.ShowDialog()
                        exitStatusG = True
                    Else
                        EndPrb()
                        MessageBox.Show("Voucher Types are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        exitStatusG = True
                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Else
                TallyPushData_Masters(xml, "Voucher Types", all)
            End If


            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()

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
            MessageBox.Show("Voucher Types could not be altered: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)


            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()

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
    ''' Looks at every sheet whose A1 is exactly "Voucher Type Name" and checks rows 2 and 3 against
    ''' the two sample pairs named below. The count runs across all sheets, and the function returns
    ''' True only when it is exactly 2. For example, one template sheet holding both pairs gives 2
    ''' and True, while two such sheets give 4 and False.
    ''' </summary>
    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            'When an sample data has been imported The records to be vaolated are
            '1 Commercial Invoice	Sales
            '2 Contra			                Contra
            CheckIfSampleDataImport = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim OLDNAME As String = Nothing

            Dim sheetNum As Integer
            Dim TotalSheets As Integer = 1
            Dim samplecount As Integer = 0
            TotalSheets = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count

            For sheetNum = 1 To TotalSheets



                ' Selecting each sheet changes the active sheet, which is why the import routines
                ' reactivate actSHeet before reading.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetNum).Select()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Voucher Type Name" Then
                    Dim VoucherTypeName As String = Nothing
                    Dim ParentName As String = Nothing
                    Dim i As Integer = 2
                    'Check if the first 3 rows contains the sample data
                    Do Until i = 4

                        VoucherTypeName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i).Value)
                        ParentName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("B" & i).Value)

                        ' Each row can add at most one to the count, and the two pairs can appear
                        ' in either order.
                        If VoucherTypeName = "Commercial Invoice" And ParentName = "Sales" Then
                            samplecount = samplecount + 1

                        ElseIf VoucherTypeName = "Contra" And ParentName = "Contra" Then
                            samplecount = samplecount + 1

                        End If
                        i = i + 1
                    Loop
                End If


            Next

            'Once Done, check if all conditions are satisfied
            If samplecount = 2 Then
                CheckIfSampleDataImport = True

            End If
            Return CheckIfSampleDataImport
        Catch ex As Exception
            ' The function value was set to False at the start, so this path returns False after
            ' showing the message.
            EndPrb()

            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Could not identify column name in the template.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Function
    ''' <summary>
    ''' Escapes ampersands, quotes and less-than signs in every cell of the active sheet's used
    ''' range, using Excel's Replace on the selection. xlPart matches inside the cell text as well
    ''' as whole cells.
    ''' </summary>
    Protected Sub change_symbol()


        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()


        ' Ampersands are escaped before quotes on purpose. Done the other way round, the "&"
        ' inside each new "&quot;" would itself become "&amp;quot;". These replacements edit the
        ' worksheet cells in place, so the sheet stays altered until undo_change_symbol runs.
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="&lt;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' Reverses change_symbol in the opposite order, restoring ampersands last. For example, a cell
    ''' that originally held the text "&amp;quot;" was changed to "&amp;amp;quot;". The quote step
    ''' finds no "&amp;quot;" in that text, and the final step brings back "&amp;quot;". Restoring
    ''' ampersands first would turn it into a bare quote.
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
    ''' Entry point for callers that do not press OK. It records the active sheet, sets all to True
    ''' and dispatches on ActionType. Any exception from the routine it calls is ignored.
    ''' </summary>
    Public Sub PerformFunction()
        Try
            actSHeet = Globals.ThisAddIn.Application.ActiveSheet.Name
            all = True
            If ActionType = "Import" Then
                import_Voucher_to_Tally()
            ElseIf ActionType = "Update" Then
                update_Voucher_to_Tally()
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Order of checks: record the sheet, reject an empty sheet, require a folder for XML output,
    ''' then branch on the input mode. The worksheet mode always runs the create routine; the alter
    ''' routine can only be reached through PerformFunction.
    ''' </summary>
    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        Try
            actSHeet = Globals.ThisAddIn.Application.ActiveSheet.Name
            ValidateWorksheetIsNotEmpty()
            If Not workSheetNotEmpty Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The folder is required only when the radio button selects XML. A caller that sets
            ' AsXMlData relies on savePAth itself.
            If rb_XML.Checked = True And txt_FolderPath.Text = "" Then
                MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If rb_CurrentWorksheet.Checked = True Then
                ' If the sheet looks like the sample template, the user must confirm. Answering No
                ' turns screen updating and alerts back on and closes the form without importing.
                If CheckIfSampleDataImport() = True Then
                    If MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Else
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                        Exit Sub
                    End If
                End If

                StartPrb()
                ' The sheet chosen at entry is reactivated inside the routine, after the sample
                ' check may have moved to another sheet.
                import_Voucher_to_Tally()

            ElseIf rb_Input.Checked = True Then
                If txt_VoucherTypeName.Text = "" Then
                    ErrorProvider1.SetError(txt_VoucherTypeName, "Please enter the voucher type name.")
                    Exit Sub
                End If

                ' The placeholder text must match the entry LoadParent adds under the empty key
                ' exactly; it is how the code tells that no parent was chosen.
                If cb_Parent.Text = "----------------Select Parent----------------" Then
                    ErrorProvider1.SetError(cb_Parent, "Please select parent.")
                    Exit Sub
                End If
                WINCER_PF.processThread.Show("Creating Voucher Type...Please wait")

                'Code to insert the value

                import_Voucher_to_Tally_Input()
            End If

            ' Puts the Excel cursor back to the default after either mode has finished.
            Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
            Try
                AppActivate("Microsoft excel")
            Catch ex As Exception

            End Try
        Catch ex As Exception

            ' The error path restores the cursor, alerts and screen updating before closing, so
            ' Excel is not left with updating switched off.
            Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Voucher Types could not be imported: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End Try
    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        ' If the dialog is cancelled, SelectedPath keeps its previous value, which is empty the
        ' first time. The OK button's folder check then still rejects it.
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub
    ''' <summary>
    ''' Whenever the form closes, alerts and screen updating are switched back on.
    ''' </summary>
    Private Sub Frm_ImportVoucherTypes_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Each combo box starts on its first item. import_Voucher_to_Tally_Input calls
    ''' SelectedItem.ToString() on them, which needs a selection.
    ''' </summary>
    Private Sub Frm_ImportVoucherTypes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadParent()
        cb_NumberingMethod.SelectedIndex = 0
        Cb_AffectsStock.SelectedIndex = 0
        Cb_AsMfgJournal.SelectedIndex = 0
        cb_IsInvoiceTax.SelectedIndex = 0
        cb_UseExciseTraderInvoice.SelectedIndex = 0
        cb_UseForExcise.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Fills cb_Parent from an ODBC query. The key is a mailing name and the value is a parent,
    ''' with a placeholder under the empty key first. Any failure, such as a missing DSN, is ignored
    ''' and leaves the list as far as it got.
    ''' </summary>
    Protected Sub LoadParent()
        Try
            Dim hash As Dictionary(Of String, String) = New Dictionary(Of String, String)()
            cb_Parent.DataSource = Nothing
            hash.Clear()

            hash.Add("", "----------------Select Parent----------------")
            Dim odbConn As OdbcConnection = Nothing
            Dim LoadedTables As List(Of String) = New List(Of String)

            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
            ' matches the process's bitness.
            If IntPtr.Size = 4 Then

                odbConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                odbConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            'select query
            Dim myqString As String = "Select $Parent,$MailingName from VoucherType Order By $Parent"
            Dim myodbCMD As OdbcCommand = New OdbcCommand(myqString)
            odbConn.Open()
            myodbCMD.Connection = odbConn
            Dim reader As OdbcDataReader = myodbCMD.ExecuteReader()
            While reader.Read()

                Try
                    ' Because rows arrive sorted by parent, each parent is added once, paired with
                    ' the mailing name of the first row that carries it.
                    If hash.ContainsValue(reader(0).ToString()) Then
                    Else
                        ' Two parents sharing one mailing name would repeat a dictionary key. Add
                        ' then throws, and the inner catch drops that row.
                        hash.Add(reader(1).ToString(), reader(0).ToString())
                    End If
                Catch ex As Exception

                End Try
            End While
            odbConn.Close()
            cb_Parent.DataSource = New BindingSource(hash, Nothing)
            cb_Parent.DisplayMember = "Value"
            cb_Parent.ValueMember = "Key"
            ' Moving to index 1 and back to 0 makes SelectedIndexChanged fire for the placeholder,
            ' which clears the mailing name box. When the query returns no parents, index 1 does
            ' not exist; the throw is caught by the outer catch and the list keeps only the
            ' placeholder.
            cb_Parent.SelectedIndex = 1
            cb_Parent.SelectedIndex = 0

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds a one-record create envelope from the form's controls and saves it or posts it
    ''' through TallyPushData. Unlike the worksheet paths, every element is written even when its
    ''' value is empty. ASORIGINAL and the two excise flags are also sent.
    ''' </summary>
    Protected Sub import_Voucher_to_Tally_Input()

        Dim NAME As String
        Dim NUMBERINGMETHOD As String
        Dim AFFECTSSTOCK As String
        Dim ASMFGJRNL As String
        Dim ISTAXINVOICE As String
        Dim BEGINNINGNUMBER As String
        Dim ISTRADERINVOICE As String
        Dim ISEXCISEINVOICE As String

        Dim Parent As String = Nothing
        Dim MailingName As String = Nothing
        Dim I As Double = 1
        Dim J As Integer = Nothing

        Dim xml As String = ""

        'XML inhead part
        xml = xml & "<ENVELOPE>" & vbNewLine

        xml = xml & "<HEADER>" & vbNewLine

        xml = xml & "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbNewLine

        xml = xml & "</HEADER>" & vbNewLine

        xml = xml & "<BODY>" & vbNewLine

        xml = xml & "<IMPORTDATA>" & vbNewLine

        xml = xml & "<REQUESTDESC>" & vbNewLine

        xml = xml & "<REPORTNAME>All Masters</REPORTNAME>" & vbNewLine

        xml = xml & "</REQUESTDESC>" & vbNewLine

        xml = xml & "<REQUESTDATA>" & vbNewLine
        xml = xml & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbNewLine


        Dim data As New List(Of Long)()
        Dim i2 As Long = 1
        Dim i1 As Long = 1
        ' The parent and mailing name go only into element text, where a quote needs no escaping.
        ' The name also goes into attributes, so it gets quote escaping as well.
        Parent = Replace(Replace(cb_Parent.Text.ToString(), "&", "&amp;"), "<", "&lt;")
        ' change_symbol is not run on this path, so the ampersand, quote and less-than sign in the
        ' typed names are escaped here directly.
        NAME = Replace(Replace(Replace(txt_VoucherTypeName.Text, "&", "&amp;"), """", "&quot;"), "<", "&lt;")

        MailingName = Replace(Replace(txt_mailingName.Text, "&", "&amp;"), "<", "&lt;")

        NUMBERINGMETHOD = cb_NumberingMethod.SelectedItem.ToString()


        AFFECTSSTOCK = Cb_AffectsStock.SelectedItem.ToString()

        ASMFGJRNL = Cb_AsMfgJournal.SelectedItem.ToString()

        ISTAXINVOICE = cb_IsInvoiceTax.SelectedItem.ToString()

        ISTRADERINVOICE = cb_UseExciseTraderInvoice.SelectedItem.ToString()

        ISEXCISEINVOICE = cb_UseForExcise.SelectedItem.ToString()

        BEGINNINGNUMBER = txt_BeginningNum.Text

        xml = xml & "<VOUCHERTYPE NAME=""" & NAME & """ RESERVEDNAME=""" & NAME & """>" & vbNewLine

        xml = xml & "<PARENT>" & Parent & "</PARENT>" & vbNewLine

        xml = xml & "<MAILINGNAME>" & MailingName & "</MAILINGNAME>" & vbNewLine
        xml = xml & "<NUMBERINGMETHOD>" & NUMBERINGMETHOD & "</NUMBERINGMETHOD>" & vbNewLine

        xml = xml & "<ASORIGINAL>Yes</ASORIGINAL>" & vbNewLine

        xml = xml & "<AFFECTSSTOCK>" & AFFECTSSTOCK & "</AFFECTSSTOCK>" & vbNewLine
        xml = xml & "<ASMFGJRNL>" & ASMFGJRNL & "</ASMFGJRNL>" & vbNewLine

        xml = xml & "<ISTAXINVOICE>" & ISTAXINVOICE & "</ISTAXINVOICE>" & vbNewLine

        xml = xml & "<USEFOREXCISETRADERINVOICE>" & ISTRADERINVOICE & "</USEFOREXCISETRADERINVOICE>" & vbNewLine

        xml = xml & "<USEFOREXCISE>" & ISEXCISEINVOICE & "</USEFOREXCISE>" & vbNewLine

        xml = xml & "<BEGINNINGNUMBER>" & BEGINNINGNUMBER & "</BEGINNINGNUMBER>" & vbNewLine

        xml = xml & "<LANGUAGENAME.LIST>" & vbNewLine

        xml = xml & "<NAME.LIST TYPE=""String"">" & vbNewLine
        xml = xml & "<NAME>" & NAME & "</NAME>" & vbNewLine
        xml = xml & "</NAME.LIST>" & vbNewLine
        xml = xml & "<LANGUAGEID>1033</LANGUAGEID>" & vbNewLine

        xml = xml & " </LANGUAGENAME.LIST>" & vbNewLine

        xml = xml & " </VOUCHERTYPE>" & vbNewLine

        xml = xml & "</TALLYMESSAGE>" & vbNewLine

        xml = xml & "</REQUESTDATA>" & vbNewLine

        xml = xml & "</IMPORTDATA>" & vbNewLine

        xml = xml & "</BODY>" & vbNewLine

        xml = xml & "</ENVELOPE>"


        If rb_XML.Checked = True Or AsXMlData = True Then
            ' The file name is stamped to the second. A file left by an earlier run within the
            ' same second triggers "File already exists".
            Dim path As String = savePAth & "\" & "VoucherTypes" & "_" & Date.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
            ' When the file already exists, Exit Sub leaves the form open so the user can try
            ' again. A successful write falls through and closes the form.
            If Not File.Exists(path) Then

                File.WriteAllText(path, xml)
                EndPrb()
                If all = True Then
                    Dim msgfrm As New Frm_MessageBox
                    msgfrm.Text = "Voucher Types"
                    msgfrm.lbl_Message.Text = "Voucher Types are converted to xml format"
                    msgfrm.ShowDialog()
                    exitStatus = True
                Else
                    MessageBox.Show("Voucher Types are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    exitStatus = True
                End If

            Else
                EndPrb()
                MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If

        Else
            ' The typed-input path posts through this form's own TallyPushData rather than
            ' TallyPushData_Masters, so its result messages and failure flag come from that
            ' method.
            TallyPushData(xml)
        End If


        Me.Close()


    End Sub

    Private Sub cb_Parent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Parent.SelectedIndexChanged
        ' The combo box's value is the mailing name key from LoadParent, so picking a parent
        ' pre-fills its mailing name. The placeholder's empty key clears the box.
        txt_mailingName.Text = cb_Parent.SelectedValue.ToString()
    End Sub

    Private Sub rb_Input_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Input.CheckedChanged

        ' The input tabs can be edited only in typed-input mode; selecting worksheet mode disables
        ' them.
        TabControl1.Enabled = True
    End Sub
    Private Sub rb_CurrentWorksheet_CheckedChanged(sender As Object, e As EventArgs) Handles rb_CurrentWorksheet.CheckedChanged
        TabControl1.Enabled = False

    End Sub
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        ' The folder controls appear only when XML output is chosen and are hidden again when the
        ' server option is picked.
        If rb_XML.Checked = True Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    Private Sub rb_Tally_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Tally.CheckedChanged

        If rb_Tally.Checked = True Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            ' Opens the help topic for this form from gReHelpFile. Any error while opening it is
            ' ignored.
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "VoucherTypes.html")
        Catch ex As Exception

        End Try
    End Sub
End Class
