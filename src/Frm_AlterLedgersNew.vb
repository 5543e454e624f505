' Windows Forms dialog that creates or alters one ledger master on an accounting server it reaches
' over ODBC and XML. On load it reads group names through an ODBC DSN to fill the parent list, and
' separately collects the groups eligible for bill-wise tracking. In Alter mode it also reads the
' existing ledger and fills the fields. On OK it checks the name, the parent, the GSTIN checksum
' and the PAN mask, builds an XML import envelope, and either writes it to a file or passes it to
' GlobalFunctions.TallyPushData_Masters. Callers must set Type, and in Alter mode LedgerName,
' before showing the form, because Load reads them at once; isBillWise and savePAth are also read
' from the caller's settings.
Imports System.Net
Imports System.Data.SqlClient
Imports System.IO
Imports System.Data.Odbc

Public Class Frm_AlterLedgersNew

    ''' <summary>
    ''' Set to True on each failure path of TallyPushData: unknown request, failed import and
    ''' connection error.
    ''' </summary>
    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' Ledger name that LoadLedgerDetails queries in Alter mode, so it has to be assigned before
    ''' the form loads.
    ''' </summary>
    Public LedgerName As String = Nothing
    ''' <summary>
    ''' Expected values are "Create" or "Alter". Load, Btn_Ok and TallyPushData compare the exact
    ''' text, so any other value loads the Create defaults and makes OK simply close the dialog.
    ''' </summary>
    Public Type As String = Nothing
    ''' <summary>
    ''' Name of the ledger as the server stored it when it was loaded. AlterXMLParty addresses the
    ''' ledger by this name while sending the edited text as NAME, so editing txt_LedgerName renames
    ''' the ledger instead of creating a second one.
    ''' </summary>
    Dim oldLedgerName As String = Nothing
    ''' <summary>
    ''' Passed through to TallyPushData_Masters. When it is True, createLedger reports a saved file
    ''' through Frm_MessageBox instead of MessageBox.
    ''' </summary>
    Dim all As Boolean = False
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder used for XML output. The browse button sets it and createLedger builds the file path
    ''' from it; Btn_Ok only checks txt_FolderPath.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' When True, the parent list holds only groups under Sundry Debtors or Sundry Creditors, the
    ''' bill-wise combo is visible from the start with "Yes" selected, and Help opens a different
    ''' topic.
    ''' </summary>
    Public isBillWise As Boolean = False
    ''' <summary>
    ''' Names of the groups under Sundry Debtors or Sundry Creditors, together with their parents.
    ''' cb_Parent_SelectedIndexChanged shows the bill-wise combo only for parents found in this
    ''' list.
    ''' </summary>
    Dim BWsortedList As New List(Of String)
    ''' <summary>
    ''' Holds the "True" or "False" text produced by ValidatePAN's Like test.
    ''' </summary>
    Dim sMsg As String

    ''' <summary>
    ''' The order of calls matters. LoadGRoupPrimaryGroup sets SelectedIndex to 0, which fires
    ''' SelectedIndexChanged while BWsortedList is still empty, so the isBillWise block below
    ''' decides the initial visibility. In Alter mode LoadLedgerDetails then selects the real
    ''' parent, which fires the handler again with BWsortedList filled.
    ''' </summary>
    Private Sub Frm_AlterLedgersNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadGRoupPrimaryGroup()
        LoadGRoupPrimaryGroup_forBillWise()

        If isBillWise = True Then
            Me.Lbl_isBillWise.Visible = True
            Me.cb_isBillWiseON.Visible = True

        Else
            Me.Lbl_isBillWise.Visible = False
            Me.cb_isBillWiseON.Visible = False
        End If
        If Type = "Alter" Then
            LoadLedgerDetails()
        Else
            ' Create mode starts each combo on its first item; for cb_Parent that is the
            ' placeholder, which Btn_Ok rejects.
            Me.cb_IsCostCentreOn.SelectedIndex = 0
            Me.cb_Parent.SelectedIndex = 0
            Me.cb_DrCr.SelectedIndex = 0
        End If
        Me.Activate()
        ' TopMost keeps the dialog above the application's other windows.
        Me.TopMost = True
    End Sub
    ''' <summary>
    ''' Rebuilds cb_Parent with the placeholder at index 0, followed by every group name and parent
    ''' name from the query, with duplicates removed and sorted. Each row adds both its name and its
    ''' parent; for example, the rows (North Debtors, Sundry Debtors) and (Sundry Debtors, Primary)
    ''' add "North Debtors" and "Sundry Debtors" once each. Any exception is swallowed, so the combo
    ''' keeps whatever was added before the failure, possibly only the placeholder.
    ''' </summary>
    Protected Sub LoadGRoupPrimaryGroup()
        Try
            Me.cb_Parent.Items.Clear()
            Me.cb_Parent.Items.Add("-------------------Select Parent Name-------------------")
            Dim odcnT_CAAT As OdbcConnection = Nothing
            Dim sortedList As New List(Of String)
            ' A 32-bit process uses one DSN and a 64-bit process the other, because the ODBC
            ' driver's bitness has to match the process.
            If IntPtr.Size = 4 Then
                odcnT_CAAT = New OdbcConnection("DSN=TallyODBC_9000;" & _
                                 "PORT=9000;" & _
                                "DRIVER=Tally ODBC Driver;" & _
                                "SERVER={(local)}")

            ElseIf IntPtr.Size = 8 Then
                odcnT_CAAT = New OdbcConnection("DSN=TallyODBC64_9000;" & _
                                 "PORT=9000;" & _
                                "DRIVER=Tally ODBC Driver;" & _
                                "SERVER={(local)}")
            End If
            Dim strSQL As String = Nothing


            ' With isBillWise set, only groups whose primary group is Sundry Debtors or Sundry
            ' Creditors are offered as parents.
            If isBillWise = False Then
                strSQL = "Select $Name,$Parent from Groups Order By $Name,$Parent"
            ElseIf isBillWise = True Then
                strSQL = "Select $Name,$Parent from Groups where $_PrimaryGroup = 'Sundry Debtors' or $_PrimaryGroup ='Sundry Creditors' Order By $Name,$Parent "
            End If
            Dim odcmD As New OdbcCommand(strSQL)
            odcnT_CAAT.Open()
            odcmD.Connection = odcnT_CAAT
            Dim odrD As OdbcDataReader = odcmD.ExecuteReader
            While odrD.Read
                ' Contains is a substring test made late-bound on the column value. Any name that
                ' includes "Primary" anywhere is therefore skipped, not only the root marker.
                If odrD.Item(0).Contains("Primary") Then
                Else
                    sortedList.Add(odrD.Item(0).ToString)
                End If
                If odrD.Item(1).Contains("Primary") Then
                Else
                    sortedList.Add(odrD.Item(1).ToString)
                End If
            End While
            Dim ast As New List(Of String)
            ' Distinct is needed because a group appears both as the name in its own row and as
            ' the parent in its children's rows.
            ast.AddRange(sortedList.Distinct())
            ast.Sort()
            For index = 0 To ast.Count - 1
                Me.cb_Parent.Items.Add(ast(index).ToString)
            Next
            If isBillWise = True Then
                cb_isBillWiseON.SelectedItem = "Yes"
            Else
                cb_isBillWiseON.SelectedItem = "No"

            End If
            ' Selecting index 0 fires cb_Parent_SelectedIndexChanged.
            Me.cb_Parent.SelectedIndex = 0
            odcnT_CAAT.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills BWsortedList with the bill-wise filtered query whatever isBillWise is set to. The list
    ''' is only searched with Contains, so it is not sorted. Errors are swallowed and leave the list
    ''' empty or partly filled, which hides the bill-wise combo for every parent.
    ''' </summary>
    Protected Sub LoadGRoupPrimaryGroup_forBillWise()
        Try
            BWsortedList.Clear()
            Dim odcnT_CAAT As OdbcConnection = Nothing
            Dim sortedList As New List(Of String)
            If IntPtr.Size = 4 Then
                odcnT_CAAT = New OdbcConnection("DSN=TallyODBC_9000;" & _
                                 "PORT=9000;" & _
                                "DRIVER=Tally ODBC Driver;" & _
                                "SERVER={(local)}")

            ElseIf IntPtr.Size = 8 Then
                odcnT_CAAT = New OdbcConnection("DSN=TallyODBC64_9000;" & _
                                 "PORT=9000;" & _
                                "DRIVER=Tally ODBC Driver;" & _
                                "SERVER={(local)}")
            End If
            Dim strSQ As String = Nothing

            strSQ = "Select $Name,$Parent from Groups where $_PrimaryGroup = 'Sundry Debtors' or $_PrimaryGroup ='Sundry Creditors' Order By $Name,$Parent "

            Dim odcmD As New OdbcCommand(strSQ)
            odcnT_CAAT.Open()
            odcmD.Connection = odcnT_CAAT
            Dim odrD As OdbcDataReader = odcmD.ExecuteReader
            While odrD.Read
                If odrD.Item(0).Contains("Primary") Then
                Else
                    sortedList.Add(odrD.Item(0).ToString)
                End If
                If odrD.Item(1).Contains("Primary") Then
                Else
                    sortedList.Add(odrD.Item(1).ToString)
                End If
            End While
            BWsortedList.AddRange(sortedList.Distinct())
            odrD.Close()
            odcnT_CAAT.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Expects at most one row. If the name is not found, the loop never runs, so the fields stay
    ''' blank and oldLedgerName stays Nothing. Columns are read by position, so the SELECT list and
    ''' the Item(n) indices must change together. Columns 10, 12, 17 and 18 are read but not copied
    ''' to any control.
    ''' </summary>
    Protected Sub LoadLedgerDetails()
        Dim odcnT_CAAT As OdbcConnection = Nothing
        Try
            If IntPtr.Size = 4 Then
                odcnT_CAAT = New OdbcConnection("DSN=TallyODBC_9000;" & _
                                 "PORT=9000;" & _
                                "DRIVER=Tally ODBC Driver;" & _
                                "SERVER={(local)}")

            ElseIf IntPtr.Size = 8 Then
                odcnT_CAAT = New OdbcConnection("DSN=TallyODBC64_9000;" & _
                                 "PORT=9000;" & _
                                "DRIVER=Tally ODBC Driver;" & _
                                "SERVER={(local)}")
            End If
            ' Single quotes in the name are doubled for the SQL literal.
            Dim strSQL As String = "Select $Name,$PArent,$OpeningBAlance,$Address,$CountryName,$LedStateName,$PINCode,$LedgerContact,$LedgerPhone,$LedgerMobile,$LedgerFax,$Email,$EmailCC,$Website,$INCOMETAXNUMBER,$PARTYGSTIN,$GSTREgisterationType,$REGISTRATIONNUMBER,$INTERSTATESTNUMBER,$VATTINNumber,$VATDEALERTYPE,$IsCostCentresOn,$IsBillWiseOn from Ledger where $Name = '" + LedgerName.Replace("'", "''") + "'"

            Dim odcmD As New OdbcCommand(strSQL)
            odcnT_CAAT.Open()
            odcmD.Connection = odcnT_CAAT
            Dim odrD As OdbcDataReader = odcmD.ExecuteReader
            Dim MainParent As String = Nothing
            While odrD.Read
                Me.txt_LedgerName.Text = odrD.Item(0).ToString
                Me.oldLedgerName = odrD.Item(0).ToString
                MainParent = odrD.Item(1).ToString
                ' Setting SelectedItem fires SelectedIndexChanged, which updates the bill-wise
                ' visibility. A parent that is not in the list, for example because the list was
                ' filtered for bill-wise groups, leaves the selection unchanged.
                Me.cb_Parent.SelectedItem = MainParent
                ' A zero balance is shown as blank. Otherwise the sign picks the side: a stored
                ' -2500 shows as "-2500" with Dr, and 2500 shows with Cr. The minus sign stays in
                ' the text, and AlterXMLParty later takes the absolute value.
                If odrD.Item(2) = 0 Then
                    Me.txt_OPeningBal.Text = ""

                Else
                    Me.txt_OPeningBal.Text = odrD.Item(2).ToString
                    If CInt(Me.txt_OPeningBal.Text) < 0 Then
                        Me.cb_DrCr.SelectedItem = "Dr"
                    Else
                        Me.cb_DrCr.SelectedItem = "Cr"
                    End If
                End If

                Me.txt_Address.Text = odrD.Item(3).ToString()
                Me.txt_Country.Text = odrD.Item(4).ToString()
                Me.txt_State.Text = odrD.Item(5).ToString()
                Me.txt_Pincode.Text = odrD.Item(6).ToString()
                Me.txt_ContactPerson.Text = odrD.Item(7).ToString()
                Me.txt_phNo.Text = odrD.Item(8).ToString()
                Me.txt_MobNo.Text = odrD.Item(9).ToString()
                Me.txt_EmailId.Text = odrD.Item(11).ToString
                Me.txt_website.Text = odrD.Item(13).ToString
                Me.txt_PanNo.Text = odrD.Item(14).ToString
                Me.txt_GSTIN.Text = odrD.Item(15).ToString
                Me.cb_GstRegType.SelectedItem = odrD.Item(16).ToString

                Me.txt_VatTinNo.Text = odrD.Item(19).ToString
                Me.txt_VatRegType.Text = odrD.Item(20).ToString

                ' The server returns "1" when the flag is on; any other value selects "No".
                Dim isCostCentreOn = (odrD.Item(21).ToString)
                If isCostCentreOn = "1" Then

                    Me.cb_IsCostCentreOn.SelectedItem = "Yes"
                Else
                    Me.cb_IsCostCentreOn.SelectedItem = "No"
                End If

                Dim isBillwiseOn = (odrD.Item(22).ToString)
                If isBillwiseOn = "1" Then

                    Me.cb_isBillWiseON.SelectedItem = "Yes"
                Else
                    Me.cb_isBillWiseON.SelectedItem = "No"
                End If


            End While
            odcnT_CAAT.Close()
        Catch ex As Exception

        Finally
            ' Also runs after an exception. Closing an OdbcConnection that is already closed has
            ' no effect.
            If odcnT_CAAT IsNot Nothing Then odcnT_CAAT.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order. The first failure marks its control through ErrorProvider1 and
    ''' returns with the dialog still open. After a create or alter the dialog closes whether or not
    ''' the operation succeeded, because both helpers catch their own errors.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        ErrorProvider1.Clear()
        Try
            If txt_LedgerName.Text = "" Then
                ErrorProvider1.SetError(txt_LedgerName, "Enter the Ledger Name")
                Exit Sub
            End If

            ' This string must match the placeholder that LoadGRoupPrimaryGroup adds at index 0.
            If cb_Parent.SelectedItem = "-------------------Select Parent Name-------------------" Then
                ErrorProvider1.SetError(cb_Parent, "Select the Parent")
                Exit Sub
            End If
            If Not Me.txt_GSTIN.Text = "" Then
                ' OrElse checks the length first, so ValidateGSTIN never receives a string shorter
                ' than 15 characters, which would make Substring throw.
                If txt_GSTIN.TextLength <> 15 OrElse Not ValidateGSTIN(txt_GSTIN.Text) Then
                    ErrorProvider1.SetError(txt_GSTIN, "GSTIN is Invalid")
                    Exit Sub
                End If
            End If
            ' GSTIN and PAN are optional here. The LostFocus handlers, however, flag an empty
            ' field as invalid.
            If Not Me.txt_PanNo.Text = "" Then
                If Not ValidatePAN(txt_PanNo.Text) Then
                    ErrorProvider1.SetError(txt_PanNo, "PAN is Invalid")
                    Exit Sub
                End If
            End If
            If Type = "Create" Then
                ' Only Create needs a folder, because AlterXMLParty always pushes to the server
                ' and never writes a file.
                If rb_XML.Checked = True And txt_FolderPath.Text = "" Then
                    MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The progress display shown here is ended by GlobalVariable1.EndPrb inside the
                ' helpers.
                PRISAREX_PF.processThread.Show("Creating Ledger...Please wait")

                createLedger()
            ElseIf Type = "Alter" Then
                PRISAREX_PF.processThread.Show("Altering Ledger...Please wait")

                AlterXMLParty()
            End If
            Try
                ' Brings a window with this title to the front. If no such window exists, the
                ' exception is ignored.
                AppActivate("Microsoft excel")
            Catch ex As Exception
            End Try
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the form fields, escapes them for XML, builds a Create envelope and then either writes
    ''' a timestamped file to savePAth or passes the XML to TallyPushData_Masters. Fax, Email1,
    ''' RegistrationNumber and IntrestStateNumber are never assigned, so their elements go out
    ''' empty.
    ''' </summary>
    Private Sub createLedger()
        Try
            Dim LedgerName As String = Nothing
            Dim GroupName As String = Nothing
            Dim Address As String = Nothing
            Dim Country As String = Nothing
            Dim State As String = Nothing
            Dim Pincode As String = Nothing
            Dim Contact As String = Nothing
            Dim Phone1 As String = Nothing
            Dim Fax As String = Nothing
            Dim Mobile As String = Nothing
            Dim Email As String = Nothing
            Dim Email1 As String = Nothing
            Dim Website As String = Nothing
            ' This constant is the only static variable sent in the envelope's DESC section.
            Const ImportDup As String = "@@DupIgnoreCombine"

            Dim Incometaxnumber As String = Nothing
            Dim RegistrationNumber As String = Nothing
            Dim IntrestStateNumber As String = Nothing
            Dim VatNumber1 As String = Nothing
            Dim GstRegsType As String
            Dim VatDealerType As String = Nothing
            Dim PArentGst As String = Nothing
            Dim OpenBal As Decimal = 1
            Dim DrCr As String = Nothing
            Dim strXMLData As String = ""
            LedgerName = XmlText(Me.txt_LedgerName.Text)
            ' The global receives the raw text, while the XML uses the escaped copy.
            GlobalVariable1.CreatedLedgerNameBank = Me.txt_LedgerName.Text
            GroupName = XmlText(Me.cb_Parent.SelectedItem.ToString)

            Address = XmlText(Me.txt_Address.Text)
            Country = XmlText(Me.txt_Country.Text)
            State = XmlText(Me.txt_State.Text)
            Pincode = XmlText(Me.txt_Pincode.Text)
            Contact = XmlText(Me.txt_ContactPerson.Text)
            Phone1 = XmlText(Me.txt_phNo.Text)
            Mobile = XmlText(Me.txt_MobNo.Text)
            Email = XmlText(Me.txt_EmailId.Text)
            Website = XmlText(Me.txt_website.Text)
            Incometaxnumber = XmlText(Me.txt_PanNo.Text)
            PArentGst = XmlText(Me.txt_GSTIN.Text)
            ' SelectedItem is Nothing when no GST type is chosen. ToString then throws, and the
            ' element is sent empty.
            Try
                GstRegsType = Me.cb_GstRegType.SelectedItem.ToString
            Catch ex As Exception
                GstRegsType = ""

            End Try

            VatNumber1 = XmlText(Me.txt_VatTinNo.Text)
            VatDealerType = XmlText(Me.txt_VatRegType.Text)
            ' An empty box means a zero balance. DrCr is then blank, so neither sign branch below
            ' applies.
            Dim OpeningBal As String = Me.txt_OPeningBal.Text
            If OpeningBal = "" Then
                OpenBal = 0
                DrCr = ""
            Else

                ' The text converts implicitly to Decimal, so a fractional part such as "1500.75"
                ' is kept. Non-numeric text throws into the outer Catch, which ends the
                ' progress display, shows the error and closes the dialog.
                OpenBal = txt_OPeningBal.Text
                DrCr = Me.cb_DrCr.SelectedItem.ToString
            End If
            ' Dr is sent as negative and Cr as positive: 1500 typed with Dr becomes -1500, and
            ' with Cr it stays 1500. The typed value is negated as entered, so "-1500" with Dr
            ' produces 1500.
            If LCase(DrCr) = "dr" Then
                OpenBal = -OpenBal
            ElseIf LCase(DrCr) = "cr" Then
                OpenBal = OpenBal
            End If


            strXMLData += "<ENVELOPE>" & vbNewLine
            strXMLData += "<HEADER>" & vbNewLine
            strXMLData += "<VERSION>1</VERSION>" & vbNewLine
            strXMLData += "<TALLYREQUEST>Import</TALLYREQUEST>" & vbNewLine
            strXMLData += "<TYPE>Data</TYPE>" & vbNewLine
            strXMLData += "<ID>All Masters</ID>" & vbNewLine
            strXMLData += "</HEADER>" & vbNewLine
            strXMLData += "<BODY>" & vbNewLine
            strXMLData += "<DESC>" & vbNewLine
            strXMLData += "<STATICVARIABLES>" & vbNewLine
            strXMLData += "<IMPORTDUPS>" & ImportDup & "</IMPORTDUPS>" & vbNewLine
            strXMLData += "</STATICVARIABLES>" & vbNewLine
            strXMLData += "</DESC>" & vbNewLine
            strXMLData += "<DATA>" & vbNewLine
            strXMLData += "<TALLYMESSAGE>" & vbNewLine
            ' The escaped name fills the NAME attribute, MAILINGNAME, PARTYBUSINESSSTYLE and
            ' NAME.LIST.
            strXMLData += "<LEDGER NAME=""" & LedgerName & """ ACTION=""Create"">" & vbNewLine
            strXMLData += "<ADDRESS.LIST TYPE=""STRING"">" & vbNewLine
            strXMLData += "<ADDRESS>" & Address & "</ADDRESS>" & vbNewLine
            strXMLData += "</ADDRESS.LIST>" & vbNewLine

            strXMLData += "<MAILINGNAME.LIST>" & vbNewLine
            strXMLData += "<MAILINGNAME>" & LedgerName & "</MAILINGNAME>" & vbNewLine
            strXMLData += "</MAILINGNAME.LIST>" & vbNewLine

            strXMLData += "<STATENAME>" & State & "</STATENAME>" & vbNewLine
            strXMLData += "<WEBSITE>" & Website & "</WEBSITE>" & vbNewLine
            strXMLData += "<PINCODE>" & Pincode & "</PINCODE>" & vbNewLine
            strXMLData += "<LEDGERCONTACT>" & Contact & "</LEDGERCONTACT>" & vbNewLine
            strXMLData += "<LEDGERPHONE>" & Phone1 & "</LEDGERPHONE>" & vbNewLine
            strXMLData += "<LEDGERFAX>" & Fax & "</LEDGERFAX>" & vbNewLine
            strXMLData += "<LEDGERMOBILE>" & Mobile & "</LEDGERMOBILE>" & vbNewLine
            strXMLData += "<EMAIL>" & Email & "</EMAIL>" & vbNewLine

            strXMLData += "<INCOMETAXNUMBER >" & Incometaxnumber & "</INCOMETAXNUMBER>" & vbNewLine
            strXMLData += "<INTERSTATESTNUMBER>" & IntrestStateNumber & "</INTERSTATESTNUMBER>" & vbNewLine
            strXMLData += "<VATTINNUMBER>" & VatNumber1 & "</VATTINNUMBER>" & vbNewLine
            strXMLData += "<COUNTRYNAME>" & Country & "</COUNTRYNAME>" & vbNewLine
            strXMLData += "<GSTREGISTRATIONTYPE>" & GstRegsType & "</GSTREGISTRATIONTYPE>" & vbNewLine
            strXMLData += "<VATDEALERTYPE>" & VatDealerType & "</VATDEALERTYPE>" & vbNewLine
            strXMLData += "<BILLCREDITPERIOD></BILLCREDITPERIOD>" & vbNewLine
            strXMLData += "<COUNTRYOFRESIDENCE>" & Country & "</COUNTRYOFRESIDENCE>" & vbNewLine

            strXMLData += "<EMAILCC>" & Email1 & "</EMAILCC>" & vbNewLine
            strXMLData += "<PARTYGSTIN>" & PArentGst & "</PARTYGSTIN>" & vbNewLine
            strXMLData += "<REGISTRATIONNUMBER>" & RegistrationNumber & "</REGISTRATIONNUMBER>" & vbNewLine

            strXMLData += "<LEDSTATENAME>" & State & "</LEDSTATENAME>" & vbNewLine
            strXMLData += "<PARTYBUSINESSSTYLE>" & LedgerName & "</PARTYBUSINESSSTYLE>" & vbNewLine

            ' Concatenating a Decimal formats it with the current culture, so the decimal
            ' separator follows the machine's regional settings.
            strXMLData += "<OPENINGBALANCE>" & OpenBal & " </OPENINGBALANCE>" & vbNewLine
            strXMLData += "<NAME.LIST><NAME> " & LedgerName & "</NAME></NAME.LIST>" & vbNewLine
            strXMLData += "<PARENT>" & GroupName & "</PARENT>" & vbNewLine
            strXMLData += "<ISSUBLEDGER>No</ISSUBLEDGER>" & vbNewLine
            ' The combo's text, "Yes" or "No", is sent even when the combo is hidden because the
            ' parent is not bill-wise.
            strXMLData += "<ISBILLWISEON>" & Me.cb_isBillWiseON.SelectedItem.ToString & "</ISBILLWISEON>" & vbNewLine
            strXMLData += "<ISCOSTCENTRESON>" & Me.cb_IsCostCentreOn.SelectedItem.ToString & "</ISCOSTCENTRESON>" & vbNewLine

            strXMLData += "</LEDGER>" & vbNewLine

            strXMLData += "</TALLYMESSAGE>" & vbNewLine
            strXMLData += "</DATA>" & vbNewLine
            strXMLData += "</BODY>" & vbNewLine
            strXMLData += "</ENVELOPE>"
            If rb_XML.Checked Then
                ' The timestamp has one-second resolution. A second save within the same second
                ' finds the file already there and is refused.
                Dim path = savePAth & "\" & "Ledgers_" & Date.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If (System.IO.File.Exists(path) = False) Then
                    System.IO.File.WriteAllText(path, strXMLData)
                    GlobalVariable1.EndPrb()
                    If all = True Then


                        Dim MSG As New Frm_MessageBox
                        MSG.Text = "Ledgers"
                        MSG.lbl_Message.Text = "Ledgers are converted to xml format"
                        MSG.ShowDialog()
                        GlobalFunctions.exitStatusG = True
                    Else
                        MessageBox.Show("Ledgers are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        GlobalFunctions.exitStatusG = True

                    End If

                Else
                    ' Returns without closing the dialog; Btn_Ok closes it afterwards in any case.
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If

            Else
                GlobalFunctions.TallyPushData_Masters(strXMLData, "Ledgers", all)
            End If
            Me.Close()

        Catch ex As Exception
            ' Any failure, including a non-numeric balance or a missing combo selection, ends the
            ' progress display, shows the message and closes the dialog.
            GlobalVariable1.EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()

        End Try
    End Sub
    ''' <summary>
    ''' SecurityElement.Escape replaces &amp;, &lt;, &gt;, " and ' with entities; for example "A
    ''' &amp; B" becomes "A &amp;amp; B". This keeps names containing those characters from breaking
    ''' the hand-built XML.
    ''' </summary>
    Private Function XmlText(ByVal value As String) As String
        Return System.Security.SecurityElement.Escape(value)
    End Function
    ''' <summary>
    ''' Collects the same fields as createLedger but builds an Alter message addressed to
    ''' oldLedgerName, with the edited name sent as NAME. It always pushes to the server, whatever
    ''' output option is chosen. On error it shows the message without closing, and Btn_Ok then
    ''' closes the dialog.
    ''' </summary>
    Private Sub AlterXMLParty()
        Try
            Dim LedgerName As String = Nothing
            Dim GroupName As String = Nothing
            Dim Address As String = Nothing
            Dim Country As String = Nothing
            Dim State As String = Nothing
            Dim Pincode As String = Nothing
            Dim Contact As String = Nothing
            Dim Phone1 As String = Nothing
            Dim Fax As String = Nothing
            Dim Mobile As String = Nothing
            Dim Email As String = Nothing
            Dim Email1 As String = Nothing
            Dim Website As String = Nothing
            Dim Incometaxnumber As String = Nothing
            Dim RegistrationNumber As String = Nothing
            Dim IntrestStateNumber As String = Nothing
            Dim VatNumber1 As String = Nothing
            Dim GstRegsType As String
            Dim VatDealerType As String = Nothing
            Dim ParentGst As String = Nothing
            Dim OpenBal As Decimal = 1
            Dim DrCr As String = Nothing
            Dim strXMLData As String = ""
            LedgerName = XmlText(Me.txt_LedgerName.Text)

            GroupName = XmlText(Me.cb_Parent.SelectedItem.ToString)
            Address = XmlText(Me.txt_Address.Text)
            Country = XmlText(Me.txt_Country.Text)
            State = XmlText(Me.txt_State.Text)
            Pincode = XmlText(Me.txt_Pincode.Text)
            Contact = XmlText(Me.txt_ContactPerson.Text)
            Phone1 = XmlText(Me.txt_phNo.Text)
            Mobile = XmlText(Me.txt_MobNo.Text)
            Email = XmlText(Me.txt_EmailId.Text)
            Website = XmlText(Me.txt_website.Text)
            Incometaxnumber = XmlText(Me.txt_PanNo.Text)
            ParentGst = XmlText(Me.txt_GSTIN.Text)
            ' With no selection, GstRegsType stays Nothing, which concatenates as an empty
            ' element.
            Try
                GstRegsType = Me.cb_GstRegType.SelectedItem.ToString

            Catch ex As Exception

            End Try

            VatNumber1 = XmlText(Me.txt_VatTinNo.Text)
            VatDealerType = XmlText(Me.txt_VatRegType.Text)

            Dim OpeningBal As String = Me.txt_OPeningBal.Text
            If OpeningBal = "" Then
                OpenBal = 0
                DrCr = ""
            Else

                OpenBal = txt_OPeningBal.Text
                DrCr = Me.cb_DrCr.SelectedItem.ToString
            End If
            ' Math.Abs makes the combo the only source of the sign. "-2500" or "2500" becomes
            ' -2500 with Dr and 2500 with Cr, so the minus sign kept by LoadLedgerDetails does not
            ' flip the balance.
            If LCase(DrCr) = "dr" Then
                OpenBal = -Math.Abs(OpenBal)
            ElseIf LCase(DrCr) = "cr" Then
                OpenBal = Math.Abs(OpenBal)
            End If

            ' The envelope layout here (IMPORTDATA, REQUESTDESC, REQUESTDATA) differs from the one
            ' createLedger builds.
            strXMLData = "<ENVELOPE>" & vbNewLine
            strXMLData += "<HEADER>" & vbNewLine
            strXMLData += "<TALLYREQUEST>Import Data</TALLYREQUEST>" & vbNewLine
            strXMLData += "</HEADER>" & vbNewLine
            strXMLData += "<BODY>" & vbNewLine & "<IMPORTDATA>" & vbNewLine & " <REQUESTDESC>" & vbNewLine & "<REPORTNAME>All Masters</REPORTNAME>" & vbNewLine & "</REQUESTDESC>" & vbNewLine & "<REQUESTDATA>" & vbNewLine
            strXMLData += "<TALLYMESSAGE xmlns:UDF='TallyUDF'>" & vbNewLine
            ' oldLedgerName is escaped at this point because it is not one of the pre-escaped
            ' locals.
            strXMLData += " <LEDGER NAME=""" & XmlText(oldLedgerName) & """ ACTION=""Alter"">" & vbNewLine
            strXMLData += "<NAME>" & LedgerName & "</NAME>" & vbNewLine

            strXMLData += "<MAILINGNAME.LIST>" & vbNewLine
            strXMLData += "<MAILINGNAME>" & LedgerName & "</MAILINGNAME>" & vbNewLine
            strXMLData += "</MAILINGNAME.LIST>" & vbNewLine


            strXMLData += " <ADDRESS>" & Address & "</ADDRESS>" & vbNewLine
            strXMLData += "<EMAIL>" & Email & "</EMAIL>" & vbNewLine
            strXMLData += "<STATENAME>" & State & "</STATENAME>" & vbNewLine
            strXMLData += "<PINCODE>" & Pincode & "</PINCODE>" & vbNewLine
            strXMLData += "<LEDGERCONTACT>" & Contact & "</LEDGERCONTACT>" & vbNewLine
            strXMLData += "<LEDGERPHONE>" & Phone1 & "</LEDGERPHONE>" & vbNewLine
            strXMLData += "<LEDGERFAX>" & Fax & "</LEDGERFAX>" & vbNewLine
            strXMLData += "<EMAILCC>" & Email1 & "</EMAILCC>" & vbNewLine
            strXMLData += "<LEDGERMOBILE>" & Mobile & "</LEDGERMOBILE>" & vbNewLine
            strXMLData += "<WEBSITE>" & Website & "</WEBSITE>" & vbNewLine
            strXMLData += "<COUNTRYNAME>" & Country & "</COUNTRYNAME>" & vbNewLine
            strXMLData += "<GSTREGISTRATIONTYPE>" & GstRegsType & "</GSTREGISTRATIONTYPE>" & vbNewLine
            strXMLData += "<PARTYGSTIN>" & ParentGst & "</PARTYGSTIN>" & vbNewLine


            strXMLData += "<INCOMETAXNUMBER>" & Incometaxnumber & "</INCOMETAXNUMBER>" & vbNewLine
            strXMLData += " <VATTINNUMBER>" & VatNumber1 & "</VATTINNUMBER>" & vbNewLine
            strXMLData += "<SALESTAXNUMBER>" & IntrestStateNumber & "</SALESTAXNUMBER>" & vbNewLine
            strXMLData += " <OPENINGBALANCE>" & OpenBal & "</OPENINGBALANCE>" & vbNewLine

            strXMLData += " <NAME.LIST><NAME> " & LedgerName & "</NAME></NAME.LIST>" & vbNewLine

            strXMLData += "  <PARENT>" & GroupName & "</PARENT>" & vbNewLine

            strXMLData += " <ISSUBLEDGER>No</ISSUBLEDGER>" & vbNewLine

            strXMLData += "  <ISBILLWISEON>" & Me.cb_isBillWiseON.SelectedItem.ToString & "</ISBILLWISEON>" & vbNewLine
            strXMLData += " <ISCOSTCENTRESON>" & Me.cb_IsCostCentreOn.SelectedItem.ToString & "</ISCOSTCENTRESON>" & vbNewLine

            strXMLData += "</LEDGER>" & vbNewLine
            strXMLData += "</TALLYMESSAGE>" & vbNewLine
            strXMLData += "</REQUESTDATA>" & vbNewLine & "</IMPORTDATA>" & vbNewLine & "</BODY>" & vbNewLine & "</ENVELOPE>"

            GlobalFunctions.TallyPushData_Masters(strXMLData, "Ledgers", all)
        Catch ex As Exception
            GlobalVariable1.EndPrb()
            MessageBox.Show(ex.Message, "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Posts XML to port 9000 on the first IPv4 address found for this machine's host name, not on
    ''' loopback. It then reads the reply and summarises the Created, Altered, Combined, Ignored,
    ''' Deleted and error counts in a message box.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)
        Dim strXMLData As String = XMLData
        Dim requestFromEntity As WebRequest = Nothing
        Dim strHostName As String = Nothing
        Dim strIPAddress As String = Nothing
        Dim Exc As Exception = Nothing
        Try
            strHostName = System.Net.Dns.GetHostName()
            Dim ipEntry As System.Net.IPHostEntry
            ipEntry = System.Net.Dns.GetHostEntry(strHostName)
            Dim addr As IPAddress() = ipEntry.AddressList
            ' FirstOrDefault together with ?. yields Nothing when the host has no IPv4 address.
            strIPAddress = addr.FirstOrDefault(Function(ip) ip.AddressFamily = Sockets.AddressFamily.InterNetwork)?.ToString()
            requestFromEntity = WebRequest.Create("http://" & strIPAddress & ":9000")
        Catch ex As Exception
            Exc = ex
        End Try
        DirectCast(requestFromEntity, HttpWebRequest).UserAgent = ".NET Framework Example Client"
        requestFromEntity.Method = "POST"


        Dim XMLRequest As String = strXMLData
        ' ContentLength must be the UTF-8 byte count, not the character count; "é" is one
        ' character but two bytes.
        Dim bytepostString() As Byte = System.Text.Encoding.UTF8.GetBytes(XMLRequest)
        requestFromEntity.ContentType = "application/strXml-www-form-urlencoded"

        requestFromEntity.ContentLength = bytepostString.Length

        Try
            Dim requestStream As IO.Stream = requestFromEntity.GetRequestStream
            requestStream.Write(bytepostString, 0, bytepostString.Length)
            requestStream.Close()
            Dim objResponse As WebResponse = requestFromEntity.GetResponse()
            Dim statusDescription As String = DirectCast(objResponse, HttpWebResponse).StatusDescription.ToString
            Dim responseStream As IO.Stream = objResponse.GetResponseStream

            Dim responseStreamReader As New IO.StreamReader(responseStream)
            Dim strResponse As String = responseStreamReader.ReadToEnd().ToString
            ' This is an exact comparison that includes the trailing newline, so a reply that
            ' differs only in whitespace takes the normal path.
            If strResponse = "<RESPONSE>Unknown Request, cannot be processed</RESPONSE>" & vbNewLine Then
                GlobalVariable1.EndPrb()
                exitStatus = True
                MessageBox.Show("Unknown Request, cannot be processed.", "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim int As Integer = 0
            ' InStrRev returns 0 when the tag is absent.
            int = InStrRev(strResponse, "<LINEERROR>")

            Dim TallyMsg As String = Nothing
            Dim TallyMsg1 As String = Nothing
            TallyMsg1 = ""
            Dim dt As New DataTable

            TallyMsg = strResponse
            ' Matches an error count starting with a nonzero digit: "<ERRORS>0" does not match,
            ' while "<ERRORS>2" and "<ERRORS>10" do.
            Dim Errs As Boolean = System.Text.RegularExpressions.Regex.IsMatch(TallyMsg, "<ERRORS>[1-9]")
            Dim startingTagPosition As Integer = 1
            Dim EndTagPosition As Integer = 1
            Dim dataresult As String = Nothing
            ' A reply counts as success only when it has neither a LINEERROR tag nor a nonzero
            ' error count.
            If int = 0 And Errs = False Then

                Try
                    If Type = "Create" Then

                        Dim startDataTag As String = "<DATA>"
                        Dim endDatatag As String = "</DATA>"

                        startingTagPosition = TallyMsg.IndexOf("<DATA>")
                        EndTagPosition = TallyMsg.IndexOf("</DATA>")

                        ' IndexOf is 0-based and Mid is 1-based, hence the +1. For
                        ' "<R><DATA><C>1</C></DATA>", the start index is 3 and the end index is
                        ' 17, so Mid starts at 10 and takes 17-3-6 = 8 characters, which gives
                        ' "<C>1</C>".
                        Dim DataResultcreated = Mid(TallyMsg, startingTagPosition + startDataTag.Length + 1, EndTagPosition - startingTagPosition - startDataTag.Length)

                        Dim dataas As New DataSet
                        dataas.ReadXml(New StringReader(DataResultcreated))
                        dt = dataas.Tables(0)

                    ElseIf Type = "Alter" Then
                        ' In Alter mode the whole reply is parsed, and the first inferred table
                        ' supplies the counts.
                        Dim dataas As New DataSet
                        dataas.ReadXml(New StringReader(strResponse))
                        dt = dataas.Tables(0)


                    End If
                Catch ex As Exception

                End Try

                Try

                    ' Zero counts are left out, so a reply with all counts at zero shows an empty
                    ' message. A missing column throws, which shows the generic tally.imp message
                    ' and returns.
                    For Each dr As DataRow In dt.Rows
                        If dr("Created").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Created :" & dr("Created").ToString & vbNewLine
                        End If
                        If dr("Altered").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Altered :" & dr("Altered").ToString & vbNewLine
                        End If
                        If dr("Combined").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Combined :" & dr("Combined").ToString & vbNewLine
                        End If
                        If dr("Ignored").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Ignored :" & dr("Ignored").ToString & vbNewLine
                        End If
                        If dr("Deleted").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Deleted :" & dr("Deleted").ToString & vbNewLine
                        End If
                    Next

                Catch ex As Exception
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("Data imported. Please check tally.imp file for details", "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                responseStreamReader.Close()

                responseStream.Close()
                objResponse.Close()
                bytepostString = Nothing
                statusDescription = Nothing
                strResponse = Nothing
                responseStream = Nothing
                objResponse = Nothing
                GlobalVariable1.EndPrb()

                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try

                MessageBox.Show(TallyMsg1, "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else


                ' On failure the text between <DATA> and <DESC> is wrapped back in a <DATA> root,
                ' so ReadXml gets a single root element.
                Dim startDataTag As String = "<DATA>"
                Dim endDatatag As String = "<DESC>"

                Try
                    startingTagPosition = TallyMsg.IndexOf("<DATA>")
                    EndTagPosition = TallyMsg.IndexOf("<DESC>")

                    Dim DataResultcreated = Mid(TallyMsg, startingTagPosition + startDataTag.Length + 1, EndTagPosition - startingTagPosition - startDataTag.Length)

                    Dim dataas As New DataSet
                    dataas.ReadXml(New StringReader("<DATA>" & vbNewLine & DataResultcreated & vbNewLine & "</DATA>"))
                    dt = dataas.Tables(0)
                    For Each dr As DataRow In dt.Rows
                        If dr("Created").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Created :" & dr("Created").ToString & vbNewLine
                        End If
                        If dr("Altered").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Altered :" & dr("Altered").ToString & vbNewLine
                        End If
                        If dr("Combined").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Combined :" & dr("Combined").ToString & vbNewLine
                        End If
                        If dr("Ignored").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Ignored :" & dr("Ignored").ToString & vbNewLine
                        End If
                        If dr("Deleted").ToString <> "0" Then
                            TallyMsg1 = TallyMsg1 + "Deleted :" & dr("Deleted").ToString & vbNewLine
                        End If

                        ' LINEERROR text from each row is added as an "Error :" line.
                        If dr("LINEERROR").ToString <> "" Then
                            TallyMsg1 = TallyMsg1 + "Error :" & dr("LINEERROR").ToString & vbNewLine
                        End If
                    Next


                Catch ex As Exception
                    ' After this message the code still continues to the "Failed to POST!"
                    ' message, so the user sees two boxes.
                    GlobalVariable1.EndPrb()
                    exitStatus = True
                    MessageBox.Show("Please check tally.imp for details.", "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                exitStatus = True
                GlobalVariable1.EndPrb()
                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try

                MessageBox.Show("Failed to POST! ," & TallyMsg1, "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If



        Catch ex1 As Exception
            ' Any exception from writing the request through to parsing the reply ends up here.
            exitStatus = True
            GlobalVariable1.EndPrb()
            MessageBox.Show("Unable to connect to the tally server", "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub txt_LedgerName_TextChanged(sender As Object, e As EventArgs) Handles txt_LedgerName.TextChanged
        ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' Autocompletes as the user types. FindString returns the first item that starts with the
    ''' typed text, ignoring case. The selection then starts after the typed characters, so further
    ''' typing replaces the suggested remainder. Navigation and deletion keys are skipped so that
    ''' Backspace can shorten the text without it being completed again.
    ''' </summary>
    Private Sub cb_Parent_KeyUp(sender As Object, e As KeyEventArgs) Handles cb_Parent.KeyUp
        Try
            If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.Home Or e.KeyCode = Keys.End Then
                Exit Sub
            End If
            Dim currentTextCtr1 As String = cb_Parent.Text
            Dim selectedIndx As Integer = cb_Parent.FindString(currentTextCtr1)
            If selectedIndx > -1 Then
                Dim SuggestedListTxt As String = cb_Parent.Items(selectedIndx).ToString
                ' Changing the index fires SelectedIndexChanged, which updates the bill-wise
                ' visibility.
                cb_Parent.SelectedIndex = selectedIndx
                cb_Parent.SelectionStart = currentTextCtr1.Length
                cb_Parent.SelectionLength = SuggestedListTxt.Length
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub cb_Parent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Parent.SelectedIndexChanged
        ErrorProvider1.Clear()
        ' The bill-wise combo is shown only for parents collected in BWsortedList.
        If BWsortedList.Contains(Me.cb_Parent.SelectedItem.ToString) Then
            Me.Lbl_isBillWise.Visible = True
            Me.cb_isBillWiseON.Visible = True
        Else
            Me.Lbl_isBillWise.Visible = False
            Me.cb_isBillWiseON.Visible = False
        End If
    End Sub

    Private Sub txt_DrCr_TextChanged(sender As Object, e As EventArgs)
        ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' The dialog result is not checked. Cancel leaves SelectedPath unchanged, so the previous
    ''' folder is kept.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        Me.FolderBrowserDialog1.ShowDialog()
        Me.txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        Me.savePAth = txt_FolderPath.Text
    End Sub
    ''' <summary>
    ''' This handler and rb_Tally_CheckedChanged each react only when their own button becomes
    ''' checked, and together they toggle the folder controls.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked = True Then
            Me.txt_FolderPath.Visible = True
            Me.btn_BrowseForFolder.Visible = True
        End If
    End Sub
    Private Sub rb_Tally_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Tally.CheckedChanged
        If rb_Tally.Checked = True Then
            Me.txt_FolderPath.Visible = False
            Me.btn_BrowseForFolder.Visible = False
        End If
    End Sub
    Private Sub rb_Excel_CheckedChanged(sender As Object, e As EventArgs)
    End Sub
    ''' <summary>
    ''' Checks the 15th character of a GSTIN against a check value computed from the first 14. Each
    ''' character maps to its index in a 36-entry table. Characters are weighted 2, 1, 2, … starting
    ''' from the 14th and moving left, and each product is reduced to its base-36 quotient plus
    ''' remainder. The final check value is (36 - sum mod 36) mod 36.
    ''' </summary>
    Protected Function ValidateGSTIN(ByVal GSTIN As String) As Boolean
        Dim FlagGSTIN = False
        Dim ZeroOne As String
        Dim Pos As Integer
        Dim IntCnt As Integer
        Dim GArray As New ArrayList
        Dim ReStr As String = Nothing
        ' Table index equals value: 0-9 for digits and 10-35 for A-Z. The table has no lowercase
        ' letters.
        GArray.Add("0")
        GArray.Add("1")
        GArray.Add("2")
        GArray.Add("3")
        GArray.Add("4")
        GArray.Add("5")
        GArray.Add("6")
        GArray.Add("7")
        GArray.Add("8")
        GArray.Add("9")
        GArray.Add("A")
        GArray.Add("B")
        GArray.Add("C")
        GArray.Add("D")
        GArray.Add("E")
        GArray.Add("F")
        GArray.Add("G")
        GArray.Add("H")
        GArray.Add("I")
        GArray.Add("J")
        GArray.Add("K")
        GArray.Add("L")
        GArray.Add("M")
        GArray.Add("N")
        GArray.Add("O")
        GArray.Add("P")
        GArray.Add("Q")
        GArray.Add("R")
        GArray.Add("S")
        GArray.Add("T")
        GArray.Add("U")
        GArray.Add("V")
        GArray.Add("W")
        GArray.Add("X")
        GArray.Add("Y")
        GArray.Add("Z")
        Dim paqLen As Integer
        paqLen = GArray.Count
        Dim CalStrLen As Integer
        Dim CodePoint As Integer
        Dim SumofF4 As Double
        Dim CalFactor As Integer
        Dim CheckSumVal As Integer
        CalFactor = 2
        CodePoint = 0
        CheckSumVal = 0
        Dim inputString As String
        ' Expects at least 15 characters; a shorter string makes Substring throw. The LostFocus
        ' handler and Btn_Ok test the length first.
        inputString = GSTIN.Substring(0, 14)
        CalStrLen = 14

        ' CalStrLen runs from 14 down to 1, so the rightmost of the first 14 characters gets
        ' weight 2.
        Do While (CalStrLen >= 1)
            Pos = -1
            For IntCnt = 0 To paqLen - 1
                ReStr = GArray(IntCnt)
                ' A character not in the table, such as a lowercase letter or a symbol, leaves Pos
                ' at -1 and adds a negative term.
                If (ReStr = Mid(inputString, CalStrLen, 1)) Then Pos = IntCnt
            Next
            SumofF4 = CalFactor * Pos
            If (CalFactor = 2) Then
                CalFactor = 1
            Else
                CalFactor = 2
            End If
            ' Adds the base-36 quotient and remainder. For Z (35) with weight 2, the product is
            ' 70, 70/36 = 1.94 and 70 Mod 36 = 34, so Int gives 35. For 7 with weight 1, the
            ' result is 0.19 + 7, so Int gives 7.
            SumofF4 = SumofF4 / paqLen + SumofF4 Mod paqLen
            CodePoint = CodePoint + Int(SumofF4)
            CalStrLen = CalStrLen - 1
        Loop
        ' For example, a sum of 100 gives 100 mod 36 = 28, and 36 - 28 = 8, so the expected final
        ' character is "8". A sum that is a multiple of 36 gives "0".
        CheckSumVal = (paqLen - CodePoint Mod paqLen) Mod paqLen
        ZeroOne = GArray(CheckSumVal)
        Dim changeInput As String = GSTIN.Substring(14, 1)
        If ZeroOne = changeInput Then
            FlagGSTIN = True
        Else
            FlagGSTIN = False
        End If
        ValidateGSTIN = FlagGSTIN
    End Function
    ''' <summary>
    ''' Matches a PAN with VB Like: three letters, a fourth letter from sChars in either case,
    ''' another letter, four digits and a final letter. The pattern must cover the whole string, so
    ''' extra characters or a blank value fail.
    ''' </summary>
    Protected Function ValidatePAN(ByVal txtPAn As String) As Boolean
        Dim FlagPAN = False
        Dim sChars As String = ""
        Dim sMask As String = ""
        Dim sEntry As String = ""
        sChars = "CPHFATBLJG"
        sMask = "[A-Za-z][A-Za-z][A-Za-z][CPHFATBLJGcphfatbljg][A-Za-z]####[A-Za-z]"
        sEntry = txtPAn
        ' CStr turns the Boolean into "True" or "False", and If converts the text back to a
        ' Boolean.
        sMsg = CStr(sEntry Like sMask)
        If sMsg Then
            FlagPAN = True
        Else
            FlagPAN = False
        End If
        ValidatePAN = FlagPAN
    End Function

    ''' <summary>
    ''' A blank field fails the length test and is flagged, even though Btn_Ok accepts a blank
    ''' GSTIN.
    ''' </summary>
    Private Sub txt_GSTIN_LostFocus(sender As Object, e As EventArgs) Handles txt_GSTIN.LostFocus
        ErrorProvider1.Clear()
        If Not txt_GSTIN.TextLength = 15 Then
            ErrorProvider1.SetError(txt_GSTIN, "GSTIN is Invalid")
            Exit Sub
        ElseIf txt_GSTIN.TextLength = 15 Then
            If Not ValidateGSTIN(txt_GSTIN.Text) Then
                ErrorProvider1.SetError(txt_GSTIN, "GSTIN is Invalid")
                Exit Sub
            Else

            End If
        End If

    End Sub

    Private Sub txt_GSTIN_TextChanged(sender As Object, e As EventArgs) Handles txt_GSTIN.TextChanged
        ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' A blank PAN fails the mask and is flagged when focus leaves, even though Btn_Ok accepts it.
    ''' </summary>
    Private Sub txt_PanNo_LostFocus(sender As Object, e As EventArgs) Handles txt_PanNo.LostFocus
        ErrorProvider1.Clear()
        If Not ValidatePAN(txt_PanNo.Text) Then
            ErrorProvider1.SetError(txt_PanNo, "PAN is Invalid")
            Exit Sub
        Else

        End If
    End Sub

    Private Sub txt_PanNo_TextChanged(sender As Object, e As EventArgs) Handles txt_PanNo.TextChanged
        ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' isBillWise picks the help topic opened from GlobalVariable1.gReHelpFile. Errors, such as a
    ''' missing help file, are ignored.
    ''' </summary>
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            If isBillWise Then
                Help.ShowHelp(Me, GlobalVariable1.gReHelpFile, HelpNavigator.Topic, "Bill_Wise_Input.html")
            Else
                Help.ShowHelp(Me, GlobalVariable1.gReHelpFile, HelpNavigator.Topic, "Ledgers_input.html")
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
