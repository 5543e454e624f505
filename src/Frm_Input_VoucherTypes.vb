' Collects the settings of one voucher type, either to create a new one or to alter an existing
' one, and turns them into an import XML envelope. The envelope is either written to a timestamped
' file in a chosen folder or handed to TallyPushData_Masters. On Load, the parent list is filled
' over ODBC, using a DSN chosen by process bitness. In "Alter Single" mode, Load also pre-fills
' the controls from the row named by VoucherTypeName and keeps that stored name in oldVchTypeName.
' The caller must set Type, and VoucherTypeName when altering, before the form loads, because both
' Load and Btn_Ok_Click branch on Type. Every close path runs FormClosed, which restores the host
' application's DisplayAlerts and ScreenUpdating.
Imports System.IO
Imports System.Data.Odbc
Imports WINCER_PF

Public Class Frm_Input_VoucherTypes
    ''' <summary>
    ''' Mode switch read by Load and Btn_Ok_Click. Only "Create" and "Alter Single" lead to a
    ''' request. Any other value passes validation but builds nothing, and Load skips the pre-fill.
    ''' </summary>
    Public Type As String = Nothing
    ''' <summary>
    ''' Set to True by TallyPushData when a post is reported as failed or the server cannot be
    ''' reached.
    ''' </summary>
    Private exitStatus As Boolean = False
    ''' <summary>
    ''' When True, results are shown in a Frm_MessageBox dialog instead of a standard MessageBox.
    ''' The same value is passed on to TallyPushData_Masters.
    ''' </summary>
    Dim all As Boolean = False
    ''' <summary>
    ''' When True, XML file output is used even if rb_XML is not checked. Btn_Ok_Click checks
    ''' savePAth only when rb_XML is checked, so a caller that sets this flag must also set
    ''' savePAth.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Output folder for XML files. It is filled only by btn_BrowseForFolder_Click, so typing into
    ''' txt_FolderPath does not change it.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name looked up by LoadVoucherTypeSingle in alter mode. Single quotes are doubled before it
    ''' goes into the query.
    ''' </summary>
    Public VoucherTypeName As String = Nothing
    Public ListOfVoucherTypes As New List(Of String)
    ''' <summary>
    ''' Name as stored on the server, captured at load. The alter request uses it to address the
    ''' existing record even after the user edits the name box.
    ''' </summary>
    Private oldVchTypeName As String = Nothing
    ''' <summary>
    ''' Runs on every close, including the Me.Close calls in the builders and in btn_Cancel_Click,
    ''' so the host is restored whether the user submits or cancels.
    ''' </summary>
    Private Sub Frm_Input_VoucherTypes_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Works together with rb_Tally_CheckedChanged: each handler reacts only when its own radio
    ''' becomes checked, so the folder controls show exactly while XML output is chosen.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The checks run in order, and the first one that fails sets its error icon and returns, so at
    ''' most one new error is flagged per click. Any exception from the builders falls to the outer
    ''' catch, which leaves the form open.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Try
            If txt_VoucherTypeName.Text = "" Then
                ErrorProvider1.SetError(txt_VoucherTypeName, "Please enter the voucher type name.")
                Exit Sub
            End If
            ' Compares against the placeholder text that LoadParentNew puts at index 0. If that
            ' text changes, it must change in both places or an unselected parent will pass.
            If cb_Parent.SelectedItem = "----------------Select Parent----------------" Then
                ErrorProvider1.SetError(cb_Parent, "Please select parent.")
                Exit Sub
            End If
            ' The folder is required only for the XML radio. An empty savePAth here means the
            ' browse dialog was never used or was cancelled before any folder was picked.
            If rb_XML.Checked AndAlso String.IsNullOrEmpty(savePAth) Then
                ErrorProvider1.SetError(txt_FolderPath, "Please select a folder.")
                Exit Sub
            End If
            ' processThread.Show starts a progress message. EndPrb ends it on the file-writing
            ' paths in the builders and in the catch below.
            If Type = "Create" Then
                processThread.Show("Creating Voucher Type...Please wait")
                import_Voucher_to_Tally_Input()
            ElseIf Type = "Alter Single" Then
                processThread.Show("Altering Voucher Type...Please wait")
                Alter_Voucher_to_Tally_Input()
            End If
            ' Brings the window titled "Microsoft excel" forward. A failure, for example when no
            ' such window exists, is ignored so that it does not show an error after a successful
            ' run.
            Try
                AppActivate("Microsoft excel")
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Ends the progress message before the error is shown, so the two are not left on
            ' screen together.
            EndPrb()
            MessageBox.Show(ex.Message, "Voucher Types", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a create request from the current control values, then writes it to a file or pushes
    ''' it to the server. On success the form closes. When the target file already exists, the
    ''' method returns early and the form stays open.
    ''' </summary>
    Protected Sub import_Voucher_to_Tally_Input()
        Dim x As String = Nothing
        Dim s As String = Nothing


        Dim xml_data As String
        Dim key As Double = 1
        Dim xl_row As Integer
        Dim NameVar As String
        Dim MailingNameVar As String
        Dim NumberingMethodVar As String
        Dim PreventDuplicateVar As String
        Dim AffectsStockVar As String
        Dim AsMfgJrnlVar As String
        Dim IsTaxInvoiceVar As String
        Dim UseForExciseTraderInvoiceVar As String
        Dim UseForExciseVar As String
        Dim BeginNumberVar As String

        xml_data = ""
        xml_data = xml_data + "<ENVELOPE>" + vbCrLf
        xml_data = xml_data + "<HEADER>" + vbCrLf
        xml_data = xml_data + "<TALLYREQUEST>Import Data</TALLYREQUEST>" + vbCrLf
        xml_data = xml_data + "</HEADER>" + vbCrLf
        xml_data = xml_data + "<BODY>" + vbCrLf
        xml_data = xml_data + "<IMPORTDATA>" + vbCrLf
        xml_data = xml_data + "<REQUESTDESC>" + vbCrLf
        xml_data = xml_data + "<REPORTNAME>All Masters</REPORTNAME>" + vbCrLf
        xml_data = xml_data + "</REQUESTDESC>" + vbCrLf
        xml_data = xml_data + "<REQUESTDATA>" + vbCrLf

        xml_data = xml_data + "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" + vbCrLf
        Dim AList As New List(Of Long)
        Dim LedCounter As Long = 1
        Dim KCounter As Long = 1

        ' The parent comes from the combo's Text. Escape turns markup characters into entities,
        ' for example "Sales & Returns" becomes "Sales &amp; Returns".
        Dim x_Parent As String = System.Security.SecurityElement.Escape(cb_Parent.Text.ToString)
        ' The XML markup characters are escaped. The same escaped value fills the NAME attribute,
        ' the RESERVEDNAME attribute and the NAME element.
        NameVar = System.Security.SecurityElement.Escape(txt_VoucherTypeName.Text)
        MailingNameVar = System.Security.SecurityElement.Escape(txt_mailingName.Text)
        ' Load sets each of these combos to index 0. If the user types text that is not in the
        ' list, SelectedItem is Nothing, ToString throws, and Btn_Ok_Click reports the exception.
        NumberingMethodVar = cb_NumberingMethod.SelectedItem.ToString
        PreventDuplicateVar = cb_PreventDuplicates.SelectedItem.ToString
        AffectsStockVar = Cb_AffectsStock.SelectedItem.ToString
        AsMfgJrnlVar = Cb_AsMfgJournal.SelectedItem.ToString
        IsTaxInvoiceVar = cb_IsInvoiceTax.SelectedItem.ToString
        UseForExciseTraderInvoiceVar = cb_UseExciseTraderInvoice.SelectedItem.ToString
        UseForExciseVar = cb_UseForExcise.SelectedItem.ToString
        BeginNumberVar = txt_BeginningNum.Text

        xml_data = xml_data + "<VOUCHERTYPE NAME=""" & NameVar & """ RESERVEDNAME=""" & NameVar & """>" + vbCrLf
        xml_data = xml_data + "<PARENT>" & x_Parent & "</PARENT>" + vbCrLf
        xml_data = xml_data + "<MAILINGNAME>" & MailingNameVar & "</MAILINGNAME>" + vbCrLf
        xml_data = xml_data + "<NUMBERINGMETHOD>" & NumberingMethodVar & "</NUMBERINGMETHOD>" + vbCrLf
        xml_data = xml_data + "<PREVENTDUPLICATES>" & PreventDuplicateVar & "</PREVENTDUPLICATES>" + vbCrLf
        ' ASORIGINAL is always Yes, in both the create and the alter request.
        xml_data = xml_data + "<ASORIGINAL>Yes</ASORIGINAL>" + vbCrLf
        xml_data = xml_data + "<AFFECTSSTOCK>" & AffectsStockVar & "</AFFECTSSTOCK>" + vbCrLf
        xml_data = xml_data + "<ASMFGJRNL>" & AsMfgJrnlVar & "</ASMFGJRNL>" + vbCrLf
        xml_data = xml_data + "<ISTAXINVOICE>" & IsTaxInvoiceVar & "</ISTAXINVOICE>" + vbCrLf
        xml_data = xml_data + "<USEFOREXCISETRADERINVOICE>" & UseForExciseTraderInvoiceVar & "</USEFOREXCISETRADERINVOICE>" + vbCrLf
        xml_data = xml_data + "<USEFOREXCISE>" & UseForExciseVar & "</USEFOREXCISE>" + vbCrLf
        xml_data = xml_data + "<BEGINNINGNUMBER>" & BeginNumberVar & "</BEGINNINGNUMBER>" + vbCrLf
        xml_data = xml_data + "<LANGUAGENAME.LIST>" + vbCrLf
        xml_data = xml_data + "<NAME.LIST TYPE=""String"">" + vbCrLf
        xml_data = xml_data + "<NAME>" & NameVar & "</NAME>" + vbCrLf
        xml_data = xml_data + "</NAME.LIST>" + vbCrLf
        xml_data = xml_data + "<LANGUAGEID>1033</LANGUAGEID>" + vbCrLf
        xml_data = xml_data + " </LANGUAGENAME.LIST>" + vbCrLf
        xml_data = xml_data + " </VOUCHERTYPE>" + vbCrLf
        xml_data = xml_data + "</TALLYMESSAGE>" + vbCrLf
        xml_data = xml_data + "</REQUESTDATA>" + vbCrLf
        xml_data = xml_data + "</IMPORTDATA>" + vbCrLf
        xml_data = xml_data + "</BODY>" + vbCrLf
        xml_data = xml_data + "</ENVELOPE>"

        ' XML output is chosen when the radio is checked or the caller set AsXMlData. Otherwise
        ' the request goes to the server.
        If rb_XML.Checked = True Or AsXMlData = True Then
            Dim ImportPath As String
            ' The file name carries a timestamp to the second in the "dd_MMM_yyyy_HH_mm_ss"
            ' pattern, where MMM is the current culture's month abbreviation. Two saves within the
            ' same second therefore map to the same name, and the check below catches that.
            ImportPath = savePAth & "\" & "VoucherTypes_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
            ' An existing file is never overwritten. In that case the progress message is ended, a
            ' message is shown, and Exit Sub skips Me.Close.
            If File.Exists(ImportPath) = False Then

                IO.File.WriteAllText(ImportPath, xml_data)
                EndPrb()
                If all = True Then
                    Dim msg1 As New Frm_MessageBox
                    msg1.Text = "Voucher Types"
                    msg1.lbl_Message.Text = "Voucher Types are converted to xml format"
                    msg1.ShowDialog()
                    ' Sets the shared exitStatusG flag once the file has been written.
                    exitStatusG = True
                Else
                    MessageBox.Show("Voucher Types are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    exitStatusG = True
                End If
            Else
                EndPrb()
                MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        Else


            ' Hands the envelope to TallyPushData_Masters with a caption and the all flag. The
            ' form then closes, unless that call throws, in which case Btn_Ok_Click reports the
            ' exception and the form stays open.
            TallyPushData_Masters(xml_data, "Voucher Types", all)



        End If
        Me.Close()

    End Sub
    ''' <summary>
    ''' Builds the same envelope as import_Voucher_to_Tally_Input. The only difference is the
    ''' VOUCHERTYPE opening tag, which carries the stored name and Action="Alter". Output, messages
    ''' and closing behave the same as in the create path.
    ''' </summary>
    Protected Sub Alter_Voucher_to_Tally_Input()
        Dim x As String = Nothing
        Dim s As String = Nothing


        Dim xml_data As String
        Dim key As Double = 1
        Dim xl_row As Integer
        Dim NameVar As String
        Dim MailingNameVar As String
        Dim NumberingMethodVar As String
        Dim PreventDuplicateVar As String
        Dim AffectsStockVar As String
        Dim AsMfgJrnlVar As String
        Dim IsTaxInvoiceVar As String
        Dim UseForExciseTraderInvoiceVar As String
        Dim UseForExciseVar As String
        Dim BeginNumberVar As String

        xml_data = ""
        xml_data = xml_data + "<ENVELOPE>" + vbCrLf
        xml_data = xml_data + "<HEADER>" + vbCrLf
        xml_data = xml_data + "<TALLYREQUEST>Import Data</TALLYREQUEST>" + vbCrLf
        xml_data = xml_data + "</HEADER>" + vbCrLf
        xml_data = xml_data + "<BODY>" + vbCrLf
        xml_data = xml_data + "<IMPORTDATA>" + vbCrLf
        xml_data = xml_data + "<REQUESTDESC>" + vbCrLf
        xml_data = xml_data + "<REPORTNAME>All Masters</REPORTNAME>" + vbCrLf
        xml_data = xml_data + "</REQUESTDESC>" + vbCrLf
        xml_data = xml_data + "<REQUESTDATA>" + vbCrLf

        xml_data = xml_data + "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" + vbCrLf
        Dim AList As New List(Of Long)
        Dim LedCounter As Long = 1
        Dim KCounter As Long = 1

        Dim x_Parent As String = System.Security.SecurityElement.Escape(cb_Parent.Text.ToString)
        NameVar = System.Security.SecurityElement.Escape(txt_VoucherTypeName.Text)
        MailingNameVar = System.Security.SecurityElement.Escape(txt_mailingName.Text)
        NumberingMethodVar = cb_NumberingMethod.SelectedItem.ToString
        PreventDuplicateVar = cb_PreventDuplicates.SelectedItem.ToString
        AffectsStockVar = Cb_AffectsStock.SelectedItem.ToString
        AsMfgJrnlVar = Cb_AsMfgJournal.SelectedItem.ToString
        IsTaxInvoiceVar = cb_IsInvoiceTax.SelectedItem.ToString
        UseForExciseTraderInvoiceVar = cb_UseExciseTraderInvoice.SelectedItem.ToString
        UseForExciseVar = cb_UseForExcise.SelectedItem.ToString
        BeginNumberVar = txt_BeginningNum.Text

        ' NAME carries the name loaded from the server, while RESERVEDNAME and NAME.LIST carry the
        ' edited text, so a renamed type still matches its existing record. If
        ' LoadVoucherTypeSingle found no row, oldVchTypeName is Nothing and this line throws;
        ' Btn_Ok_Click reports the exception, so nothing is sent and the form stays open.
        xml_data = xml_data + "<VOUCHERTYPE NAME=""" & System.Security.SecurityElement.Escape(oldVchTypeName.ToString) & """ RESERVEDNAME=""" & NameVar & """ Action=""Alter"">" + vbCrLf
        xml_data = xml_data + "<PARENT>" & x_Parent & "</PARENT>" + vbCrLf
        xml_data = xml_data + "<MAILINGNAME>" & MailingNameVar & "</MAILINGNAME>" + vbCrLf
        xml_data = xml_data + "<NUMBERINGMETHOD>" & NumberingMethodVar & "</NUMBERINGMETHOD>" + vbCrLf
        xml_data = xml_data + "<PREVENTDUPLICATES>" & PreventDuplicateVar & "</PREVENTDUPLICATES>" + vbCrLf
        xml_data = xml_data + "<ASORIGINAL>Yes</ASORIGINAL>" + vbCrLf
        xml_data = xml_data + "<AFFECTSSTOCK>" & AffectsStockVar & "</AFFECTSSTOCK>" + vbCrLf
        xml_data = xml_data + "<ASMFGJRNL>" & AsMfgJrnlVar & "</ASMFGJRNL>" + vbCrLf
        xml_data = xml_data + "<ISTAXINVOICE>" & IsTaxInvoiceVar & "</ISTAXINVOICE>" + vbCrLf
        xml_data = xml_data + "<USEFOREXCISETRADERINVOICE>" & UseForExciseTraderInvoiceVar & "</USEFOREXCISETRADERINVOICE>" + vbCrLf
        xml_data = xml_data + "<USEFOREXCISE>" & UseForExciseVar & "</USEFOREXCISE>" + vbCrLf
        xml_data = xml_data + "<BEGINNINGNUMBER>" & BeginNumberVar & "</BEGINNINGNUMBER>" + vbCrLf
        xml_data = xml_data + "<LANGUAGENAME.LIST>" + vbCrLf
        xml_data = xml_data + "<NAME.LIST TYPE=""String"">" + vbCrLf
        xml_data = xml_data + "<NAME>" & NameVar & "</NAME>" + vbCrLf
        xml_data = xml_data + "</NAME.LIST>" + vbCrLf
        xml_data = xml_data + "<LANGUAGEID>1033</LANGUAGEID>" + vbCrLf
        xml_data = xml_data + " </LANGUAGENAME.LIST>" + vbCrLf
        xml_data = xml_data + " </VOUCHERTYPE>" + vbCrLf
        xml_data = xml_data + "</TALLYMESSAGE>" + vbCrLf
        xml_data = xml_data + "</REQUESTDATA>" + vbCrLf
        xml_data = xml_data + "</IMPORTDATA>" + vbCrLf
        xml_data = xml_data + "</BODY>" + vbCrLf
        xml_data = xml_data + "</ENVELOPE>"

        If rb_XML.Checked = True Or AsXMlData = True Then
            Dim ImportPath As String
            ImportPath = savePAth & "\" & "VoucherTypes_" & DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
            If File.Exists(ImportPath) = False Then

                IO.File.WriteAllText(ImportPath, xml_data)
                EndPrb()
                If all = True Then
                    Dim msg1 As New Frm_MessageBox
                    msg1.Text = "Voucher Types"
                    msg1.lbl_Message.Text = "Voucher Types are converted to xml format"
                    msg1.ShowDialog()
                    exitStatusG = True
                Else
                    MessageBox.Show("Voucher Types are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    exitStatusG = True
                End If
            Else
                EndPrb()
                MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        Else


            TallyPushData_Masters(xml_data, "Voucher Types", all)



        End If
        Me.Close()

    End Sub
    ''' <summary>
    ''' Posts an XML request to the server on localhost port 9000 and summarises the reply's
    ''' counters in a message. It also accepts a LINEERROR column on the failure path. Any
    ''' exception, whether from connecting, writing, reading or parsing, ends in the "Unable to
    ''' connect" message and sets exitStatus.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)

        Dim objRequest As System.Net.WebRequest = Nothing
        ' start a XML HTTP request

        Dim strXml As String = ""
        strXml = XMLData
        objRequest = System.Net.WebRequest.Create("http://localhost:9000")
        ' set the header content
        DirectCast(objRequest, System.Net.HttpWebRequest).UserAgent = ".NET Framework Example Client"
        objRequest.Method = "POST"
        ' POST the XML data to TALLY
        Dim xmlStr As String = strXml
        ' ContentLength below is set to the UTF-8 byte count, not the character count, so names
        ' whose characters take two or more bytes are still counted correctly.
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(xmlStr) ' xmlStr is having the XML Request

        objRequest.ContentType = "application/strXml-www-form-urlencoded"
        objRequest.ContentLength = bytes.Length
        ' set the content length equal to xml string length
        Dim objResponse As System.Net.WebResponse = Nothing
        Try
            Dim requestStream As IO.Stream = objRequest.GetRequestStream()
            requestStream.Write(bytes, 0, bytes.Length)
            requestStream.Close()

            'get the RESPONSE into a dataset

            objResponse = objRequest.GetResponse()

            Dim responseDesc As String = DirectCast(objResponse, System.Net.HttpWebResponse).StatusDescription.ToString()
            requestStream = objResponse.GetResponseStream()
            Dim reader As IO.StreamReader = New IO.StreamReader(requestStream)

            Dim output As String = reader.ReadToEnd.ToString
            Dim j As Integer = 0
            ' InStrRev gives the 1-based position of the last "<LINEERROR>", or 0 when the reply
            ' has none.
            j = InStrRev(output, "<LINEERROR>")

            Dim PostedSuccessfully As Boolean
            Dim Value As String
            Dim ErrorValue As String = Nothing
            ErrorValue = ""
            Dim dt As New DataTable

            Value = output
            ' The first branch runs only when the response has no <LINEERROR> and its ERRORS count
            ' is 0.
            PostedSuccessfully = System.Text.RegularExpressions.Regex.IsMatch(Value, "<ERRORS>[1-9]")
            If j = 0 And PostedSuccessfully = False Then
                Dim ds As New DataSet
                ' ReadXml infers tables from the reply, and Tables(0) is the first one inferred.
                ' The row indexers below need the Created, Altered, Combined, Ignored and Deleted
                ' columns in that table; a missing column throws, and the outer catch reports it.
                ds.ReadXml(New System.IO.StringReader(output))
                dt = ds.Tables(0)
                For Each rows As DataRow In dt.Rows
                    ' Only non-zero counters are listed. For example, Created "1" with every other
                    ' counter "0" gives the message "Created :1". When all counters are zero, the
                    ' message is empty.
                    If Not rows("Created").ToString = "0" Then
                        ErrorValue = ErrorValue & "Created :" & rows("Created").ToString & vbCrLf
                    End If
                    If Not rows("Altered").ToString = "0" Then
                        ErrorValue = ErrorValue & "Altered :" & rows("Altered").ToString & vbCrLf
                    End If
                    If Not rows("Combined").ToString = "0" Then
                        ErrorValue = ErrorValue & "Combined :" & rows("Combined").ToString & vbCrLf
                    End If
                    If Not rows("Ignored").ToString = "0" Then
                        ErrorValue = ErrorValue & "Ignored :" & rows("Ignored").ToString & vbCrLf
                    End If
                    If Not rows("Deleted").ToString = "0" Then
                        ErrorValue = ErrorValue & "Deleted :" & rows("Deleted").ToString & vbCrLf
                    End If

                Next
                ' The reader and streams are closed explicitly only on this branch. The Finally
                ' block closes the response on every path.
                reader.Close()
                requestStream.Close()
                objResponse.Close()
                bytes = Nothing
                xmlStr = Nothing
                output = Nothing
                responseDesc = Nothing
                requestStream = Nothing

                EndPrb()
                Try
                    AppActivate("Microsoft excel")

                Catch ex As Exception

                End Try

                If all = True Then
                    Dim msg1 As New Frm_MessageBox
                    msg1.Text = "Voucher Types"
                    msg1.lbl_Message.Text = ErrorValue
                    msg1.ShowDialog()

                Else
                    MessageBox.Show(ErrorValue, "Voucher Types", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If


            Else
                ' The failure branch parses the reply the same way, but it also adds each
                ' non-empty LINEERROR text after the counters, and the result is shown after the
                ' "Failed to POST," prefix.
                Dim DS1 As New DataSet
                DS1.ReadXml(New System.IO.StringReader(output))
                dt = DS1.Tables(0)
                For Each rows As DataRow In dt.Rows
                    If Not rows("Created").ToString = "0" Then
                        ErrorValue = ErrorValue & "Created :" & rows("Created").ToString & vbCrLf
                    End If
                    If Not rows("Altered").ToString = "0" Then
                        ErrorValue = ErrorValue & "Altered :" & rows("Altered").ToString & vbCrLf
                    End If
                    If Not rows("Combined").ToString = "0" Then
                        ErrorValue = ErrorValue & "Combined :" & rows("Combined").ToString & vbCrLf
                    End If
                    If Not rows("Ignored").ToString = "0" Then
                        ErrorValue = ErrorValue & "Ignored :" & rows("Ignored").ToString & vbCrLf
                    End If
                    If Not rows("Deleted").ToString = "0" Then
                        ErrorValue = ErrorValue & "Deleted :" & rows("Deleted").ToString & vbCrLf
                    End If
                    If Not rows("LINEERROR").ToString = "" Then
                        ErrorValue = ErrorValue & "Error :" & rows("LINEERROR").ToString & vbCrLf
                    End If
                Next
                EndPrb()
                Try
                    AppActivate("Microsoft excel")

                Catch ex As Exception

                End Try
                ' The flag is set before the message is shown, so it is already True while the
                ' dialog is open.
                exitStatus = True
                MessageBox.Show("Failed to POST," & ErrorValue & "", "Voucher Types", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            EndPrb()
            exitStatus = True
            MessageBox.Show("Unable to connect to the tally server", "Voucher Types", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Finally
            If objResponse IsNot Nothing Then objResponse.Close()
        End Try
    End Sub


    ''' <summary>
    ''' The parent list is loaded first, then every option combo is set to index 0, so that the
    ''' builders' SelectedItem.ToString finds a value. In alter mode, LoadVoucherTypeSingle then
    ''' overwrites these defaults with the stored record.
    ''' </summary>
    Private Sub Frm_Input_VoucherTypes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadParentNew()
        cb_PreventDuplicates.SelectedIndex = 0
        cb_NumberingMethod.SelectedIndex = 0
        Cb_AffectsStock.SelectedIndex = 0
        Cb_AsMfgJournal.SelectedIndex = 0
        cb_IsInvoiceTax.SelectedIndex = 0
        cb_UseExciseTraderInvoice.SelectedIndex = 0
        cb_UseForExcise.SelectedIndex = 0
        If Type = "Alter Single" Then
            LoadVoucherTypeSingle()
        End If
    End Sub
    ''' <summary>
    ''' Fills cb_Parent from a dictionary keyed by mailing name whose values are parent names, shown
    ''' through a BindingSource with Value as the display text. A parent already present is skipped,
    ''' and a duplicate key throws inside the inner Try and is skipped. Any other failure ends the
    ''' method silently.
    ''' </summary>
    Protected Sub LoadParent()
        Try
            Dim Parentdict As New Dictionary(Of String, String)
            cb_Parent.DataSource = Nothing
            Parentdict.Clear()

            Parentdict.Add("", "----------------Select Parent----------------")
            Dim content As OdbcConnection = Nothing
            Dim ulId As List(Of String) = New List(Of String)()
            ' A 4-byte IntPtr means a 32-bit process, which uses the TallyODBC_9000 DSN. An 8-byte
            ' IntPtr uses the 64-bit DSN. For any other size the connection stays Nothing, Open
            ' throws, and the catch ends the method.
            If IntPtr.Size = 4 Then
                content = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                content = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim str As String = "Select $Parent,$MailingName from VoucherType Order By $Parent"
            Dim cmd As New OdbcCommand(str)
            content.Open()
            cmd.Connection = content
            Dim dr As OdbcDataReader = cmd.ExecuteReader()


            While dr.Read
                Try
                    If Parentdict.ContainsValue(dr(0).ToString) = True Then
                    Else
                        Parentdict.Add(dr(1).ToString, dr(0).ToString)
                    End If

                Catch ex As Exception

                End Try

            End While
            cb_Parent.DataSource = New BindingSource(Parentdict, Nothing)
            cb_Parent.DisplayMember = "Value"
            cb_Parent.ValueMember = "Key"
            cb_Parent.SelectedIndex = 1
            cb_Parent.SelectedIndex = 0
            content.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds cb_Parent as the placeholder followed by the distinct parents in query order. For
    ''' example, rows Payment, Sales, Sales give placeholder, Payment, Sales. Failures are
    ''' swallowed, leaving whatever was added before the error.
    ''' </summary>
    Protected Sub LoadParentNew()
        Dim content As OdbcConnection = Nothing
        Try
            Dim Parentdict As New List(Of String)
            cb_Parent.Items.Clear()

            cb_Parent.Items.Add("----------------Select Parent----------------")
            Dim ulId As List(Of String) = New List(Of String)()
            ' The DSN is chosen by process bitness, the same way as in LoadParent.
            If IntPtr.Size = 4 Then
                content = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                content = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            ' A parent shared by several voucher types is added only once.
            Dim str As String = "Select $Parent from VoucherType Order By $Parent"
            Dim cmd As New OdbcCommand(str)
            content.Open()
            cmd.Connection = content
            Dim dr As OdbcDataReader = cmd.ExecuteReader()


            While dr.Read
                If Not Parentdict.Contains(dr(0).ToString) Then
                    Parentdict.Add(dr(0).ToString)
                End If

            End While

            For i As Integer = 0 To Parentdict.Count - 1
                cb_Parent.Items.Add(Parentdict(i).ToString)

            Next
            content.Close()
            cb_Parent.SelectedIndex = 0
        Catch ex As Exception

        Finally
            If content IsNot Nothing Then content.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up one voucher type by exact name, with apostrophes doubled, so Cash's becomes
    ''' 'Cash''s' in the query. Each returned row overwrites the controls, so the last row wins.
    ''' With no rows, the defaults from Load remain and oldVchTypeName stays Nothing.
    ''' </summary>
    Protected Sub LoadVoucherTypeSingle()
        Dim content As OdbcConnection = Nothing
        Try

            Dim AffectsStock As String
            Dim AsMfgJrnl As String
            Dim IsTaxInvoice As String
            Dim UseForExciseTraderInvoice As String
            Dim UseForExcise As String
            Dim ulId As List(Of String) = New List(Of String)()
            If IntPtr.Size = 4 Then
                content = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                content = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim str As String = "Select $Name,$Parent,$MailingName,$NumberingMethod,$PreventDuplicates,$BeginningNumber,$AffectsStock,$AsMfgJrnl,$IsTaxInvoice,$UseForExciseTraderInvoice,$UseForexcise from VoucherType where $Name='" & Replace(VoucherTypeName, "'", "''") & "'"
            Dim cmd As New OdbcCommand(str)
            content.Open()
            cmd.Connection = content
            Dim dr As OdbcDataReader = cmd.ExecuteReader()


            While dr.Read
                txt_VoucherTypeName.Text = dr(0).ToString
                oldVchTypeName = dr(0).ToString
                ' The parent, numbering-method and prevent-duplicates values are chosen by
                ' SelectedItem, so they take effect only when the stored text appears in the
                ' combo's list.
                cb_Parent.SelectedItem = dr(1).ToString
                txt_mailingName.Text = dr(2).ToString
                cb_NumberingMethod.SelectedItem = dr(3).ToString
                cb_PreventDuplicates.SelectedItem = dr(4).ToString
                txt_BeginningNum.Text = dr(5).ToString
                AffectsStock = dr(6).ToString
                ' Each of the five flags maps "1" to "Yes" and any other value, such as "0" or an
                ' empty string, to "No".
                If AffectsStock = "1" Then
                    Cb_AffectsStock.SelectedItem = "Yes"
                Else
                    Cb_AffectsStock.SelectedItem = "No"
                End If
                AsMfgJrnl = dr(7).ToString
                If AsMfgJrnl = "1" Then
                    Cb_AsMfgJournal.SelectedItem = "Yes"
                Else
                    Cb_AsMfgJournal.SelectedItem = "No"
                End If
                IsTaxInvoice = dr(8).ToString
                If IsTaxInvoice = "1" Then
                    cb_IsInvoiceTax.SelectedItem = "Yes"
                Else
                    cb_IsInvoiceTax.SelectedItem = "No"
                End If
                UseForExciseTraderInvoice = dr(9).ToString
                If UseForExciseTraderInvoice = "1" Then
                    cb_UseExciseTraderInvoice.SelectedItem = "Yes"
                Else
                    cb_UseExciseTraderInvoice.SelectedItem = "No"
                End If
                UseForExcise = dr(10).ToString
                If UseForExcise = "1" Then
                    cb_UseForExcise.SelectedItem = "Yes"
                Else
                    cb_UseForExcise.SelectedItem = "No"
                End If
            End While
            content.Close()
        Catch ex As Exception
            ' On any failure the form still opens, showing the defaults set in Load.
            MessageBox.Show("Unable to connect to the tally server", "Voucher Types", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If content IsNot Nothing Then content.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The dialog result is not checked. If the user cancels, SelectedPath keeps its earlier value,
    ''' which is empty at first, and savePAth is overwritten with it, so Btn_Ok_Click then rejects
    ''' an empty folder.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click


        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Hiding the folder controls does not clear savePAth, but the builders read it only when XML
    ''' output is chosen.
    ''' </summary>
    Private Sub rb_Tally_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Tally.CheckedChanged
        If rb_Tally.Checked Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Restores the host settings before closing. FormClosed then restores them again, which has no
    ''' further effect.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the "Input_VoucherTypes.html" topic in the help file named by gReHelpFile. Any error
    ''' is ignored.
    ''' </summary>
    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try


            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "" & "Input_VoucherTypes.html")


        Catch ex As Exception

        End Try
    End Sub
End Class
